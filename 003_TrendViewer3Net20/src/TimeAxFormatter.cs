/*
 * Defines plain table entries. One entry pairs an initial and a current value range with three
 * integer grid counts. The other pairs a gain with a step.
 */
namespace TrendViewer3.Net20
{
	internal struct s_BasicTableItem
	{
		internal LANTAVIA.Libraries.TrendLib.CVariantValueRange initRange;
		internal LANTAVIA.Libraries.TrendLib.CVariantValueRange range;
		internal int mainGrid; 
		internal int secGrid;
		internal int divGrid;
	 
		internal s_BasicTableItem(LANTAVIA.Libraries.TrendLib.CVariantValueRange i, LANTAVIA.Libraries.TrendLib.CVariantValueRange r, int mGrid, int sGrid, int dGrid)
		{
			// Builds new range objects from the given minimum and maximum instead of keeping the
			// references that were passed in.
			initRange = new LANTAVIA.Libraries.TrendLib.CVariantValueRange(i.GetMin(), i.GetMax());
			range = new LANTAVIA.Libraries.TrendLib.CVariantValueRange(r.GetMin(), r.GetMax());
			mainGrid = mGrid;
			secGrid = sGrid;
			divGrid = dGrid;
		}
	}

	internal class s_AuxLineTableItem
	{
		internal double gain;
		internal double step;
	 
		internal s_AuxLineTableItem(double g, double s)
		{
			gain = g;
			step = s;
		}
	}
}
