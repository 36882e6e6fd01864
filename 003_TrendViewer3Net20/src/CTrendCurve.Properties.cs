/*
 * Exposes a trend curve's settings as get and set pairs. Most of them forward to the curve data,
 * the aux lines or the state table, and setters that change the picture call Refresh afterwards.
 * Binary curves ignore aux values, moving, averaging and envelopes. A change of type or averaging
 * may rebuild the formatter. A change of X or Y scale moves the curve's reference from the old
 * scale to the new one and announces the change.
 */
using System;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    public partial class CTrendCurve : CTrendObiator
    {
        // types
        public enumCurveTypes GetTypeTrendCurve() 
        {
            return m_Type;
        }

        public bool SetTypeTrendCurve(enumCurveTypes type)
        {
            // Asking for the current type does nothing and still reports success; the method
            // returns true in every case.
            if(m_Type == type) {
                return true;
            }

            // m_Type still holds the old type here, so leaving binary undoes its setup before the
            // new type is applied.
            if(m_Type == enumCurveTypes.tcBinary) {
                ResetBinary();
            }

            // A binary curve is set up by SetBinary instead of getting a formatter built for its
            // type.
            if(type == enumCurveTypes.tcBinary) {
                SetBinary();
            }
            else {
                m_pFormatter = null;

                m_pFormatter = CreateFormatter(type);
            }

            // The type is stored only after the formatter work, and the change is announced last.
            m_Type = type;

            CurveTypeChanged();

            return true;
        }

        // ruler
        public CLegendView GetRuler()
        {
            // Built and registered on the first call; every later call returns the same ruler.
            if(m_pLegend == null) {
                m_pLegend = new CRulerView(3);
                m_pLegend.Create();

                Register((CObsleague)m_pLegend);
            }

            return m_pLegend;
        }

        public void SetRuler(CLegendView legendView)
        {
            return;
        }

        // auxiliary lines
        public CLineStyle GetAuxLineStyle()
        {
            return m_AuxLine.GetLineStyle();
        }

        public void SetAuxLineStyle(CLineStyle lineStyle)
        {
            return;
        }

        public double GetAuxValue(Int16 index)
        {
            // GetValue reads the raw stored value, so an empty aux value reads as 0.
            CVariantValue<double> value = m_AuxLine.GetValue(index);
            
            double val = 0;
            value.GetValue(ref val);

            return val;
        }

        public void SetAuxValue(Int16 index, double newValue)
        {
            // Binary curves ignore the call and are not refreshed.
            if(m_Type == enumCurveTypes.tcBinary) {
                return;
            }

            CVariantValue<double> value = new CVariantValue<double>(newValue);

            m_AuxLine.SetValue(index, value);

            Refresh();
        }

        public bool GetAuxVisible(Int16 index)
        {
            return m_AuxLine.GetVisible(index);
        }

        public void SetAuxVisible(Int16 index, bool newValue)
        {
            // Binary curves keep their visibility, but the refresh runs either way.
            if (m_Type != enumCurveTypes.tcBinary) {
                m_AuxLine.SetVisible(index, newValue);
            }

            Refresh();
        }

        // line style
        public CLineStyle GetLineStyle() 
        {
            return m_LineStyle;
        }

        public void SetLineStyle(CLineStyle lineStyle)
        {
            return;
        }

        // fill style
        public CFillStyle GetFillStyle()
        {
            return m_FillStyle;
        }

        public void SetFillStyle(CFillStyle fillStyle)
        {
            return;
        }

        // state table
        public CStateEntry GetStateEntry(int idx)
        {
            return m_StateTable.GetState(idx);
        }

        public void SetStateEntry(int idx, CStateEntry state)
        {
            m_StateTable.SetState(idx, state);
        }

        public int GetStateEntryCount()
        {
            return m_StateTable.GetCount();
        }

        public void SetStateEntryCount(int newValue)
        {
            m_StateTable.SetCount(newValue);
        }

        // methods
        public void Capture()
        {
            CTrendScale pXScale = GetXScale();
            CTrendScale pYScale = GetYScale();
            CVariantValueRange xValueRange = new CVariantValueRange();
            CVariantValueRange yValueRange = new CVariantValueRange();
            // Reads the X and Y extent of the curve's data and makes them the current ranges of
            // its two scales.
            GetXYRange(ref  xValueRange, ref yValueRange);
            pXScale.SetCurRange(xValueRange);
            pYScale.SetCurRange(yValueRange);
        }

        // properties
        public bool GetEnabled()
        {
            return m_CurveData.GetEnabled();
        }

        public void SetEnabled(bool enable)
        {
            // Read before the change, so SetScaleRef receives the active state as it was.
            bool oldActive = IsActive();
            m_CurveData.SetEnabled(enable);
            SetScaleRef(oldActive);
        }

        public bool GetVisible() 
        {
            return m_CurveData.GetVisible(); 
        }

        public void SetVisible(bool visible)
        {
            // As in SetEnabled, the earlier active state goes to SetScaleRef.
            bool oldActive = IsActive();
            m_CurveData.SetVisible(visible);
            SetScaleRef(oldActive);
        }

        public short GetMoveable()
        {
            return (Int16)m_CurveData.GetMoveable();
        }

        public void SetMoveable(short moveable) //CCurveData.enumMoveables
        {
            // Binary curves keep their moveable setting.
            if(m_Type == enumCurveTypes.tcBinary) {
                return;
            }
            
            m_CurveData.SetMoveable(moveable);
        }

        public bool GetAverage()
        {
            return m_CurveData.GetAverage();
        }

        public void SetAverage(bool average)
        {
            if(m_Type == enumCurveTypes.tcBinary) {
                return;
            }

            // Averaging draws linear; without averaging the curve's own type, m_Type, is used.
            enumCurveTypes type = enumCurveTypes.tcLinear;

            if(average == false) {
                type = GetTypeTrendCurve();
            }

            // Switching averaging on for a tcLinear curve rebuilds the formatter once as linear,
            // and repeating the same flag rebuilds nothing. For a non-linear type with averaging
            // on, the rebuild happens on every call.
            if(type != m_Type || m_CurveData.GetAverage() != average) {
                m_pFormatter = CreateFormatter(type);
            }

            // Stored after the formatter step, so the comparison above sees the old flag.
            m_CurveData.SetAverage(average);

            Refresh();
        }

        public bool GetAverageWithThreshold()
        {
            return m_CurveData.GetAverageWithThreshold();
        }

        public void SetAverageWithThreshold(bool averageWithThreshold)
        {
            m_CurveData.SetAverageWithThreshold(averageWithThreshold);
        }

        public bool GetEnvelope()
        {
            return m_CurveData.GetEnvelope();
        }

        public void SetEnvelope(bool envelope)
        {
            // Nothing changes for an unchanged flag or a binary curve.
            if((envelope == m_CurveData.GetEnvelope()) || 
                m_Type == enumCurveTypes.tcBinary) 
            {
                   return;
            }
            // The flood formatter is dropped whenever the envelope flag changes.
            m_pFloodFormatter = null;

            m_pFloodFormatter = null;

            m_CurveData.SetEnvelope(envelope);

            Refresh();
        }

        public bool GetStatePointFrom()
        {
            return m_CurveData.GetStatePointFrom();
        }
        
        public void SetStatePointFrom(bool sPointFrom)
        {
            m_CurveData.SetStatePointFrom(sPointFrom);
            Refresh();
        }
        
        public int GetEnvelopeThreshold()
        {
            return m_CurveData.GetEnvelopeThreshold();
        }
        
        public void SetEnvelopeThreshold(int value)
        {
            m_CurveData.SetEnvelopeThreshold(value);
            Refresh();
        }
        
        public int GetBandWidth()
        {
            return m_CurveData.GetBandWidth();
        }
        
        public void SetBandWidth(int value)
        {
            m_CurveData.SetBandWidth(value);

            Refresh();
        }
        
        public CTrendScale GetXScale()
        {
            return m_CurveData.GetXScale();
        }

        public void SetXScale(CTrendScale pScale)
        {
            CTrendScale pOldXScale = m_CurveData.GetXScale();

            // The same scale again does nothing and raises no event.
            if (pScale == pOldXScale) {
                return;
            }

            bool xVisible = false;

            // The old scale loses this curve's reference and goes to SetOldXScale. Its auto
            // visibility is kept to decide below whether visibility changed.
            if (pOldXScale != null)
            {
                pOldXScale.SetCurveRef(false);

                xVisible = pOldXScale.IsAutoVisible();

                SetOldXScale(pOldXScale);
            }

            m_CurveData.SetXScale(pScale);

            // An inactive curve stores the scale without taking a reference on it or announcing
            // anything.
            if (!IsActive()) {
                return;
            }

            pScale.SetCurveRef(true);

            // When either scale shows itself automatically, the visibility change is announced
            // instead of a plain refresh.
            if (xVisible || pScale.GetAutoVisible()) {
                ScVisibilityChanged();
            }
            else {
                Refresh();
            }

            // For a scale with a time zone, the curve values are recalculated into that zone, the
            // zone is set for display and changed data is announced.
            LANTAVIA.Libraries.TrendLib.TimeZoneInfo timeZoneInfo = pScale.GetTimeZoneInfo();
            if(timeZoneInfo != null)
            {
                m_CurveArray.ReCalcTimeZoneValues(pScale.GetTimeZoneInfo(), true);
                m_CurveArray.SetDisplayTimeZoneInfo(pScale.GetTimeZoneInfo());
                m_CurveArray.Update(eEventId.dataChanged);
            }

            CurveXScaleChanged();
        }

        public CTrendScale GetYScale()
        {
            return m_CurveData.GetYScale();
        }

        public void SetYScale(CTrendScale pScale)
        {
            CTrendScale pOldYScale = m_CurveData.GetYScale();

            if (pScale == pOldYScale) {
                return;
            }

            bool yVisible = false;

            if (pOldYScale != null)
            {
                pOldYScale.SetCurveRef(false);

                yVisible = pOldYScale.GetAutoVisible();

                SetOldYScale(pOldYScale);
            }

            m_CurveData.SetYScale(pScale);

            // Unlike SetXScale, there is no refresh unless visibility changed, and no time zone
            // handling.
            if (!IsActive()) {
                return;
            }

            pScale.SetCurveRef(true);

            if (yVisible || pScale.GetAutoVisible())
            {
                ScVisibilityChanged();
            }

            CurveYScaleChanged();
        }
        
        public CCurveData.enumFloodStyle GetFloodStyle()
        {
            return m_CurveData.GetFloodStyle();
        }

        public void SetFloodStyle(CCurveData.enumFloodStyle style)
        {
            // For fSCurve the current flood curve stays; if it is no longer allowed, the style is
            // left as it was.
            if(style == CCurveData.enumFloodStyle.fSCurve) {
                CTrendCurve pFloodCurve = GetFloodCurve();
                if(pFloodCurve != null && !FloodCurveAllowed(pFloodCurve)) {
                    return;
                }
            }
            else {
                // Any other style drops the flood curve.
                m_CurveData.SetFloodCurve(null);
            }

            m_CurveData.SetFloodStyle(style);

            Refresh();
        }

        public CTrendCurve GetFloodCurve()
        {
            return m_CurveData.GetFloodCurve();
        }

        public void SetFloodCurve(CTrendCurve pCurve)
        {
            // A curve cannot flood against itself, and curves that FloodCurveAllowed rejects are
            // ignored.
            if(this == pCurve || !FloodCurveAllowed(pCurve)) {
                return;
            }

            CTrendScale pYScale = GetYScale();
            // With strip charts the flood curve must share this Y scale. Otherwise flooding is
            // switched off, and SetFloodStyle also clears the flood curve.
            if(pYScale.GetStripCharts() != enumStripChartsStyle.scNoStripCharts && pYScale != pCurve.GetYScale()) {
                SetFloodStyle(CCurveData.enumFloodStyle.fsNone);
                return;
            }

            m_CurveData.SetFloodCurve(pCurve);

            Refresh();
        }

        public double GetFloodYValue()
        {
            return m_CurveData.GetFloodYValue();
        }

        public void SetFloodYValue(double value)
        {
            m_CurveData.SetFloodYValue(value);

            Refresh();
        }

        public string GetText()
        {
            return m_CurveData.GetText();
        }

        public void SetText(string text)
        {
            m_CurveData.SetText(text);
            return;
        }

        public int GetSymbolStep()
        {
            return m_CurveData.GetSymbolStep();
        }

        public void SetSymbolStep(int symbolStep)
        {
            m_CurveData.SetSymbolStep(symbolStep);

            Refresh();
        }

        public int GetPriority()
        {
            return m_CurveData.GetPriority();
        }

        public void SetPriority(int priority)
        {
            // An unchanged priority raises no PriorityCurveChanged.
            if(m_CurveData.GetPriority() == priority) {
                return;
            }

            m_CurveData.SetPriority(priority);

            PriorityCurveChanged();
        }

        public CCurveSymbol GetSymbol()
        {
            return m_CurveData.GetSymbol();
        }

        public void SetSymbol(CCurveSymbol curveSymbol)
        {
            return;
        }

        // curve data
        public CTrendArray GetData()
        {
            return m_CurveArray;
        }

        public void SetData(ref CTrendArray pCurveArray)
        {
            // Only the array reference is stored; the ref parameter is never written.
            m_CurveArray = pCurveArray;

            return;
        }

        // obiator
        public Int16 GetIndex()
        {
            // The index is the instance id.
            return GetInstId();
        }

        public void SetIndex(short index)
        {
            return;
        }
    
        public void SetLinear()
        {
            m_CurveArray.SetLinear();
        }
	}
}
