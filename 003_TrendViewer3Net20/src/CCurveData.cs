using System.Drawing;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    public class CCurveData
    {
        private CTrendScale m_pXScale;
        private CTrendScale m_pYScale;
        private CTrendScale m_pOldXScale;
        private CTrendScale m_pOldYScale;
        private int m_Priority;
        private bool m_DrawSymbolWithCurveColor;
        private enumFloodStyle m_FloodStyle;
        private CTrendCurve m_pFloodCurve;
        private double m_FloodYValue;
        private CCurveSymbol m_pSymbol;
        private int m_SymbolStep;
        private Point m_MousePoint;
        private CTooltip m_pToolTipWindow;
        private short m_CurveMoveable;
        private LANTAVIA.Libraries.CBitmask m_State=new LANTAVIA.Libraries.CBitmask();
        private bool m_DrawSymbolAlways = true;
        private string m_Text = string.Empty;
        private enumCurveSymbols m_SymbolId = enumCurveSymbols.tcInvalid;
        private enumCurveSymbols m_TmpSymbolId = enumCurveSymbols.tcInvalid;
        private string m_UserSymbol = string.Empty;
        private int m_EnvelopeThreshold = 4000;
        private int m_BandWidth = 25;

        internal CCurveData()
        {
            m_pXScale = null;
            m_pYScale = null;
            m_Priority = 0;

            m_pFloodCurve = null;
            m_FloodYValue = 0.0;
            m_FloodStyle = enumFloodStyle.fsNone;

            m_SymbolStep = 0;
            m_EnvelopeThreshold = 4000;

            m_pOldXScale = null;
            m_pOldYScale = null;

            this.m_MousePoint.X = -1;
            this.m_MousePoint.Y = -1;
            m_pToolTipWindow = null;
            m_pSymbol = new CPolylineCurveSymbol();
            this.SetStatePointFrom(true);
            this.SetRulerViewSync(false);
            m_UserSymbol = string.Empty;
            m_SymbolId = enumCurveSymbols.tcInvalid;
            m_TmpSymbolId = enumCurveSymbols.tcInvalid;
            m_CurveMoveable = (int)eCurveMove.mcNone;
        }

        internal void Dispose()
        {
            if (m_pSymbol != null)
            {
                m_pSymbol = null;
            }
        }

        /// <summary>Gets or sets the RulerViewSync property.</summary>
        public bool RulerViewSync
        {
            get { return this.m_State.IsSet((int)eStates.tcRulerViewSync); }
            set { this.m_State.Set((int)eStates.tcRulerViewSync, value); }
        }

        /// <summary>Gets the enabled state (tcEnabled bit).</summary>
        public bool GetEnabled()
        {
            return this.m_State.IsSet((int)eStates.tcEnabled);
        }
        /// <summary>Sets the enabled state.</summary>
        public void SetEnabled(bool enable)
        {
            this.m_State.Set((int)eStates.tcEnabled, enable);
        }

        /// <summary>Gets the visible state (tcVisible bit).</summary>
        public bool GetVisible()
        {
            return this.m_State.IsSet((int)eStates.tcVisible);
        }
        /// <summary>Sets the visible state.</summary>
        public void SetVisible(bool visible)
        {
            this.m_State.Set((int)eStates.tcVisible, visible);
        }

        /// <summary>Gets the curve move state.</summary>
        public short GetMoveable()
        {
            return this.m_CurveMoveable;
        }
        /// <summary>Sets the curve move state.</summary>
        public void SetMoveable(short value)
        {
            this.m_CurveMoveable = value;
        }

        /// <summary>Gets the average state (tcAverage bit).</summary>
        public bool GetAverage()
        {
            return this.m_State.IsSet((int)eStates.tcAverage);
        }
        /// <summary>Sets the average state.</summary>
        public void SetAverage(bool average)
        {
            this.m_State.Set((int)eStates.tcAverage, average);
        }

        /// <summary>Gets the average with threshold state.</summary>
        public bool GetAverageWithThreshold()
        {
            return this.m_State.IsSet((int)eStates.tcAverageWithThreshold);
        }
        /// <summary>Sets the average with threshold state.</summary>
        public void SetAverageWithThreshold(bool average)
        {
            this.m_State.Set((int)eStates.tcAverageWithThreshold, average);
        }

        /// <summary>Gets the envelope state.</summary>
        public bool GetEnvelope()
        {
            return this.m_State.IsSet((int)eStates.tcEnvelope);
        }
        /// <summary>Sets the envelope state.</summary>
        public void SetEnvelope(bool envelope)
        {
            this.m_State.Set((int)eStates.tcEnvelope, envelope);
        }

        /// <summary>Gets the start point state.</summary>
        public bool GetStatePointFrom()
        {
            return this.m_State.IsSet((int)eStates.tcStateFromPoint);
        }
        /// <summary>Sets the start point state.</summary>
        public void SetStatePointFrom(bool sPointFrom)
        {
            this.m_State.Set((int)eStates.tcStateFromPoint, sPointFrom);
        }

        /// <summary>Gets the envelope threshold.</summary>
        public int GetEnvelopeThreshold()
        {
            return this.m_EnvelopeThreshold;
        }
        /// <summary>Sets the envelope threshold.</summary>
        public void SetEnvelopeThreshold(int value)
        {
            this.m_EnvelopeThreshold = value;
        }

        /// <summary>Gets the band width.</summary>
        public int GetBandWidth()
        {
            return this.m_BandWidth;
        }
        /// <summary>Sets the band width.</summary>
        public void SetBandWidth(int value)
        {
            this.m_BandWidth = value;
        }

        /// <summary>Gets the linked X scale.</summary>
        public CTrendScale GetXScale()
        {
            return this.m_pXScale;
        }
        /// <summary>Sets the linked X scale.</summary>
        public void SetXScale(CTrendScale pScale)
        {
            this.m_pXScale = pScale;
        }

        /// <summary>Gets the linked Y scale.</summary>
        public CTrendScale GetYScale()
        {
            return this.m_pYScale;
        }
        /// <summary>Sets the linked Y scale.</summary>
        public void SetYScale(CTrendScale pScale)
        {
            this.m_pYScale = pScale;
        }

        /// <summary>Gets the old linked X scale.</summary>
        public CTrendScale GetOldXScale()
        {
            return this.m_pOldXScale;
        }
        /// <summary>Sets the old linked X scale.</summary>
        public void SetOldXScale(CTrendScale pScale)
        {
            this.m_pOldXScale = pScale;
        }

        /// <summary>Gets the old linked Y scale.</summary>
        public CTrendScale GetOldYScale()
        {
            return this.m_pOldYScale;
        }
        /// <summary>Sets the old linked Y scale.</summary>
        public void SetOldYScale(CTrendScale pScale)
        {
            this.m_pOldYScale = pScale;
        }

        /// <summary>Sets the binary state of the Y scale.</summary>
        public void SetYScaleBinary(bool value)
        {
            this.m_pYScale.SetBinary(value);
        }

        /// <summary>Gets the flooding style.</summary>
        public enumFloodStyle GetFloodStyle()
        {
            return this.m_FloodStyle;
        }
        /// <summary>Sets the flooding style.</summary>
        public void SetFloodStyle(enumFloodStyle style)
        {
            this.m_FloodStyle = style;
        }

        /// <summary>Gets a value indicating whether the flooding style is curve based.</summary>
        public bool IsFloodStyleCurve
        {
            get { return this.m_FloodStyle == enumFloodStyle.fSCurve; }
        }

        /// <summary>Gets a value indicating whether the flooding style is value based.</summary>
        public bool IsFloodStyleValue
        {
            get { return this.m_FloodStyle == enumFloodStyle.fSYValue; }
        }

        /// <summary>Gets a value indicating whether the flooding style is disabled.</summary>
        public bool IsFloodStyleNone
        {
            get { return this.m_FloodStyle == enumFloodStyle.fsNone; }
        }

        /// <summary>Gets the flooding curve.</summary>
        public CTrendCurve GetFloodCurve()
        {
            return this.m_pFloodCurve;
        }
        /// <summary>Sets the flooding curve.</summary>
        public void SetFloodCurve(CTrendCurve pCurve)
        {
            this.m_pFloodCurve = pCurve;
        }

        /// <summary>Gets the flooding y-value.</summary>
        public double GetFloodYValue()
        {
            return this.m_FloodYValue;
        }
        /// <summary>Sets the flooding y-value.</summary>
        public void SetFloodYValue(double value)
        {
            this.m_FloodYValue = value;
        }

        /// <summary>Gets the text paint for the curve.</summary>
        public string GetText()
        {
            return this.m_Text;
        }
        /// <summary>Sets the text paint for the curve.</summary>
        public void SetText(string text)
        {
            this.m_Text = text;
        }

        /// <summary>Gets the symbol step.</summary>
        public int GetSymbolStep()
        {
            return this.m_SymbolStep;
        }
        /// <summary>Sets the symbol step.</summary>
        public void SetSymbolStep(int symbolStep)
        {
            this.m_SymbolStep = symbolStep;
        }

        /// <summary>Gets the symbol type.</summary>
        public enumCurveSymbols GetSymbolValue()
        {
            if (m_pSymbol == null)
            {
                return enumCurveSymbols.tcInvalid;
            }
            return this.m_pSymbol.GetValue();
        }
        /// <summary>Sets the symbol type.</summary>
        public void SetSymbolValue(enumCurveSymbols symbolId)
        {
            if (this.m_pSymbol == null)
            {
                return;
            }
            this.m_pSymbol.SetValue(symbolId);
            this.m_SymbolId = symbolId;
        }

        /// <summary>Gets the symbol.</summary>
        public CCurveSymbol GetSymbol()
        {
            return this.m_pSymbol;
        }

        /// <summary>Gets the user symbol string.</summary>
        public string GetUserSymbol()
        {
            return this.m_UserSymbol;
        }
        /// <summary>Sets the user symbol string.</summary>
        public void SetUserSymbol(string strValue)
        {
            if (strValue == this.m_UserSymbol)
            {
                return;
            }
            if (strValue != string.Empty)
            {
                this.m_pSymbol = new CBitmapCurveSymbol();
                if (this.m_pSymbol.SetUserSymbol(strValue))
                {
                    if (this.m_UserSymbol == string.Empty)
                    {
                        this.m_TmpSymbolId = this.m_SymbolId;
                    }
                    this.m_UserSymbol = strValue;
                    this.SetSymbolValue(enumCurveSymbols.tcInvalid);
                    return;
                }
            }
            this.m_pSymbol = new CPolylineCurveSymbol(this.m_SymbolId);
            this.m_UserSymbol = string.Empty;
            if (this.m_TmpSymbolId != enumCurveSymbols.tcInvalid)
            {
                this.SetSymbolValue(this.m_TmpSymbolId);
            }
        }

        /// <summary>Gets a value indicating whether to always draw symbols.</summary>
        public bool GetDrawSymbolAlways()
        {
            return this.m_DrawSymbolAlways;
        }
        /// <summary>Sets a value indicating whether to always draw symbols.</summary>
        public void SetDrawSymbolAlways(bool bValue)
        {
            this.m_DrawSymbolAlways = bValue;
        }

        /// <summary>Gets the symbol/curve color paint type.</summary>
        public bool GetDrawSymbolWithCurveColor()
        {
            return this.m_DrawSymbolWithCurveColor;
        }
        /// <summary>Sets the symbol/curve color paint type.</summary>
        public void SetDrawSymbolWithCurveColor(bool bValue)
        {
            this.m_DrawSymbolWithCurveColor = bValue;
        }

        /// <summary>Gets the z-order.</summary>
        public int GetPriority()
        {
            return this.m_Priority;
        }
        /// <summary>Sets the z-order.</summary>
        public void SetPriority(int priority)
        {
            this.m_Priority = priority;
        }

        /// <summary>Gets the 2-ruler mode state.</summary>
        public bool GetRulerViewSync()
        {
            return this.m_State.IsSet((int)eStates.tcRulerViewSync);
        }
        /// <summary>Sets the 2-ruler mode state.</summary>
        public void SetRulerViewSync(bool bValue)
        {
            this.m_State.Set((int)eStates.tcRulerViewSync, bValue);
        }

        /// <summary>Gets the mouse point to be refreshed.</summary>
        public Point GetMousePoint()
        {
            return this.m_MousePoint;
        }
        /// <summary>Sets the mouse point to be refreshed.</summary>
        public void SetMousePoint(Point newValue)
        {
            this.m_MousePoint = newValue;
        }

        /// <summary>Gets the reference to the tooltip.</summary>
        public CTooltip GetToolTipWindow()
        {
            return this.m_pToolTipWindow;
        }
        /// <summary>Sets the reference to the tooltip.</summary>
        public void SetToolTipWindow(CTooltip newValue)
        {
            this.m_pToolTipWindow = newValue;
        }

        /// <summary>Various ways a curve can move.</summary>
        public enum eCurveMove
        {
            mcNone = 0,
            mcAll = 1,
            mcCurve = 2,
            mcPoints = 3,
            mcLock = 4
        }

        /// <summary>Describes all possible flags.</summary>
        internal enum eStates
        {
            tcDirty = 0,
            tcEnabled = 1,
            tcVisible = 2,
            tcRulerViewSync = 3,
            tcAverage = 4,
            tcAverageWithThreshold = 5,
            tcEnvelope = 6,
            tcStateFromPoint = 7
        }
        /// <summary>Describes the flooding style.</summary>
        public enum enumFloodStyle
        {
            fsNone,
            fSYValue,
            fSCurve
        }
    }
}
