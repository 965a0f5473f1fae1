// Stand-in for the PerlNET runtime's PerlRuntime.Interpreter, which can't be had here: it runs
// the program's Perl script (helloperl.exe gives helloperl.pl, beside the program) with the
// machine's perl and writes what perl prints to Console.Out.
using System;
using System.Diagnostics;
using System.IO;

namespace PerlRuntime
{
    public class Interpreter
    {
        public Interpreter(ref Interpreter interp, string program, string[] args, bool option)
        {
            interp = this;
            string script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.ChangeExtension(program, ".pl"));
            string arguments = Quote(script);
            foreach (string arg in args)
            {
                arguments += " " + Quote(arg);
            }
            ProcessStartInfo start = new ProcessStartInfo("perl", arguments);
            start.UseShellExecute = false;
            start.RedirectStandardOutput = true;
            using (Process perl = Process.Start(start))
            {
                Console.Out.Write(perl.StandardOutput.ReadToEnd());
                perl.WaitForExit();
            }
        }

        private static string Quote(string arg)
        {
            return "\"" + arg.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
        }
    }
}
