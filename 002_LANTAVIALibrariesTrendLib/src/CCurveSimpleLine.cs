/*
 * Returns each x value unchanged as its y value, so the y range plays no part in the result.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public class CCurveSimpleLine : CCurvePolynom
	{
		public CCurveSimpleLine(double xMin, double xMax, double yMin, double yMax) : base(xMin, xMax, yMin, yMax) { }
		public CCurveSimpleLine(CTRange<double> xRange, CTRange<double> yRange) : base(xRange, yRange) { }

		public override double Execute(double xValue)
		{
			return xValue;
		}

	}
}
