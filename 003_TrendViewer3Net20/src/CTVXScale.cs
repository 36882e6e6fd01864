/*
 * Exposes one X scale of a trend to COM clients as a thin facade over a CTrendScale held by
 * reference. The internal constructor or Attach supplies the scale, and each public property and
 * method then forwards to the matching Get/Set call on it. When no scale is attached, getters
 * return fixed defaults instead of throwing, and setters, Capture and the margin setter do
 * nothing, so a detached wrapper can be read without a null check. Range, position and line-style
 * objects are handed out as new wrapper instances built around the objects the scale returns.
 */
using System;
using System.Runtime.InteropServices;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
  /// <summary>
  /// Summary description for CTVXScale.
  /// </summary>
  [ComVisible(true)]
  public class CTVXScale
    {
    #region members & constructs
        /// <summary>
        /// Every member below tests this field for null before use, which is what gives a detached
        /// wrapper its default values.
        /// </summary>
        private CTrendScale m_pXScale;
        /// <summary>
        /// Parameterless construction stays inside this class and yields a detached wrapper with no
        /// scale.
        /// </summary>
        private CTVXScale()
        {
        m_pXScale = null;
        }	
        /// <summary>
        /// Binds the wrapper to an existing scale at creation; the ref parameter is only read, so
        /// the caller's variable is not reassigned.
        /// </summary>
        internal CTVXScale( ref CTrendScale trendXScale )
        {
        Attach(ref trendXScale);
        }
        internal void Dispose()
        {
        }
        /// <summary>
        /// Replaces the wrapped scale, so later reads and writes go to the new object; passing null
        /// returns the wrapper to its detached defaults.
        /// </summary>
        internal void Attach( ref CTrendScale pXScale )
        {
            m_pXScale = pXScale;
        }
        /// <summary>
        /// Hands the wrapped scale back to other internal code, or null when detached.
        /// </summary>
        internal CTrendScale GetObject()
        {
            return m_pXScale;
        }

        /// <summary>
        /// When detached this reports false, unlike most bool properties below, which report true
        /// when no scale is attached.
        /// </summary>
        public bool DataRangeEnabled
        {
            get
            {
                if (m_pXScale == null ) return false;
                return m_pXScale.GetDataRangeEnabled();
            }
            set
            {
                if (m_pXScale == null) return;
                m_pXScale.SetDataRangeEnabled(value);
            }
        }

        //*** Index Property ***//
        public Int16 Index
        {
            // The id comes from the scale as an Int16; a detached wrapper also reports 0, so 0
            // alone does not show whether a scale is attached.
            get
            {
                if (m_pXScale != null)
                    return m_pXScale.GetInstId();
                return 0;
            }
            private set
            {
            }
        }


        //*** Secondary Grid Property ***//
        public int SecGrid
        {
            get
            {
                if (m_pXScale != null)
                    return m_pXScale.GetSecGrid();
                return 0;
            }
            set
            {
                if (m_pXScale != null)
                    m_pXScale.SetSecGrid(value);
            }
        }

        //*** Division Grid Property ***//
        public int DivGrid
        {
            get
            {
                if (m_pXScale != null)
                    return m_pXScale.GetDivGrid();
                return 0;
            }
            set
            {
                if (m_pXScale != null)
                    m_pXScale.SetDivGrid(value);
            }
        }

        //*** Main Grid Property ***//
        public double MainGrid
        {
            // Detached, the main grid reads as 0.0 and writes are dropped.
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetMainGrid();
                return 0.0;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetMainGrid(value);
                }
        }

        /// <summary>
        /// The three format strings below read as String.Empty when detached, never null.
        /// </summary>
        public string GridTextFormat
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetGridTextFormat();
                return String.Empty;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetGridTextFormat(value);
                }
        }

        public string ToolTipFormat
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetToolTipFormat();
                return String.Empty;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetToolTipFormat(value);
                }
        }

        public string EdgeTextFormat
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetEdgeTextFormat();
                return String.Empty;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetEdgeTextFormat(value);
                }
        }

        public int Priority
        {
            get {
                if ( m_pXScale != null)
                    return m_pXScale.GetPriority();
                return 0;
                }
            set {
                if ( m_pXScale != null)
                    m_pXScale.SetPriority(value);
                }
        }
        //*** Auxiliary-Line Properties ***//
        public enumAuxLineTyp AuxLine
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetAuxLineType();
                // tlInvalid marks the detached case, so callers can tell it apart from a real line
                // type.
                return enumAuxLineTyp.tlInvalid;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetAuxLineType(value);
                }
        }
        public string Text
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetText();
                return String.Empty;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetText(value);
                }
        }
        public enumTextAlign TextAlign
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetTextAlign();
                // Detached, alignment reads as centred rather than an invalid value.
                return enumTextAlign.taCenter;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetTextAlign(value);
                }
        }
        /// <summary>
        /// From here on most bool properties report true when no scale is attached;
        /// DataRangeEnabled and AutoCapture are the ones that report false.
        /// </summary>
        public bool LegendDateVisible
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetLegendDateVisible();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetLegendDateVisible(value);
                }
        }
    
        public System.Drawing.Color ForeColor
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetForeColor();
                // Detached default is opaque black: FromArgb with three components sets alpha to
                // 255.
                return System.Drawing.Color.FromArgb(0,0,0);
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetForeColor(value);
                }
        }

        public bool Interactive
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetInteractive();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetInteractive(value);
                }
        }
    
        public bool RangeMoveOnly
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetRangeMoveOnly();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetRangeMoveOnly(value);
                }
        }

        public bool Modulo360Degrees
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetModulo360Degrees();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetModulo360Degrees(value);
                }
        }

        public bool Enabled
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetEnabled();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetEnabled(value);
                }
        }
    
        public bool Visible
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetVisible();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetVisible(value);
                }
        }

        public bool Mirrored
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetMirrored();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetMirrored(value);
                }
        }

        //*** X-Scale Specific Properties ***//
        public enumScaleTypes Type
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetTypeScale();
                // Detached, the scale type reads as decimal.
                return enumScaleTypes.tsDecimal;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetTypeScale(value);
                }
        }

        public bool FollowMode
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetFollowMode();
                }
            set
            {
                if (m_pXScale != null)
                    m_pXScale.SetFollowMode(value);
            }
        }

        //*** AutoFollowMode Property ***//
        public bool AutoFollowMode
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetAutoFollowMode();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetAutoFollowMode(value);
                }
        }

        public bool AbsoluteTime
        {
            get{
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetAbsoluteTime();
                }
            set{
                if (m_pXScale != null)
                    m_pXScale.SetAbsoluteTime(value);
                }
        } 

        //*** Resolution Property ***//
        public double Res
        {
            // Detached, the resolution reads as 0.0 and writes are dropped.
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetRes();
                return 0.0;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetRes(value);
                }
        }
    
        //*** TREND - Shared Mode Property ***//
        public bool Shared
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetShared();
            }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetShared(value);
                }
        }

        public bool FollowModeButton
        {
            get {
                if (m_pXScale == null)
                    return true;
                return m_pXScale.GetFollowModeButton();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetFollowModeButton(value);
                }
        }

        public double AuxStart
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetAuxStart();
                return 0.0;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetAuxStart(value);
                }
        }

        public double AuxStep
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetAuxStep();
                return 0.0;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetAuxStep(value);
                }
        }

        public int AuxCount
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetAuxCount();
                return 0;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetAuxCount(value);
                }
        }

        public string TimeZoneName
        {
            get {
                if (m_pXScale != null)
                    return m_pXScale.GetTimeZoneName();
                return String.Empty;
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetTimeZoneName(value);
                }
        }

        public bool AutoCapture
        {
            get {
                // Detached, automatic capture reads as false, matching DataRangeEnabled.
                if (m_pXScale == null)
                    return false;
                return m_pXScale.GetAutoCapture();
                }
            set {
                if (m_pXScale != null)
                    m_pXScale.SetAutoCapture(value);
                }
        }

        /// <summary>
        /// Each read builds a new CTVLineStyle around the line style the scale returns, so two
        /// reads give distinct wrapper objects; null when detached. The setter is private and
        /// empty, so outside code cannot replace the property.
        /// </summary>
        public CTVLineStyle AuxLineStyle
        {
            get {
                if (m_pXScale != null)
                {
                    CLineStyle linestyle = m_pXScale.GetAuxLineStyle();
                    CTVLineStyle cs = new CTVLineStyle(ref linestyle);
                    return cs;
                }
                return null;
                }
            private set {
                }
        }

        /// <summary>
        /// Same pattern as AuxLineStyle: a fresh CTVPosition per read, null when detached.
        /// </summary>
        public CTVPosition Position
        {
            get {
                if (m_pXScale != null)
                {
                    CScalePosition position = m_pXScale.GetPosition();
                    CTVPosition pos = new CTVPosition(ref position);
                    return pos;
                }
                return null;
                }
            private set {
                }
        }

        /// <summary>
        /// A fresh CTVRange per read around the scale's CScaleRange; writes through its properties
        /// go to that range object. Null when detached.
        /// </summary>
        public CTVRange Range
        {
            get {
                if (m_pXScale != null)
                {
                    CScaleRange range = m_pXScale.GetRange();
                    CTVRange vrange = new CTVRange(ref range);
                    return vrange;
                }
                return null;
                }
            private set {
                }
        }

        /// <summary>
        /// The margin index is passed to the scale as its int value; detached, the factor reads as
        /// 0.0.
        /// </summary>
        public double GetMarginFactor(enumMargins index)
        {
            if (m_pXScale != null)
                return m_pXScale.GetMarginFactor((int)index);
            return 0.0;
        }
        public void SetMarginFactor(enumMargins index, double newValue)
        {
            if (m_pXScale != null)
                m_pXScale.SetMarginFactor(index, newValue);
        }

        /// <summary>
        /// Maps a scale value to a pixel point. pX and pY are placed in CVariantValue holders
        /// seeded with their current values, the scale fills them, and the results are copied back
        /// to the ref arguments; the returned bool is the scale's in-range flag. Detached, pX and
        /// pY are left as passed and true is returned.
        /// </summary>
        public bool CalculatePoint(double value, ref int pX, ref int pY)
        {
            if (m_pXScale != null)
            {
                CVariantValue<int> x = new CVariantValue<int>(pX);
                CVariantValue<int> y = new CVariantValue<int>(pY);
                bool bInRange = m_pXScale.CalculatePoint(value, ref x, ref y);
                x.GetValue(ref pX);
                y.GetValue(ref pY);
                return bInRange;
            }
            return true;
        }
        /// <summary>
        /// The reverse of CalculatePoint: a pixel is turned into a scale value through a
        /// CVariantValue holder seeded with pValue and copied back. Detached, pValue is unchanged
        /// and true is returned.
        /// </summary>
        public bool CalculateValue(int x, int y, ref double pValue)
        {
            if (m_pXScale != null)
            {
                CVariantValue<double> val = new CVariantValue<double>(pValue);
                bool bInRange = m_pXScale.CalculateValue(x, y, ref val);
                val.GetValue(ref pValue);
                return bInRange;
            }
            return true;
        }

        /// <summary>
        /// Text for a value as the scale formats it; String.Empty when detached.
        /// </summary>
        public string FormatDataString(double Value)
        {
            if (m_pXScale != null)
                return m_pXScale.FormatDataString(Value);
            return String.Empty;
        }

        /// <summary>
        /// Forwards to the scale's Capture; a detached wrapper ignores the call.
        /// </summary>
        public void Capture()
        {
            if (m_pXScale != null)
                m_pXScale.Capture();
        }
        #endregion

        /// <summary>
        /// tsInvalid = -1 sits below the valid types, which run from 0 to 3.
        /// </summary>
        public enum enumXScaleTypes
        {
            tsInvalid = -1,
            tsDecimal = 0,
            tsDegree = 1,
            tsLogarithmic = 2,
            tsTime = 3,
        }
        }
}
