/*
 * Main hands the argument array to EntryFromArgs, which passes it through
 * String.fromConstantPoolString into the lowercase main, which prints the greeting.
 */
using java.lang;

public class HelloWorld : Object
{
    public static void Main(string[] args)
    {
        EntryFromArgs(args);
    }

    public static void EntryFromArgs(string[] args)
    {
        main(String.fromConstantPoolString(args));
    }

    public HelloWorld()
    {
    }
    public static void main(String[] args)
    {
        System.Console.WriteLine("Hello Java# !");
    }
}
