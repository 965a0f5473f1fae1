using Point;
using System;

namespace Cercle
{
public class CCercle: CPoint
{

    public CCercle() { m_r = 0; }
    public CCercle(long x, long y, long r)
    {
        m_r = r;
        // Convert.ToInt32 throws OverflowException when x or y exceeds Int32 range.
        m_x = Convert.ToInt32(x);
        m_y = Convert.ToInt32(y);
    }
    public long Rayon { get => m_r; set => m_r = value; }
}
}
