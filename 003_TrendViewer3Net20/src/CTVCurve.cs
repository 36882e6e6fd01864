/*
 * Exposes one CTrendCurve to COM clients. Every method and property forwards to the attached curve
 * and, when none is attached, returns a fixed default instead. That default is true for Average,
 * AverageWithThreshold, Enabled, Envelope, RulerViewSync, Visible and GetAuxVisible, and otherwise
 * 0, false, an empty string, null, tcLinear or fsNone. Properties that return styles, scales, the
 * ruler, the symbol, the data or the flood curve build a new wrapper around the curve's object on
 * each read. The Moveable and Priority setters take effect only under a professional license.
 */
using System;
using System.Runtime.InteropServices;

using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    // Enable you to control the relationship of your .NET code to a 
    // visible COM application, so that the .NET code manipulates the
    // application through the application's trappable COM API.
    [ComVisible(true)]
    public class CTVCurve
    {
        #region Fields (1) 

        /// <summary>
        /// The wrapped curve; it is null only after the private constructor, and every member tests
        /// it before use.
        /// </summary>
        private CTrendCurve m_pCurve;

        #endregion Fields 

        #region Constructors (2) 

        /// <summary>
        /// Standard c'tor of the class CTVCurve.
        /// </summary>
        /// <see cref="CTVCurve"/>
        private CTVCurve()
        {
            // Leaves the wrapper detached, so every member returns its default.
            m_pCurve = null;
        }

        /// <summary>
        /// Copy c'tor of the class CTVCurve.
        /// </summary>
        /// <param name="trendCurve">a reference to the CTrendCurve object to copy</param>
        /// <see cref="CTVCurve"/>
        internal CTVCurve(ref CTrendCurve trendCurve)
        {
            // Attach only stores the reference, so later calls act on trendCurve directly.
            Attach(ref trendCurve);
        }
        #endregion Constructors 

        #region Methods (10) 

        // Public Methods (7) 

        public void Capture()
        {
            if (m_pCurve != null)
                m_pCurve.Capture();
        }

        /// <summary>
        /// Reads one auxiliary line value; the enum is passed to the curve as a short, so its
        /// values must fit that range. Detached, it returns 0.
        /// </summary>
        public double GetAuxValue(enumCurveAuxLine index)
        {
            if (m_pCurve != null)
                return m_pCurve.GetAuxValue((short)index);
            return 0;
        }
        /// <summary>
        /// Detached, this reports true.
        /// </summary>
        public bool GetAuxVisible(enumCurveAuxLine index)
        {
            if (m_pCurve != null)
                return m_pCurve.GetAuxVisible((short)index);
            return true;
        }
        /// <summary>
        /// Wraps the curve's state entry at idx in a new CTVStateStyle, or returns null when
        /// detached; index checking is left to GetStateEntry.
        /// </summary>
        public CTVStateStyle GetStateStyle(int idx)
        {
            if (m_pCurve != null)
            {
                CStateEntry stateEntry = m_pCurve.GetStateEntry(idx);

                CTVStateStyle tvStateEntry = new CTVStateStyle(ref stateEntry);
                return tvStateEntry;
            }
            return null;
        }

        /// <summary>
        /// Same short cast as GetAuxValue; does nothing when detached.
        /// </summary>
        public void SetAuxValue(enumCurveAuxLine index, double newValue)
        {
            if(m_pCurve != null)
                m_pCurve.SetAuxValue((short)index, newValue);
        }

        public void SetAuxVisible(enumCurveAuxLine index, bool newValue)
        {
            if(m_pCurve != null)
                m_pCurve.SetAuxVisible((short)index, newValue);
        }

        /// <summary>
        /// Unwraps pStateEntry with GetObject and stores that entry in the curve at idx.
        /// </summary>
        public void SetStateStyle(int idx, CTVStateStyle pStateEntry)
        {
            if (m_pCurve != null)
                m_pCurve.SetStateEntry(idx, pStateEntry.GetObject());
        }

        // Internal Methods (3) 

        /// <summary>
        /// Frees the data of the object
        /// </summary>
        internal void Dispose()
        {
        }
        
        /// <summary>
        /// Attaches an existing CTrendCurve object
        /// </summary>
        /// <param name="pCurve">a reference to the CTrendCurve object to attach</param>
        /// <see cref="CTrendCurve"/>
        internal void Attach(ref CTrendCurve pCurve)
        {
            m_pCurve = pCurve;
        }
        /// <summary>
        /// delivers the reference to the CTrendCurve object
        /// </summary>
        /// <return>reference to the CTrendCurve object</return>
        /// <see cref="CTrendCurve"/>
        internal CTrendCurve GetObject()
        {
            // Null when detached; setters such as FloodCurve, XScale, YScale and SetStateStyle use
            // this to unwrap their arguments.
            return m_pCurve;
        }

        #endregion Methods 

        #region Properties (30) 

        /// <summary>
        /// Forwarded to the curve's average flag; reads true when detached.
        /// </summary>
        public bool Average
        {
            get
            {
                if (m_pCurve == null)
                    return true;
                return m_pCurve.GetAverage();
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetAverage(value);
            }
        }

        /// <summary>
        /// Forwarded band width; 0 when detached.
        /// </summary>
        public int BandWidth
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetBandWidth();
                return 0;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetBandWidth(value);
            }
        }

        /// <summary>
        /// Auxiliary line style, wrapped anew on each read.
        /// </summary>
        public CTVLineStyle AuxLineStyle
        {
            get
            {
                if (m_pCurve != null)
                {
                    CLineStyle lineStyle = m_pCurve.GetAuxLineStyle();

                    CTVLineStyle tvLineStyle = new CTVLineStyle(ref lineStyle);
                    return tvLineStyle;
                }
                return null;
            }
            // The empty private setter leaves the property read-only to clients.
            private set
            {
            }
        }

        /// <summary>
        /// Reads true when detached.
        /// </summary>
        public bool AverageWithThreshold
        {
            get
            {
                if (m_pCurve == null)
                    return true;
                return m_pCurve.GetAverageWithThreshold();
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetAverageWithThreshold(value);
            }
        }

        /// <summary>
        /// A read wraps whatever GetFloodCurve returns in a new CTVCurve, even a null curve, whose
        /// members then return defaults. Writing null is ignored, so the flood curve cannot be
        /// cleared through this property.
        /// </summary>
        public CTVCurve FloodCurve
        {
            get
            {
                if (m_pCurve != null)
                {
                    CTrendCurve floodCurve = m_pCurve.GetFloodCurve();
                    CTVCurve  tvFloodCurve = new CTVCurve(ref floodCurve);
                    return tvFloodCurve;
                }
                return null;
            }
            set
            {
                if (m_pCurve != null && value != null)
                    m_pCurve.SetFloodCurve(value.GetObject());
            }
        }

        /// <summary>
        /// Forwarded flood y value; 0 when detached.
        /// </summary>
        public double FloodYValue
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetFloodYValue();
                return 0;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetFloodYValue(value);
            }
        }

        /// <summary>
        /// Detached, this reports fsNone.
        /// </summary>
        public CCurveData.enumFloodStyle FloodStyle
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetFloodStyle();
                return CCurveData.enumFloodStyle.fsNone;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetFloodStyle(value);
            }
        }

        /// <summary>
        /// Wraps the curve's CTrendArray in a new CTVData on each read; the setter is private and
        /// empty.
        /// </summary>
        public CTVData Data
        {
            get
            {
                if (m_pCurve != null)
                {
                    CTrendArray data = m_pCurve.GetData();
                    CTVData tvData = new CTVData(ref data);
                    return tvData;
                }
                return null;
            }
            private set
            {
            }
        }

        /// <summary>
        /// Both symbol drawing flags read false when detached.
        /// </summary>
        public bool DrawSymbolAlways
        {
            get
            {
                if(m_pCurve != null)  
                    return m_pCurve.GetDrawSymbolAlways();
                return false;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetDrawSymbolAlways(value);
            }
        }

        public bool DrawSymbolWithCurveColor
        {
            get
            {
                if(m_pCurve != null)
                    return m_pCurve.GetDrawSymbolWithCurveColor();
                return false;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetDrawSymbolWithCurveColor(value);
            }
        }

        /// <summary>
        /// Reads true when detached.
        /// </summary>
        public bool Enabled
        {
            get
            {
                if (m_pCurve == null)
                    return true;
                return m_pCurve.GetEnabled();
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetEnabled(value);
            }
        }

        /// <summary>
        /// Reads true when detached.
        /// </summary>
        public bool Envelope
        {
            get
            {
                if (m_pCurve == null)
                    return true;
                return m_pCurve.GetEnvelope();
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetEnvelope(value);
            }
        }

        /// <summary>
        /// Forwarded envelope threshold; 0 when detached.
        /// </summary>
        public int EnvelopeThreshold
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetEnvelopeThreshold();
                return 0;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetEnvelopeThreshold(value);
            }
        }
        /// <summary>
        /// Fill style, wrapped anew on each read and read-only to clients.
        /// </summary>
        public CTVFillStyle FillStyle
        {
            get
            {
                if (m_pCurve != null)
                {
                    CFillStyle fillStyle = m_pCurve.GetFillStyle();

                    CTVFillStyle tvFillStyle = new CTVFillStyle(ref fillStyle);
                    return tvFillStyle;
                }
                return null;
            }
            private set
            {
            }
        }

        /// <summary>
        /// Curve index from the curve; 0 when detached and read-only to clients.
        /// </summary>
        public short Index
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetIndex();
                return 0;
            }
            private set
            {
            }
        }

        /// <summary>
        /// Main line style, wrapped anew in a CTVLineStyle on each read.
        /// </summary>
        public CTVLineStyle LineStyle
        {
            get
            {
                if (m_pCurve != null)
                {
                    CLineStyle lineStyle = m_pCurve.GetLineStyle();

                    CTVLineStyle tvLineStyle = new CTVLineStyle(ref lineStyle);
                    return tvLineStyle;
                }
                return null;
            }
            private set
            {
            }
        }
        /// <summary>
        /// Reads freely, but a write is dropped silently unless CTrendLicense reports a
        /// professional license.
        /// </summary>
        public short Moveable
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetMoveable();
                return 0;
            }
            set
            {
                // The license check runs before the null test and creates a new license object on
                // every write.
                CTrendLicense trendLicense = new CTrendLicense();
                if (!trendLicense.IsProfessional())
                    return;
                if(m_pCurve != null)
                    m_pCurve.SetMoveable(value);
            }
        }

        /// <summary>
        /// Same license gate on writes as Moveable.
        /// </summary>
        public int Priority
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetPriority();
                return 0;
            }
            set
            {
                CTrendLicense trendLicense = new CTrendLicense();
                if (!trendLicense.IsProfessional())
                    return;
                if(m_pCurve != null)
                    m_pCurve.SetPriority(value);
            }
        }
        /// <summary>
        /// Reads true when detached.
        /// </summary>
        public bool RulerViewSync
        {
            get
            {
                if (m_pCurve == null)
                    return true;
                return m_pCurve.GetRulerViewSync();
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetRulerViewSync(value);
            }
        }

        /// <summary>
        /// Returns the curve's CLegendView in a new CTVRuler on each read.
        /// </summary>
        public CTVRuler Ruler
        {
            get
            {
                if (m_pCurve != null)
                {
                    CLegendView ruler = m_pCurve.GetRuler();

                    CTVRuler tvRuler = new CTVRuler(ref ruler);
                    return tvRuler;
                }
                return null;
            }
            private set
            {
            }
        }

        /// <summary>
        /// Forwarded to GetStateEntryCount and SetStateEntryCount; 0 when detached.
        /// </summary>
        public int StateStylesCount
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetStateEntryCount();
                return 0;
            }
            set
            {
                if (m_pCurve != null)
                    m_pCurve.SetStateEntryCount(value);
            }
        }

        /// <summary>
        /// Backed by the curve's GetStatePointFrom and SetStatePointFrom; false when detached.
        /// </summary>
        public bool StateFromPoint
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetStatePointFrom();
                return false;
            }
            set
            {
                if (m_pCurve != null)
                    m_pCurve.SetStatePointFrom(value);
            }
        }

        /// <summary>
        /// Symbol wrapped anew in a CTVSymbol on each read.
        /// </summary>
        public CTVSymbol Symbol
        {
            get
            {
                if (m_pCurve != null)
                {
                    CCurveSymbol symbol = m_pCurve.GetSymbol();

                    CTVSymbol tvSymbol = new CTVSymbol(ref symbol);
                    return tvSymbol;
                }
                return null;
            }
            private set
            {
            }
        }

        /// <summary>
        /// Forwarded symbol step; 0 when detached.
        /// </summary>
        public int SymbolStep
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetSymbolStep();
                return 0;
            }
            set
            {
                if (m_pCurve != null)
                    m_pCurve.SetSymbolStep(value);
            }
        }

        public string Text
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetText();
                // Detached, Text returns an empty string, while UserSymbol returns null.
                return string.Empty;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetText(value);
            }
        }

        public enumCurveTypes TypeTrendCurve
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetTypeTrendCurve();
                // Detached, this reports tcLinear.
                return enumCurveTypes.tcLinear;
            }
            set
            {
                if (m_pCurve != null)
                    m_pCurve.SetTypeTrendCurve(value);
            }
        }

        public string UserSymbol
        {
            get
            {
                if (m_pCurve != null)
                    return m_pCurve.GetUserSymbol();
                return null;
            }
            set
            {
                if (m_pCurve != null)
                    m_pCurve.SetUserSymbol(value);
            }
        }

        /// <summary>
        /// Reads true when detached.
        /// </summary>
        public bool Visible
        {
            get
            {
                if (m_pCurve == null)
                    return true;
                return m_pCurve.GetVisible();
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetVisible(value);
            }
        }

        /// <summary>
        /// A read wraps the curve's x scale in a new CTVXScale; a write unwraps the given wrapper
        /// with GetObject.
        /// </summary>
        public CTVXScale XScale
        {
            get
            {
                if (m_pCurve != null)
                {
                    CTrendScale xScale = m_pCurve.GetXScale();

                    CTVXScale tvXScale = new CTVXScale(ref xScale);
                    return tvXScale;
                }
                return null;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetXScale(value.GetObject());
            }
        }

        /// <summary>
        /// Same pattern for the y scale with CTVYScale.
        /// </summary>
        public CTVYScale YScale
        {
            get
            {
                if (m_pCurve != null)
                {
                    CTrendScale yScale = m_pCurve.GetYScale();

                    CTVYScale tvYScale = new CTVYScale(ref yScale);
                    return tvYScale;
                }
                return null;
            }
            set
            {
                if(m_pCurve != null)
                    m_pCurve.SetYScale(value.GetObject());
            }
        }

        #endregion Properties 
    }
}
