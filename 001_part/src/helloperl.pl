print "Hello Perl world!\n";
