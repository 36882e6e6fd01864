/*
 * Rotates integer points about the origin by whole quarter turns, keeping sine and cosine as the
 * integers -1, 0 or 1, and swaps a size's sides for odd turns.
 */
using System;

namespace LANTAVIA.Libraries.TrendLib
{
    public class C90Matrix
    {
 		private int m_Sin;
		private int m_Cos;


		private C90Matrix()
		{
			m_Sin = (int)(0.0f);
			m_Cos = (int)(1.0f);
		}

		public C90Matrix(int angle)
		{
			int normAngle = NormAngle(angle);

			double radAngle = normAngle * Math.PI / 180;

			m_Sin = (int)Math.Sin(radAngle);
			m_Cos = (int)Math.Cos(radAngle);
		}

		/// <summary>
		/// Division truncates toward zero before the wrap, e.g. -100 becomes -90 and then 270, and
		/// 359 becomes 270.
		/// </summary>
		private int NormAngle(int angle)
		{
			angle = angle / 90 * 90;
			angle = angle % 360;

			if (angle < 0)
			{
				angle += 360;
			}

			return angle;
		}

        public System.Drawing.Point Rotate(System.Drawing.Point point)
		{
            System.Drawing.Point ret = new System.Drawing.Point();

			ret.X = point.X * m_Cos - point.Y * m_Sin;
			ret.Y = point.X * m_Sin + point.Y * m_Cos;

			return ret;
		}

        public System.Drawing.Size GetSize(System.Drawing.Size sz)
		{
			if (m_Cos == 0)
			{
				return (new System.Drawing.Size(sz.Height, sz.Width));
			}
			else
			{
				return sz;
			}
		}

    } // C90Matrix
}
