/*
 * Runs each console program in this process by loading its assembly by name and invoking its entry
 * point while Console.Out points at a StringWriter, then compares the captured text. Parallel
 * tests are turned off for the assembly because Console.Out is shared by the whole process, so
 * tests running together would capture each other's output.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class ConsoleTests
{
    /// <summary>
    /// Runs the program's own entry point, as mono does, and returns what it printed.
    /// </summary>
    public static string Run(string program, params string[] args)
    {
        MethodInfo main = Assembly.Load(program).EntryPoint;
        TextWriter console = Console.Out;
        StringWriter output = new StringWriter();
        Console.SetOut(output);
        try
        {
            // A Main with no parameters must be invoked with null; otherwise the whole args array
            // is the single argument.
            main.Invoke(null, main.GetParameters().Length == 0 ? null : new object[] { args });
        }
        finally
        {
            // Restored in finally so an exception from Main does not leave later output going into
            // this writer.
            Console.SetOut(console);
        }
        return output.ToString();
    }

    [Fact]
    public void HelloPerlRunsItsPerlScript()
    {
        Assert.Equal("Hello Perl world!\n", Run("helloperl"));
    }

    [Fact]
    public void HelloCSGreets()
    {
        Assert.Equal("Hello World using C#!" + Environment.NewLine, Run("HelloCS"));
    }

    [Fact]
    public void HelloJavaGreets()
    {
        Assert.Equal("Hello Java# !" + Environment.NewLine, Run("HelloWorld", "ignored"));
    }

    [Fact]
    public void HelloCobolGreetsWithALineBreak()
    {
        Assert.Equal("Hello COBOL world!" + Environment.NewLine, Run("Module"));
    }
}
