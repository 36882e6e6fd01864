/*
 * Abstract base for curves that turn an x value into a y value through Execute, over stored x and
 * y ranges. Sample positions are m_XFirst plus index times m_XStep, so callers set the start with
 * SetStartValue and then call CalcParam before reading GetXValue.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public abstract class CCurvePolynom
	{
		protected CTRange<double> m_XRange = null;
		protected CTRange<double>	m_YRange = null;

		protected double	m_XFirst = 0, m_XStep=0;


		public abstract double Execute(double xValue);

		public CCurvePolynom() {}
		public CCurvePolynom(double xMin, double xMax, double yMin, double yMax)
		{
			m_XRange = new CTRange<double>(xMin, xMax);
			m_YRange = new CTRange<double>(yMin, yMax);
			m_XFirst = 0;
			m_XStep = 1;
		}
		public CCurvePolynom(CTRange<double> xRange, CTRange<double> yRange)
		{
			m_XRange = new CTRange<double>(xRange);
			m_YRange = new CTRange<double>(yRange);
			m_XFirst = 0;
			m_XStep = 1;
		}

		public double GetXValue(int index)
		{
			return m_XFirst+index*m_XStep;
		}
		public virtual void SetStartValue(double value)
		{
			m_XFirst = value;
		}
		/// <summary>
		/// The base version ignores the upper bound and uses only the minimum as the start.
		/// </summary>
		public virtual void SetStartValue(double xActaulMin, double xActualMax)
		{
			SetStartValue(xActaulMin);
		}
		public virtual void SetSample(int sample) {}
		
		/// <summary>
		/// Spreads the range width over xCount steps: a width of 100 with xCount 50 gives a step of
		/// 2, so GetXValue(3) returns m_XFirst plus 6.
		/// </summary>
		public virtual void CalcParam(int xCount)
		{
			double xDiff = m_XRange.GetDiff();
			m_XStep = xDiff/xCount;
		}

	}
}
