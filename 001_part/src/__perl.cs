/// <summary>
/// Holds one static interpreter field, which startup passes by reference to the interpreter
/// constructor.
/// </summary>
internal class __perl {
	public static PerlRuntime.Interpreter Interp;
}
