class MainApp
{
    /// <summary>
    /// Static entry point, run first; access defaults to private here.
    /// </summary>
    static public void Main()
        => System.Console.WriteLine("Hello World using C#!");
}
public class CTest
{
    protected long m_x;  // protected field
    long m_count;        // private field
    public void Go() { } // public member function
}
