/*
 * Squares an integer given as decimal text and returns decimal text, e.g. "7" gives "49".
 */
namespace MireRen
{
    public class CMath
    {
        public string Carre(string x)
        {
           // Non-numeric text throws FormatException, and values outside the long range throw
           // OverflowException.
           long a= System.Convert.ToInt64(x);
           // In the default unchecked context, squares above long.MaxValue wrap around silently.
           a=a*a;
           return a.ToString();
        }
    }
}
