/*
 * Exposes a CScalePosition to COM callers as read-only properties plus setters. The wrapped
 * position comes from the internal constructor or Attach. While it is null, the getters return
 * defaults (first group, and zero column, row and size), and GetPosition and SetPosition do
 * nothing. SetPosition casts the public enumScaleGroup to eScaleGroup and calls Apply only when
 * group, column, row or size differs.
 */
using System;
using System.Runtime.InteropServices;

namespace TrendViewer3.Net20 {
    [ComVisible(true)]
    public class CTVPosition {

        #region Attributes
        private CScalePosition m_pPosition;

        #endregion

        #region Construction

        CTVPosition() {
            m_pPosition = null;
        }

        internal CTVPosition(ref CScalePosition position) {
            Attach(ref position);
        }

        internal void Dispose() {
        }
        #endregion


        #region Properties Public

        public CScalePosition.eScaleGroup Group {
            get {
                if (m_pPosition != null) {
                    return m_pPosition.GetGroup();
                }
                return CScalePosition.eScaleGroup.sgFirst;
            }
            // Private empty setters keep the properties read-only to callers; changes go through
            // SetPosition.
            private set {
            }
        }

        public short Col {
            get {
                if (m_pPosition != null) {
                    return m_pPosition.GetCol();
                }
                return 0;
            }
            private set {
            }
        }

        public short Row {
            get {
                if (m_pPosition != null) {
                    return m_pPosition.GetRow();
                }
                return 0;
            }
            private set {
            }
        }

        public double Size {
            get {
                if (m_pPosition != null) {
                    return m_pPosition.GetSize();
                }
                return 0.0;
            }
            private set {
            }
        }


        #endregion

        #region Methods Public

        /// <summary>
        /// The ref arguments are left untouched when no position is attached, so callers keep their
        /// own initial values.
        /// </summary>
        public void GetPosition(ref Int32 group, ref Int32 col, ref Int32 row, ref double size) {
            if (m_pPosition != null) {
                CScalePosition.eScaleGroup dummyGroup = CScalePosition.eScaleGroup.sgFirst;
                short outCol = 0;
                short outRow = 0;
                // The wrapped GetPosition takes row before column, hence outRow then outCol.
                m_pPosition.GetPosition(ref dummyGroup, ref outRow, ref outCol);
                double outSize = m_pPosition.GetSize();
                group = (Int32)dummyGroup;
                col = outCol;
                row = outRow;
                size = outSize;
            }
        }

        public void SetPosition(enumScaleGroup group, Int16 col, Int16 row, Double size) {
            if (m_pPosition != null) {
                // The group is compared after casting to eScaleGroup by numeric value; if all four
                // fields already match, Apply is skipped.
                if ((m_pPosition.GetGroup() != (CScalePosition.eScaleGroup)group)
                    || (m_pPosition.GetCol() != col)
                    || (m_pPosition.GetRow() != row)
                    || (m_pPosition.GetSize() != size)) {
                    m_pPosition.Apply((CScalePosition.eScaleGroup)group, row, col, size, null, false);
                }
            }
        }

        public void SetPosition(enumScaleGroup group, Int16 col, Int16 row, Double size, Int16[] scalelist) {
            if (m_pPosition != null) {
                if ((m_pPosition.GetGroup() != (CScalePosition.eScaleGroup)group)
                    || (m_pPosition.GetCol() != col)
                    || (m_pPosition.GetRow() != row)
                    || (m_pPosition.GetSize() != size)) {
                    // This overload marks the size as forced and stores the scale list on the
                    // position before applying, then passes the list and true to Apply.
                    m_pPosition.ForcedSize = true;
                    m_pPosition.ScaleList = scalelist;
                    m_pPosition.Apply((CScalePosition.eScaleGroup)group, row, col, size, scalelist, true);
                }
            }
        }
        #endregion

        #region Methods private

        internal void Attach(ref CScalePosition pPosition) {
            m_pPosition = pPosition;
        }

        /// <summary>
        /// Returns the wrapped position, or null when none is attached.
        /// </summary>
        internal CScalePosition GetObject() {
            return m_pPosition;
        }

        #endregion          
    }
}
