/*
 * COM-visible wrapper that exposes one CTrendScale Y scale through properties and methods that
 * follow the IDL ids in the comments. Internal code binds it to a scale through the constructor or
 * Attach, and GetObject hands that scale back. Every member first checks whether a scale is bound.
 * If none is, getters return fixed defaults and setters and actions do nothing. Otherwise each
 * call is passed straight to the scale. The line style, position and range are wrapped in new
 * objects on every read.
 */
namespace TrendViewer3.Net20
{
    using LANTAVIA.Libraries.Core;
    using LANTAVIA.Libraries.Core.Generic;
    using LANTAVIA.Libraries.TrendLib;
    using System;
    using System.Drawing;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Makes the public members reachable from COM clients.
    /// </summary>
    [ComVisible(true)]
    public class CTVYScale
    {
        /// <summary>
        /// Null while no scale is bound; every public member tests it before use.
        /// </summary>
        private CTrendScale m_pYScale = null;

        /// <summary>
        /// Leaves the wrapper unbound and, being private, cannot be used from outside the class.
        /// </summary>
        private CTVYScale()
        {
            m_pYScale = null;
        }

        /// <summary>
        /// Stores a reference to the caller's scale, so every setter changes that same object.
        /// </summary>
        internal CTVYScale(ref CTrendScale trendYScale)
        {
            Attach(ref trendYScale);
        }

        /// <summary>
        /// Releases nothing; the bound scale is left as it is.
        /// </summary>
        internal void Dispose()
        {
        }

        /// <summary>
        /// Can rebind the wrapper to another scale at any time; passing null makes every member
        /// fall back to its default.
        /// </summary>
        internal void Attach(ref CTrendScale pYScale)
        {
            m_pYScale = pYScale;
        }

        /// <summary>
        /// Returns the bound scale, or null when none is bound.
        /// </summary>
        internal CTrendScale GetObject()
        {
            return (m_pYScale);
        }

        // IDL:[id(2)] VARIANT_BOOL DataRangeEnabled;
        public bool DataRangeEnabled
        {
            // Returns false when no scale is bound, unlike most other flags here, which return
            // true.
            get
            {
                if (m_pYScale == null)
                {
                    return false;
                }
                return (m_pYScale.GetDataRangeEnabled());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetDataRangeEnabled(value);
            }
        }

