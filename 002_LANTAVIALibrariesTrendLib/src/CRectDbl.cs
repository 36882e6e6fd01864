/*
 * Holds a rectangle as four double edges. Width is right minus left and height is bottom minus
 * top, so height is positive only when bottom exceeds top.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public class CRectDbl
	{
		double m_Left, m_Right, m_Top, m_Bottom;
		public CRectDbl()
		{
			m_Left = 0d;
			m_Right = 0d;
			m_Top = 0d;
			m_Bottom = 0d;
		}
		/// <summary>
		/// The arguments come in left, top, right, bottom order.
		/// </summary>
		public CRectDbl( double left, double top, double right, double bottom)
		{
			m_Left = left;
			m_Right = right;
			m_Top = top;
			m_Bottom = bottom; 
		}
		public double GetLeft() { return m_Left; }
		public void SetLeft( double left) { m_Left = left; }
		public double GetRight() { return m_Right; }
		public void SetRight( double right ) { m_Right = right; }
		public double GetTop() { return m_Top; }
		public void SetTop( double top ) { m_Top = top; }
		public double GetBottom() { return m_Bottom; }
		public void SetBottom( double bottom ) { m_Bottom = bottom; }
		public double Width() { return m_Right - m_Left; }
		public double Height() { return m_Bottom - m_Top; }
		/// <summary>
		/// Scales the edges about the origin, not the center: left 10 and right 30 scaled by 2
		/// become 20 and 60, so the width doubles from 20 to 40.
		/// </summary>
		public void XScale(double factor) { m_Left *= factor; m_Right *= factor; }
		public void YScale(double factor) { m_Top *= factor; m_Bottom *= factor; }
		public void Scale(double factor) { XScale(factor); YScale(factor); }
	}
}
