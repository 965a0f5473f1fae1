/*
 * Holds a point's two integer coordinates behind read/write properties, with virtual Display and
 * GetInfo methods that derived classes can override; the base versions print or return fixed text.
 */
using System;
namespace Point
{
    public class CPoint
    {
        /// <summary>
        /// Protected, so derived classes can read and write the coordinates directly without going
        /// through X and Y.
        /// </summary>
        protected int m_x;
        protected int m_y;

        public int X
        {
            get
            {
                return m_x;
            }
            set
            {
                m_x = value;
            }
        }
        public int Y
        {
            get
            {
                return m_y;
            }
            set
            {
                m_y = value;
            }
        }

        public virtual void Display()
        {
            Console.WriteLine("Display CPoint");
        }
        public virtual string GetInfo()
        {
            return "CPoint.GetInfo";
        }
    }
}
