/*
 * Wraps a rectangle as a legend region, built from another rectangle, four edges or another legend
 * region, plus a typed list of them.
 */
using System.Collections.Generic;

namespace TrendViewer3.Net20
{
    internal class CLegendRegion : LANTAVIA.Libraries.TrendLib.CRectEx
    {
        internal enum eLgRegion
        {
            lrLastRegion
        }

        internal CLegendRegion() { }
        internal CLegendRegion(LANTAVIA.Libraries.TrendLib.CRectEx rect)
            : base(rect) { }
        internal CLegendRegion(int l, int t, int r, int b)
            : base(l, t, r, b) { }
        /// <summary>
        /// Hands the base constructor the result of lRegion.Clone(), so the new region starts from
        /// lRegion's edges without holding lRegion itself.
        /// </summary>
        internal CLegendRegion(CLegendRegion lRegion)
            : base(lRegion.Clone()) { }

        public CLegendRegion CloneLegendRegion()
        {
            return new CLegendRegion(this);
        }

    }

    internal class CLegendRegions : List<CLegendRegion>
    {
        public CLegendRegions() { }
        public CLegendRegions(IEnumerable<CLegendRegion> collection)
            : base(collection) { }
        public CLegendRegions(int capacity)
            : base(capacity) { }
    }
}
