/*
 * Describes one scale area as its own rectangle plus five sub-rectangles kept in m_Regions by
 * eScRegion index, vertical and rotated flags in a bitmask, and separate trend and curve
 * rectangles. The Origin getters return a stored sub-rectangle as it is, while the other getters
 * and the dock methods pass it through MoveToThis, which applies MoveTo with this object's bounds.
 * The dock methods size their strips from the legend rectangle and pick a side from the two flags.
 */
using System.Collections.Generic;

using System.Drawing;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    internal class CScaleRegion : LANTAVIA.Libraries.TrendLib.CRectEx
    {
        internal enum eScRegion
        {
            srScale         ,
            srLegend        ,
            srLMargin       ,
            srRMargin       ,
            srOverviewbar   ,
            srLastRegion
        }

        internal enum eScState
        {
            scIsVertical,
            scIsRotated
        }

        private LANTAVIA.Libraries.CBitmask              m_State     = new LANTAVIA.Libraries.CBitmask();
        /// <summary>
        /// Indexed by eScRegion; srLastRegion (5) is the length, and every index check compares
        /// against it.
        /// </summary>
        private LANTAVIA.Libraries.TrendLib.CRectEx[]    m_Regions   = new LANTAVIA.Libraries.TrendLib.CRectEx[(int)eScRegion.srLastRegion];
        private LANTAVIA.Libraries.TrendLib.CRectEx      m_TrendRect = new LANTAVIA.Libraries.TrendLib.CRectEx();
        private LANTAVIA.Libraries.TrendLib.CRectEx      m_CurveRect = new LANTAVIA.Libraries.TrendLib.CRectEx();

       
        /// <summary>
        /// InitRegions must run before Clear, since Clear calls SetRectEmpty on every array slot
        /// and an unfilled slot is null.
        /// </summary>
        internal CScaleRegion()
        {
            m_TrendRect = new CRectEx(0, 0, 0, 0);
            InitRegions();
            Clear();
        }

        internal void Clear()
        {
            SetRectEmpty();
            for (int i = 0; i < (int)eScRegion.srLastRegion; i++)
            {
                m_Regions[i].SetRectEmpty();
            }
        }

        /// <summary>
        /// Ids outside 0..4 give a new CRectEx instead of throwing; the named getters below skip
        /// this check because their index is fixed.
        /// </summary>
        internal LANTAVIA.Libraries.TrendLib.CRectEx GetRect(short srId)
        {
            if (IsValid(srId))
            {
                LANTAVIA.Libraries.TrendLib.CRectEx ret = MoveToThis(m_Regions[srId]);
                return ret.Clone();
            }
            return new CRectEx();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetScaleRect()
        {
            LANTAVIA.Libraries.TrendLib.CRectEx ret = MoveToThis(m_Regions[(int)eScRegion.srScale]);
            return ret.Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetLegendRect()
        {
            LANTAVIA.Libraries.TrendLib.CRectEx ret = MoveToThis(m_Regions[(int)eScRegion.srLegend]);
            return ret.Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetLMarginRect()
        {
            LANTAVIA.Libraries.TrendLib.CRectEx ret = MoveToThis(m_Regions[(int)eScRegion.srLMargin]);
            return ret.Clone();
        }


        internal LANTAVIA.Libraries.TrendLib.CRectEx GetRMarginRect()
        {
            LANTAVIA.Libraries.TrendLib.CRectEx ret = MoveToThis(m_Regions[(int)eScRegion.srRMargin]);
            return ret.Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetOverviewRect()
        {
            LANTAVIA.Libraries.TrendLib.CRectEx ret = MoveToThis(m_Regions[(int)eScRegion.srOverviewbar]);
            return ret.Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetScaleRectOrigin()
        {
            return m_Regions[(int)eScRegion.srScale].Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetLegendRectOrigin()
        {
            return m_Regions[(int)eScRegion.srLegend].Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetOverviewRectOrigin()
        {
            return m_Regions[(int)eScRegion.srOverviewbar].Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetLMarginRectOrigin()
        {
            return m_Regions[(int)eScRegion.srLMargin].Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetRMarginRectOrigin()
        {
            return m_Regions[(int)eScRegion.srRMargin].Clone();
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetDockFront()
        {
            LANTAVIA.Libraries.TrendLib.CRectEx rect;
            // CRectEx(int,int,int,int) takes left, top, right, bottom, so this is a legend-sized
            // rectangle at the top-left corner.
            rect = new LANTAVIA.Libraries.TrendLib.CRectEx(0, 0, m_Regions[(int)eScRegion.srLegend].Width, m_Regions[(int)eScRegion.srLegend].Height);
            return MoveToThis(rect);
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetDockBack()
        {
            int width  = m_Regions[(int)eScRegion.srLegend].Width;
            int height = m_Regions[(int)eScRegion.srLegend].Height;

            // Vertical and not rotated docks the legend-sized strip at the right edge, e.g. Width
            // 200 and legend width 40 give left 160, right 200; every other case docks it at the
            // bottom with the legend's height.
            if( GetVertical() && !GetRotated())
                return MoveToThis(new CRectEx(this.Width - width, 0, Width, height));

            return MoveToThis(new CRectEx(0, Height - height, width, Height));
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetDockScale()
        {
            int width  = m_Regions[(int)eScRegion.srLegend].Width;
            int height = m_Regions[(int)eScRegion.srLegend].Height;

            // Spans the space between the front and back docks: with Width 200 and legend width 40
            // in the vertical, unrotated case it runs from 40 to 160; otherwise it runs from the
            // legend height down to Height minus that height.
            if( GetVertical() && !GetRotated())
                return MoveToThis(new CRectEx(width, 0, this.Width - width, height));

            return MoveToThis(new CRectEx(0, height, width, this.Height - height));
        }

        /// <summary>
        /// Returns this object itself, so changes made through the result change the scale region.
        /// </summary>
        internal LANTAVIA.Libraries.TrendLib.CRectEx GetDragEcho()
        {
            return this;
        }

        internal bool GetVertical()
        {
            return m_State.IsSet((int)eScState.scIsVertical);
        }


        internal void SetVertical(bool isVertical)
        {
            m_State.Set((int)eScState.scIsVertical, isVertical);
        }

        internal bool GetRotated()
        {
            return m_State.IsSet((int)eScState.scIsRotated);
        }

        internal void SetRotated(bool isRotated)
        {
            m_State.Set((int)eScState.scIsRotated, isRotated);
        }

        /// <summary>
        /// Out-of-range ids are ignored without error, and the caller's instance is stored rather
        /// than a copy.
        /// </summary>
        internal void SetRect(short srId, LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            if (srId >= 0 && srId < (int)eScRegion.srLastRegion)
                m_Regions[srId] = rect;
        }

        internal Point RotatePoint(Point point)
        {
            if (!GetRotated())
                return point;
            Point newPoint;
            newPoint = new Point();

            // When rotated, X takes the old Y and Y is the trend width minus old X minus this
            // region's width; e.g. trend width 800, Width 60 and point (100, 30) give (30, 640).
            newPoint.X = point.Y;
            newPoint.Y = m_TrendRect.Width - point.X;
            newPoint.Y -= Width; 
            
            return newPoint;
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetTrendRect()
        {
            return m_TrendRect.Clone();
        }

        internal void SetTrendRect(LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            m_TrendRect = rect;
        }

        internal LANTAVIA.Libraries.TrendLib.CRectEx GetCurveRect()
        {
            return m_CurveRect.Clone();
        }

        internal void SetCurveRect(LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            m_CurveRect = rect;
        }

        private bool IsValid(short srId)
        {
            return ((srId >= 0) && (srId < (int)eScRegion.srLastRegion));
        }

        public CScaleRegion GetClone()
        {
            // MemberwiseClone shares every reference field, so m_State and m_Regions are replaced
            // below; m_TrendRect and m_CurveRect stay the same instances as in the original.
            CScaleRegion clone = (CScaleRegion)MemberwiseClone();
            clone.m_State = m_State.Clone();
            clone.m_Regions = new LANTAVIA.Libraries.TrendLib.CRectEx[(int)eScRegion.srLastRegion];
            for (int i = 0; i < (int)eScRegion.srLastRegion; i++)
                clone.m_Regions[i] = m_Regions[i].Clone();
            return clone;
        }

        private LANTAVIA.Libraries.TrendLib.CRectEx MoveToThis(LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            // MoveTo is applied to a Clone of rect, so the caller's rectangle, usually an
            // m_Regions entry, is not moved.
            LANTAVIA.Libraries.TrendLib.CRectEx newRect = rect.Clone();
            newRect.MoveTo(CloneAsRectangle());
            return newRect.Clone();
        }

        private void InitRegions()
        {
            for (int i = 0; i < (int)eScRegion.srLastRegion; i++)
                m_Regions[i] = new LANTAVIA.Libraries.TrendLib.CRectEx();
        }
    }

    internal class CScaleRegions : List<CScaleRegion>
    {
        public CScaleRegions() { }
        public CScaleRegions(IEnumerable<CScaleRegion> collection)
            : base(collection) { }
        public CScaleRegions(int capacity)
            : base(capacity) { }
    }

}
