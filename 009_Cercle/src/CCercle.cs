/*
 * Circle type that extends the point base with a long radius; the constructors set the radius and
 * coordinates, and both overrides return or print fixed text.
 */
using Point;
using System;
namespace Cercle
{
    public class CCercle : CPoint
    {
        private long m_r;

        public CCercle()
        {
            this.m_r = 0;
        }
        public CCercle(CCercle c)
        {
            Console.WriteLine("CCercle(CCErcle)");
            // A null c throws here, after the message has already printed.
            this.m_r = c.m_r;
            this.m_x = c.m_x;
            this.m_y = c.m_y;
        }
        public CCercle(long x, long y, long r)
            :base()
        {
            this.m_r = r;
            // Convert.ToInt32 throws OverflowException when x or y is outside the Int32 range.
            this.m_x = Convert.ToInt32(x);
            this.m_y = Convert.ToInt32(y);
        }
        public long Rayon
        {
            get
            {
                return m_r;
            }
            set //Mettre à jour le rayon
            {
                m_r = value;
            }
        }

        public override void Display()
        {
            Console.WriteLine("Display CCercle");
        }
        public override string GetInfo()
        {
            return "CCercle.GetInfo";
        }
    }
}
