/*
 * Defines a point buffer that curve drawing fills by index; CGDIPoint backs it with a fixed-length
 * array of GDI points, while the base class exposes no array.
 */
using System;

// MFC
namespace LANTAVIA.Libraries.TrendLib.MfcLib
{
    public abstract class CCurvePoint2D
    {
        public CCurvePoint2D()
        {
        }

        public void Dispose()
        {
        }

        public virtual System.Drawing.Point[] GDIPoints
        {
            get
            {
                return null;
            }
        }

        public abstract void Copy(ref CCurvePoint2D dest, long fromIdx, long count);

        public abstract void SetX(long pos, int value);

        public abstract void SetY(long pos, int value);

    } // CCurvePoint2D


	public class CGDIPoint : CCurvePoint2D
	{
        private System.Drawing.Point[] m_Points;

        public CGDIPoint(long count)
		{
            m_Points = new System.Drawing.Point[count];
		}

		public void Dispose()
		{
			m_Points = null;
		}

        public override System.Drawing.Point[] GDIPoints
        {
            get
            {
                return m_Points;
            }
        }

		/// <summary>
		/// Copies count points starting at fromIdx into the start of dest's array, so dest needs an
		/// array of at least count entries; e.g. fromIdx 10 and count 5 fill dest slots 0 to 4 from
		/// slots 10 to 14.
		/// </summary>
		public override void Copy(ref CCurvePoint2D dest, long fromIdx, long count)
		{
			Array.Copy(GDIPoints, fromIdx, dest.GDIPoints, 0, count);
		}

		public override void SetX(long pos, int value)
		{
			m_Points[pos].X = value;
		}

		public override void SetY(long pos, int value)
		{
			m_Points[pos].Y = value;
		}

	} // CGDIPoints

} // MfcLib
