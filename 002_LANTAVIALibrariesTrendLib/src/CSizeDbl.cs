/*
 * Holds a width and height pair that scales each dimension by its own factor. IsNegative reports
 * whether either dimension is below zero, which a negative factor can cause.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public class CSizeDbl
	{
		double m_Width;
		double m_Height;
		public CSizeDbl()
		{
			m_Width = 0d;
			m_Height = 0d;
		}
		public CSizeDbl( double width, double height )
		{
			m_Width = width;
			m_Height = height;
		}
		public double Width
		{
			get { return m_Width; }
			set { m_Width = value; }
		}
		public double Height
		{
			get { return m_Height; }
			set { m_Height = value; }
		}
		public void Scale(double cw,double ch)
		{
			m_Width *= cw;
			m_Height *= ch;
		}
		public bool IsNegative
		{
			get { return ( ( m_Width < 0d) | (m_Height < 0d) ); }
		}
	}
}
