/*
 * Wraps a CCurveSymbol for COM callers and forwards the bitmap request and the Factor and Value
 * properties to it. Until a symbol is attached, getters return 0.0, tcTriangle or a null bitmap,
 * and setters are ignored.
 */
using System.Runtime.InteropServices;
using System.Drawing;

namespace TrendViewer3.Net20 {
    [ComVisible(true)]
    public class CTVSymbol {

        #region Construction

        CTVSymbol() {
            m_pSymbol = null;
        }

        internal CTVSymbol(ref CCurveSymbol curveSymbol) {
            Attach(ref curveSymbol);
        }

        internal void Dispose() {
        }
        #endregion

        #region Attributes
        private CCurveSymbol m_pSymbol;

        #endregion

        #region Methods Public

        /// <summary>
        /// Gets the used symbol as Bitmap with specified color
        /// </summary>
        public Bitmap GetAsBitmap(CTVLineStyle style) {
            if (m_pSymbol != null) {
                return m_pSymbol.GetAsBitmap(style);
            }
            return null;
        }

        #endregion

        #region Properties Public

        public double Factor {
            get {
                if (m_pSymbol != null) {
                    return m_pSymbol.GetFactor();
                }
                return 0.0;
            }
            set {
                if (m_pSymbol != null) {
                    m_pSymbol.SetFactor(value);
                }
            }
        }

        /// <summary>
        /// The fallback tcTriangle is enum value 0, so through this property an unattached wrapper
        /// looks the same as a triangle symbol.
        /// </summary>
        public enumCurveSymbols Value {
            get {
                if (m_pSymbol != null) {
                    return m_pSymbol.GetValue();
                }
                return enumCurveSymbols.tcTriangle;
            }
            set {
                if (m_pSymbol != null) {
                    m_pSymbol.SetValue(value);
                }
            }
        }
        #endregion

        #region Methods private

        /// <summary>
        /// Replaces the wrapped symbol; later property reads and writes go to the new one.
        /// </summary>
        internal void Attach(ref CCurveSymbol pSymbol) {
            m_pSymbol = pSymbol;
        }

        internal CCurveSymbol GetObject() {
            return m_pSymbol;
        }

        #endregion
    }
}
