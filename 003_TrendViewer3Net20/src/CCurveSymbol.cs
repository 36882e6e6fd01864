using System.Drawing;
using System.Drawing.Drawing2D;
using System.Resources;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;


namespace TrendViewer3.Net20
{
	/// <summary>
	/// This is an abstract class to meet Microsofts class to draw symbols 
	/// at curves. It contains the abstract draw function so you are able to 
	/// derive your own classes which provides own styles.
	/// </summary>
    public abstract class CCurveSymbol
    {
        #region Protected Members
        /// <summary>
        /// Stores the Symbol id
        /// </summary>       
        protected enumCurveSymbols m_SymbolId = enumCurveSymbols.tcInvalid;
        #endregion
        #region Internal Functions
        /// <summary>
        /// Initializes a new instance of the <see cref="CCurveSymbol"/> class.
        /// </summary>
        internal CCurveSymbol()		
        {
            m_SymbolId = enumCurveSymbols.tcInvalid;
        }
        /// <summary>
        /// Draws the symbol.
        /// </summary>
        internal abstract void DrawSymbol(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, CLineStyle lineStyle, 
            Point point, int size, bool bIgnoreFactor);
        /// <summary>
        /// Gets the factor.
        /// </summary>
        internal abstract double GetFactor();
        /// <summary>
        /// Sets the factor
        /// </summary>
        internal abstract void SetFactor(double value);
        /// <summary>
        /// Returns the type of the last symbol painted.
        /// </summary>
        internal abstract int LastSymbol();
        /// <summary>
        /// Retrieves the CCurveSymbol object.
        /// The return value is a CCurveSymbol pointer.
        /// </summary>
        internal abstract CCurveSymbol GetSymbol();
        /// <summary>
        /// Gets the size of the symbol.
        /// </summary>
        internal abstract Size GetSize();
        #endregion

        #region Abstract Functions
        /// <summary>
        /// Gets the specified CurveSymbol.
        /// </summary>
        public abstract enumCurveSymbols GetValue();
        /// <summary>
        /// Returns a bitmap representation of the specified symbol.
        /// </summary>
        public abstract Bitmap GetAsBitmap(CTVLineStyle lineStyle);
        /// <summary>
        /// Sets the specified Curve Symbol with new enumCurveSymbol.
        /// </summary>
        public abstract void SetValue(enumCurveSymbols value);
        /// <summary>
        /// Inits the symbols.
        /// </summary>
        private void InitSymbols()
		{
		}
		/// <summary>
		/// Sets the user symbol.
		/// </summary>
		/// <param name="strFile">The file.</param>
		public virtual bool SetUserSymbol(string strFile)
		{
			return false;
		}
		/// <summary>
		/// Gets the user symbol.
		/// </summary>
		public virtual string GetUserSymbol()
		{
			return string.Empty;
		}
        #endregion
    }


}
