using System.Drawing;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// This class holds Status patterns for each state
    /// </summary>
	public class CStateEntry
	{
		/// <summary>
		/// Stores the default settings
		/// </summary>
		private static int m_DefaultValid;
		/// <summary>
		/// Stores the state of this object
		/// </summary>
		private CVariantValue<int> m_State;
		/// <summary>
		/// stores the the line style
		/// </summary>		
		private CLineStyle m_LineStyle = new CLineStyle();
        /// <summary>
        /// Specifies whether to only use curve color
        /// </summary>
		private bool m_bOnlyCurveColor;
        /// <summary>
        /// Initializes a new instance of the <see cref="CStateEntry"/> class.
        /// </summary>
        internal CStateEntry()
		{
			this.m_LineStyle = new CLineStyle();
			this.m_LineStyle.SetLine(System.Drawing.Drawing2D.DashStyle.Solid, 0, Color.FromArgb(0, 0, 0));
			this.m_bOnlyCurveColor = false;
			m_State = new CVariantValue<int>(-1);
		}
        /// <summary>
        /// Releases unmanaged and - optionally - managed resources
        /// </summary>
        internal void Dispose()
		{
			m_LineStyle = null;
		}
        /// <summary>
        /// Gets the default validity
        /// </summary>
        internal static int GetDefaultValid()
		{
			return m_DefaultValid;
		}
        /// <summary>
        /// Gets the state
        /// </summary>
        public CVariantValue<int> GetState()
		{
			return this.m_State;
		}
        /// <summary>
        /// Sets the state
        /// </summary>
        public void SetState(CVariantValue<int> state)
		{
			m_State = state;
		}
        /// <summary>
        /// Gets the Onlycurvecolor mode
        /// </summary>
        public bool GetOnlyCurveColor()
		{
			return this.m_bOnlyCurveColor;
		}
        /// <summary>
        /// Sets the OnlyCurveColor mode
        /// </summary>
        public void SetOnlyCurveColor(bool newValue)
		{
			this.m_bOnlyCurveColor = newValue;
		}
        /// <summary>
        /// Gets the <see cref="CLineStyle" /> object
        /// </summary>
        public CLineStyle GetLineStyle()
		{
			return this.m_LineStyle;
		}
        /// <summary>
        /// Sets the <see cref="CLineStyle" /> object
        /// </summary>
        public void SetLineStyle(CLineStyle style)
		{
			this.m_LineStyle = style;
		}
	}
}
