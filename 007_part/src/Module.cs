/*
 * Entry point Main delegates to MAIN, which writes one greeting line to the console.
 */
using System;
using Fujitsu.COBOL;

internal class Module
{
    public static void Main()
    {
        MAIN();
    }

    public static void MAIN()
    {
        Console.Write("Hello COBOL world!");
        Console.WriteLine();
    }
}
