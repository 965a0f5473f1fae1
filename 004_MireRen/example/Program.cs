using System;
using MireRen;

/// <summary>
/// Example caller of MireRen: prints the square of each number on the command line.
/// </summary>
class Program
{
    static void Main(string[] args)
    {
        CMath math = new CMath();
        foreach (string x in args)
        {
            Console.WriteLine(math.Carre(x));
        }
    }
}
