/*
 * Draws offscreen and then paints the result rotated. Create sizes a bitmap to rect, callers draw
 * through GetMemDC, and Rotate paints the bitmap onto pdc at a corner of region, turned by the
 * stored angle. Create must run before the other calls.
 */
using System.Drawing;
using System.Windows.Forms;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace LANTAVIA.Libraries.TrendLib.NotYetUsed
{
	// draws into a memory DC of the size of rect and puts it rotated by angle into region
	public class CRotateDC2
	{
		private Bitmap m_Bitmap;
		private Graphics m_Graphics;
		private CGDIGraphics m_MemDC;
		private CRectEx m_Region;
		private int m_Angle;

		public CRotateDC2()
		{
		}

		public bool Create(CRectEx region, CRectEx rect, int angle)
		{
			m_Region = region.Clone();
			m_Angle = angle;
			// Max with 1 keeps the bitmap at least 1x1 when rect has zero size.
			m_Bitmap = new Bitmap(System.Math.Max(rect.Width, 1), System.Math.Max(rect.Height, 1));
			m_Graphics = Graphics.FromImage(m_Bitmap);
			m_MemDC = new CGDIGraphics(m_Graphics);
			return true;
		}

		public CTrendGraphics GetMemDC()
		{
			return m_MemDC;
		}

		public void Rotate(CTrendGraphics pdc)
		{
			System.Drawing.Drawing2D.GraphicsState state = pdc.Save();
			// At 270 the bitmap's width runs upward from the anchor, so the image is anchored at
			// the region's bottom-left.
			if (m_Angle == 270)
			{
				pdc.TranslateTransform(m_Region.Left, m_Region.Bottom);
			}
			else
			{
				pdc.TranslateTransform(m_Region.Left, m_Region.Top);
			}
			pdc.RotateTransform(m_Angle);
			pdc.DrawImage(m_Bitmap, 0, 0, m_Bitmap.Width, m_Bitmap.Height);
			// Undoes the translate and rotate so later drawing on pdc is unaffected.
			pdc.Restore(state);
		}

		public void Dispose()
		{
			if (m_Graphics != null) m_Graphics.Dispose();
			if (m_Bitmap != null) m_Bitmap.Dispose();
			// Nulling the fields makes a repeated Dispose do nothing.
			m_Graphics = null;
			m_Bitmap = null;
		}
	}
}
