// Stand-in for the J# runtime's java.lang.Object and java.lang.String, which can't be had here:
// only the members that 006_part calls.
namespace java.lang
{
    public class Object
    {
    }

    public class String : Object
    {
        private readonly string value;

        private String(string value)
        {
            this.value = value;
        }

        /// <summary>
        /// Turns each .NET string into a java.lang.String.
        /// </summary>
        public static String[] fromConstantPoolString(string[] strings)
        {
            return System.Array.ConvertAll(strings, s => new String(s));
        }
    }
}
