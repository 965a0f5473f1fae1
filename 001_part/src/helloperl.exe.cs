/*
 * Entry point that constructs the interpreter with the shared static field, the program name,
 * command-line arguments and false.
 */
using Perlcs = PerlRuntime.Interpreter;

public class __Main {
	public static void Main(string[] args) {
		new Perlcs(ref __perl.Interp, "helloperl.exe", args, false);
	}
}
