/*
 * Holds one button rectangle and returns it either as stored or passed through MoveTo with this
 * object's own bounds. CButtonRegions is only a typed list of these regions.
 */
using System.Collections.Generic;

using System.Drawing;

namespace TrendViewer3.Net20
{
    internal class CButtonRegion : LANTAVIA.Libraries.TrendLib.CRectEx
    {
        private enum eBtRegion
        {
            brLastRegion
        }

        private LANTAVIA.Libraries.TrendLib.CRectEx m_Regions = new LANTAVIA.Libraries.TrendLib.CRectEx();

        internal CButtonRegion()
        { }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetRect()
        {
            return MoveToThis();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetRectOrigin()
        {
            return m_Regions.Clone();
        }

        /// <summary>
        /// Keeps the caller's instance itself, not a copy, so later changes to that object show
        /// through both getters.
        /// </summary>
        internal void SetRect(LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            m_Regions = rect;
        }

        private LANTAVIA.Libraries.TrendLib.CRectEx MoveToThis()
        {
            // MoveTo runs on a new CRectEx built from the stored rectangle, and a Clone of it is
            // returned, so GetRect leaves m_Regions unaltered.
            LANTAVIA.Libraries.TrendLib.CRectEx rect = new LANTAVIA.Libraries.TrendLib.CRectEx(m_Regions);
            Rectangle rectangle = new Rectangle(X, Y, Width, Height);
            rect.MoveTo(rectangle);
            return rect.Clone();
        }
    }

    internal class CButtonRegions : List<CButtonRegion>
    {
        public CButtonRegions() { }
        public CButtonRegions(IEnumerable<CButtonRegion> collection)
            : base(collection) { }
        public CButtonRegions(int capacity)
            : base(capacity) { }
    }
}