        // IDL:[id(3)] short Index;
        public Int16 Index
        {
            // Returns 0 when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return 0;
                }
                return (m_pYScale.GetIndex());
            }
            // The empty private setter makes Index read-only to callers.
            private set
            {
            }
        }

        // IDL:[id(4)] long SecGrid;
        public Int32 SecGrid
        {
            // Returns 0 when no scale is bound; a setter with no scale is ignored.
            get
            {
                if (m_pYScale == null)
                {
                    return 0;
                }
                return (m_pYScale.GetSecGrid());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetSecGrid(value);
            }
        }


        // IDL:[id(5)] long DivGrid;
        public Int32 DivGrid
        {
            // Same fallback as SecGrid: 0 when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return 0;
                }
                return (m_pYScale.GetDivGrid());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetDivGrid(value);
            }
        }


        // IDL:[id(6)] double MainGrid;
        public double MainGrid
        {
            // Returns 0.0 when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return 0.0;
                }
                return (m_pYScale.GetMainGrid());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetMainGrid(value);
            }
        }

        // IDL:[id(7)] BSTR GridTextFormat;
        public string GridTextFormat
        {
            // Returns an empty string when no scale is bound; the other format strings below do
            // the same.
            get
            {
                if (m_pYScale == null)
                {
                    return (String.Empty);
                }
                return (m_pYScale.GetGridTextFormat());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetGridTextFormat(value);
            }
        }

        // IDL:[id(8)] BSTR ToolTipFormat;
        public string ToolTipFormat
        {
            get
            {
                if (m_pYScale == null)
                {
                    return (String.Empty);
                }
                return (m_pYScale.GetToolTipFormat());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetToolTipFormat(value);
            }
        }

        // IDL:[id(9)] BSTR EdgeTextFormat;
        public string EdgeTextFormat
        {
            get
            {
                if (m_pYScale == null)
                {
                    return (String.Empty);
                }
                return (m_pYScale.GetEdgeTextFormat());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetEdgeTextFormat(value);
            }
        }


        // IDL:[id(11)] long Priority;
        public Int32 Priority
        {
            // Returns 0 when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return 0;
                }
                return (m_pYScale.GetPriority());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetPriority(value);
            }
        }


        // IDL:[id(12)] AuxLineTyp AuxLine;
        public enumAuxLineTyp AuxLine
        {
            // Returns tlInvalid when no scale is bound, so callers can tell an unbound wrapper
            // from a real setting.
            get
            {
                if (m_pYScale == null)
                {
                    return (enumAuxLineTyp.tlInvalid);
                }
                return (m_pYScale.GetAuxLineType());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetAuxLineType(value);
            }
        }

        // IDL:[id(14)] BSTR Text;
        public string Text
        {
            // Returns an empty string when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return (String.Empty);
                }
                return (m_pYScale.GetText());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetText(value);
            }
        }

        // IDL:[id(15)] TextAlignment TextAlign;
        public enumTextAlign TextAlign
        {
            // Returns taCenter when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return (enumTextAlign.taCenter);
                }
                return (m_pYScale.GetTextAlign());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetTextAlign(value);
            }
        }

        // IDL:[id(16)] OLE_COLOR ForeColor;
        public Color ForeColor
        {
            get
            {
                if (m_pYScale == null)
                {
                    // FromArgb with three arguments sets alpha to 255, so the default is opaque
                    // black.
                    return (Color.FromArgb(0, 0, 0));
                }
                return (m_pYScale.GetForeColor());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetForeColor(value);
            }
        }

        // IDL:[id(17)] VARIANT_BOOL Interactive;
        public bool Interactive
        {
            // Returns true when no scale is bound; RangeMoveOnly, Modulo360Degrees, Enabled,
            // Visible, Mirrored and XYScaleEnabled share this default.
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetInteractive());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetInteractive(value);
            }
        }


        // IDL:[id(18)] VARIANT_BOOL RangeMoveOnly;
        public bool RangeMoveOnly
        {
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetRangeMoveOnly());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetRangeMoveOnly(value);
            }
        }


        // IDL:[id(19)] VARIANT_BOOL Modulo360Degrees;
        public bool Modulo360Degrees
        {
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetModulo360Degrees());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetModulo360Degrees(value);
            }
        }


        // IDL:[id(20)] VARIANT_BOOL Enabled;
        public bool Enabled
        {
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetEnabled());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetEnabled(value);
            }
        }


        // IDL:[id(21)] VARIANT_BOOL Visible;
        public bool Visible
        {
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetVisible());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetVisible(value);
            }
        }


        // IDL:[id(22)] VARIANT_BOOL Mirrored;
        public bool Mirrored
        {
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetMirrored());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetMirrored(value);
            }
        }


        // IDL:[id(23)] ScaleTypes Type;
        public enumScaleTypes Type
        {
            // Returns tsDecimal when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return (enumScaleTypes.tsDecimal);
                }
                return (m_pYScale.GetTypeScale());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetTypeScale(value);
            }
        }


        // IDL:[id(24)] VARIANT_BOOL XYScaleEnabled;
        public bool XYScaleEnabled
        {
            get
            {
                if (m_pYScale == null)
                {
                    return true;
                }
                return (m_pYScale.GetXYScaleEnabled());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetXYScaleEnabled(value);
            }
        }


        // IDL:[id(25)] double Res;
        public double Res
        {
            // Returns 0.0 when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return 0.0;
                }
                return (m_pYScale.GetRes());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetRes(value);
            }
        }

        // IDL:[id(26)] double AuxStart;
        public double AuxStart
        {
            // AuxStart, AuxStep and AuxCount each return zero when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return 0.0;
                }
                return (m_pYScale.GetAuxStart());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetAuxStart(value);
            }
        }


        // IDL:[id(27)] double AuxStep;
        public double AuxStep
        {
            get
            {
                if (m_pYScale == null)
                {
                    return 0.0;
                }
                return (m_pYScale.GetAuxStep());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetAuxStep(value);
            }
        }


        // IDL:[id(28)] long AuxCount;
        public Int32 AuxCount
        {
            get
            {
                if (m_pYScale == null)
                {
                    return 0;
                }
                return (m_pYScale.GetAuxCount());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetAuxCount(value);
            }
        }


        // IDL:[id(29)] VARIANT_BOOL AutoCapture;
        public bool AutoCapture
        {
            // Returns false when no scale is bound.
            get
            {
                if (m_pYScale == null)
                {
                    return false;
                }
                return (m_pYScale.GetAutoCapture());
            }
            set
            {
                if (m_pYScale == null)
                {
                    return;
                }
                m_pYScale.SetAutoCapture(value);
            }
        }


        // IDL:[id(30)] [propget] ILantaviaTrendGridLineStyle* AuxLineStyle;
        public CTVLineStyle AuxLineStyle
        {
            // Builds a new CTVLineStyle around the scale's line style on each read, so two reads
            // give different wrapper objects; returns null when no scale is bound.
            get
            {
                if (m_pYScale != null)
                {
                    CLineStyle pStyle = m_pYScale.GetAuxLineStyle();
                    CTVLineStyle pTVStyle = new CTVLineStyle(ref pStyle);
                    return (pTVStyle);
                }
                return null;
            }
            // Empty private setter: the style object itself cannot be replaced, only changed
            // through the returned wrapper.
            private set
            {
            }
        }

        // IDL:[id(31)] [propget] ILantaviaTrendScalePosition* Position;
        public CTVPosition Position
        {
            // Like AuxLineStyle, returns a new wrapper on each read and null when no scale is
            // bound.
            get
            {
                if (m_pYScale != null)
                {
                    CScalePosition pPosition = m_pYScale.GetPosition();
                    CTVPosition pTVPosition = new CTVPosition(ref pPosition);
                    return (pTVPosition);
                }
                return null;
            }
            private set
            {
            }
        }

        // IDL:[id(32)] [propget] ILantaviaTrendScaleRange* Range;
        public CTVRange Range
        {
            // Wraps the scale's range in a new CTVRange on each read; null when no scale is bound.
            get
            {
                if (m_pYScale != null)
                {
                    CScaleRange pRange = m_pYScale.GetRange();
                    CTVRange pTVRange = new CTVRange(ref pRange);
                    return (pTVRange);
                }
                return null;
            }
            private set
            {
            }
        }

        // IDL:[id(33)] HRESULT GetMarginFactor([in] MarginIndexes index, [out, retval] double *pValue);
        public double GetMarginFactor(enumMargins index)
        {
            // The index is cast to int here, while SetMarginFactor passes the enum value
            // unchanged; returns 0.0 when no scale is bound.
            if (m_pYScale != null)
            {
                return (m_pYScale.GetMarginFactor((int) index));
            }
            return (0.0);
        }

        // IDL:[id(34)] HRESULT SetMarginFactor([in] MarginIndexes index, [in] double newValue);
        public void SetMarginFactor(enumMargins index, double newValue)
        {
            // Does nothing when no scale is bound.
            if (m_pYScale == null)
            {
                return;
            }
            m_pYScale.SetMarginFactor(index, newValue);
        }

        // IDL:[id(35)] HRESULT CalculatePoint([in] double value, [out] double *pX, [out] double *pY, [out] VARIANT_BOOL *pIsInArea);
        public bool CalculatePoint(double value, ref Int32 pX, ref Int32 pY)
        {
            if (m_pYScale != null)
            {
                // The ref ints are boxed into variant values so the scale can fill them, then
                // copied back into pX and pY.
                CVariantValue<Int32> _pX = new CVariantValue<Int32>(pX);
                CVariantValue<Int32> _pY = new CVariantValue<Int32>(pY);
                bool result = m_pYScale.CalculatePoint(value, ref _pX, ref _pY);
                _pX.GetValue(ref pX);
                _pY.GetValue(ref pY);
                return result;
            }
            // With no scale bound, pX and pY stay unchanged and true is returned.
            return (true);
        }

        // IDL:[id(36)] HRESULT CalculateValue([in] double x, [in] double y, [out] double *pValue, [out] VARIANT_BOOL *pIsInArea);
        public bool CalculateValue(Int32 x, Int32 y, ref double pValue)
        {
            bool result;

            if (m_pYScale != null)
            {
                // pValue travels through a variant value in the same way as in CalculatePoint.
                CVariantValue<double> _pValue = new CVariantValue<double>(pValue);
                result = m_pYScale.CalculateValue(x, y, ref _pValue);
                _pValue.GetValue(ref pValue);
                return result;
            }
            // With no scale bound, pValue stays unchanged and true is returned.
            return (true);
        }

        // IDL:[id(37)] HRESULT FormatDataString([in] VARIANT vValue, [out, retval] BSTR *pstrValue);
        public string FormatDataString(double vValue)
        {
            // Returns an empty string when no scale is bound.
            if (m_pYScale != null)
            {
                return (m_pYScale.FormatDataString(vValue));
            }
            return (string.Empty);
        }

        // IDL:[id(38)] HRESULT Capture();
        public void Capture()
        {
            // Does nothing when no scale is bound.
            if (m_pYScale != null)
            {
                m_pYScale.Capture();
            }
            return;
        }
    }
}
