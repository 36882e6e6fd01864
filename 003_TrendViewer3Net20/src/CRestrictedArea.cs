namespace TrendViewer3.Net20 {
    using System;
    using System.Drawing;

    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries;

    //============================================================================
    // CRestrictedArea - Class definition
    //============================================================================
    internal class CRestrictedArea {
        private const int MAX_RESTAREA = 3;  // n scales + 1 title
        private int m_Current = -1;
        private CRectEx[] m_Area = new CRectEx[MAX_RESTAREA];
        private CBitmask m_Leave = new CBitmask();

        internal CRestrictedArea() {
            m_Current = -1;
        }
        internal void Dispose() {
        }

        //  Reset only leave bit, store settings
        internal void Release() {
            m_Leave.Clear();
            m_Current = -1;
        }

        //  Restore area if it overlaped e.g. bound mouse to scale position
        internal void SetArea(int i, CRectEx area) {
            if (i >= MAX_RESTAREA) {
                return;
            }
            m_Area[i] = area;
            m_Leave.Set(i);
        }

        internal void SetArea(CRectEx[] pAreas, int count) {
            count = Math.Min(count, MAX_RESTAREA);
            for (int i = 0; i < count; i++) {
                SetArea(i, pAreas[i]);
            }
        }
        internal bool IsRestricted(Point point) {
            //  block when nothing To restrict
            if (m_Leave.IsClear) {
                return false;
            }

            //  check - is restricted still restricted?
            if (m_Current != -1) {
                if (m_Area[m_Current].PtInRect(point)) {
                    return true;
                }

                //  release area for binded scale
                m_Leave.Reset(m_Current);
                m_Current = -1;
                return false;
            }

            //  check different aereas
            for (int i = 0; i < m_Leave.Length; i++) {
                if (m_Leave.IsSet(i) && m_Area[i].PtInRect(point)) {
                    m_Current = i;
                    return true;
                }
            }
            return false;
        }
    } //  CRestrictedArea
}
