/*
 * Pairs a rectangle with one flag, read and written through GetDrawPartition and SetDrawPartition,
 * and gives both the region and its list a Clone.
 */
using System.Collections.Generic;

namespace TrendViewer3.Net20
{
    internal class CCurveRegion : LANTAVIA.Libraries.TrendLib.CRectEx
    {
        internal enum eCvRegion
        {
            crLastRegion
        }

        private bool m_bDrawPartition = false;//判断一条curve是否需要画时间坐标

        internal CCurveRegion()
        {
            m_bDrawPartition = false;
        }
        /// <summary>
        /// Copies the four edges and the flag field by field, so the result is a separate object
        /// from curveRegion.
        /// </summary>
        internal CCurveRegion(CCurveRegion curveRegion)
        {
            Top = curveRegion.Top;
            Left = curveRegion.Left;
            Right = curveRegion.Right;
            Bottom = curveRegion.Bottom;
            m_bDrawPartition = curveRegion.m_bDrawPartition;
        }
        internal bool GetDrawPartition()
        {
            return m_bDrawPartition;
        }
        internal void SetDrawPartition(bool value)
        {
            m_bDrawPartition = value;
        }
        internal CCurveRegion Clone()
        {
            return new CCurveRegion(this);
        }

    }
    internal class CCurveRegions : List<CCurveRegion>
    {
        public CCurveRegions() { }
        public CCurveRegions(IEnumerable<CCurveRegion> collection)
            : base(collection)
        { }
        public CCurveRegions(int capacity)
            : base(capacity) { }
        /// <summary>
        /// The new list holds the same CCurveRegion references, so editing an element through
        /// either list changes it in both; only adding or removing items stays independent.
        /// </summary>
        internal CCurveRegions Clone()
        {
            return new CCurveRegions(this);
        }
    }
}
