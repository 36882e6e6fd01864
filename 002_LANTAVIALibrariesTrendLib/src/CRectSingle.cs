/*
 * Holds a vertical span with only top and bottom, and its height is bottom minus top. Scaling
 * multiplies both edges about zero, so top 5 and bottom 15 scaled by 2 become 10 and 30.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public class CRectSingle
	{
		double m_Top, m_Bottom;
		public CRectSingle()
		{
			m_Top = 0d;
			m_Bottom = 0d;
		}
		public CRectSingle( double top, double bottom)
		{
			m_Top = top;
			m_Bottom = bottom; 
		}
		public double GetTop() { return m_Top; }
		public void SetTop( double top ) { m_Top = top; }
		public double GetBottom() { return m_Bottom; }
		public void SetBottom( double bottom ) { m_Bottom = bottom; }
		public double Height() { return m_Bottom - m_Top; }
		public void YScale(double factor) { m_Top *= factor; m_Bottom *= factor; }
		public void Scale(double factor) { YScale(factor); }
	}
}
