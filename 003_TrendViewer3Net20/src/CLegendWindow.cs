/*
 * Abstract base for a legend window that builds on the legend value arrays. It keeps a bitmask of
 * enabled, visible, show-in-range and show-color flags, plus the scale and curve lists whose
 * values it formats. Create sizes the arrays from the subclass's GetXCount and GetYCount, stores
 * the lists and turns on the enabled and visible flags. The Calc methods count visible scales or
 * shown curves into the row fields, and the Format methods turn stored values into text with the
 * matching scale; showing, hiding and updating are left to subclasses.
 */
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using System;
using System.Drawing;
using System.Resources;

namespace TrendViewer3.Net20
{
	public abstract class CLegendWindow : CLegendValues
	{
		private enum lvState
		{
			lwsEnabled,
			lwsVisible,
			lwsShowInRange,
			lwsShowColor,
			lwsMoving
		}

		private CBitmask m_State = new CBitmask();
		private Point m_Pos = Point.Empty;
		private CTrendScaleList m_pScaleList;
		private CTrendCurveList m_pCurveList;
		private short m_yPrecision = -1;
		private short m_xPrecision = -1;
		protected internal int m_XRows;
		protected internal int m_YRows;

		internal CLegendWindow()
		{
			m_pScaleList = null;
			m_pCurveList = null;
			m_Pos = new Point(0, 0);
			m_xPrecision = -1;
			m_yPrecision = -1;
			m_XRows = 0;
			m_YRows = 0;
		}
		internal bool Create(CTrendScaleList pScaleList, CTrendCurveList pCurveList)
		{
			// The counts are requested before the lists below are stored, so an override sees
			// whatever lists an earlier Create left, or null on the first call.
			Create(GetXCount(), GetYCount());
			m_pScaleList = pScaleList;
			m_pCurveList = pCurveList;
			m_State.Set((int)lvState.lwsEnabled, true);
			m_State.Set((int)lvState.lwsVisible, true);
			return true;
		}

		protected internal abstract int GetXCount();
		protected internal abstract int GetYCount();
		/// <summary>
		/// Does nothing unless the visible flag is set; only then does it call the subclass Show or
		/// Hide.
		/// </summary>
		internal void Show(bool visible)
		{
			if (GetVisible())
			{
				if (visible)
					Show();
				else
					Hide();
			}
		}
		internal bool GetEnabled()
		{
			return m_State.IsSet((int)lvState.lwsEnabled);
		}
		internal void SetEnabled(bool enable)
		{
			m_State.Set((int)lvState.lwsEnabled, enable);
		}
		internal bool GetVisible()
		{
			return m_State.IsSet((int)lvState.lwsVisible);
		}
		internal void SetVisible(bool visible)
		{
			m_State.Set((int)lvState.lwsVisible, visible);
		}
		internal void SetShowInValidRange(bool bEnable)
		{
			m_State.Set((int)lvState.lwsShowInRange, bEnable);
		}
		internal void SetShowColor(bool showColor)
		{
			m_State.Set((int)lvState.lwsShowColor, showColor);
		}

		internal bool IsShowColor()
		{
			return m_State.IsSet((int)lvState.lwsShowColor);
		}


		internal void SetXPrecision(short xPrecision)
		{
			m_xPrecision = xPrecision;
		}

		internal void SetYPrecision(short yPrecision)
		{
			m_yPrecision = yPrecision;
		}

		/// <summary>
		/// Counts the X scales that exist and are visible into m_XRows; the count stays zero when
		/// the subclass reports the window as not visible.
		/// </summary>
		internal virtual void CalcXScLegendSize() {
			m_XRows = 0;
			if (!IsVisible())
				return;
			for (int i = 0; i < m_pScaleList.GetXScaleCount(); i++)
			{
				CTrendScale pS = m_pScaleList.GetXScale(i);
				if (pS == null || !pS.GetVisible())
					continue;
				m_XRows++;
			}
		}
		internal abstract bool IsVisible();
		internal abstract void Show();
		internal abstract void Hide();
		internal abstract void Update();

		/// <summary>
		/// A null scale is never valid. Without show-in-range only visibility counts; with it, the
		/// scale must also be visible and its current range must contain value.
		/// </summary>
		private bool ScaleIsValid(CTrendScale pScale, CVariantValue<double> value)
		{
			if (pScale == null)
				return false;

			bool visible = pScale.GetVisible();
			if (!m_State.IsSet((int)lvState.lwsShowInRange))
				return visible;
			if (!visible)
				return false;

			CVariantValueRange range = pScale.GetCurRange();
			return range.IsInRange(value);
		}
		/// <summary>
		/// scaleId indexes m_pXValues directly, so it has to be below the X count set by Create.
		/// </summary>
		private bool XScaleIsValid(int scaleId)
		{
			CTrendScale pScale = m_pScaleList.GetXScale(scaleId);
			return ScaleIsValid(pScale, m_pXValues[scaleId]);
		}
		private bool YScaleIsValid(int scaleId)
		{
			CTrendScale pScale = m_pScaleList.GetYScale(scaleId);
            CVariantValue<double> dAux = new CVariantValue<double>(m_pYValues[scaleId]);
			return ScaleIsValid(pScale, dAux);
		}

		internal virtual void CalcYScLegendSize()
		{
			m_YRows = 0;
			if (!IsVisible())
				return;
			for (int i = 0; i < m_pScaleList.GetYScaleCount(); i++)
			{
				CTrendScale pS = m_pScaleList.GetYScale(i);
				if (pS == null || !pS.GetVisible())
					continue;
				m_YRows++;
			}
		}

		private string FormatXScValue(int scaleId)
		{
			CTrendScale pScale = m_pScaleList.GetXScale(scaleId);
			double dValue = 0;
			m_pXValues[scaleId].GetValue(ref dValue);
			return FormatValue(pScale, dValue);
		}
		private string FormatYScValue(int scaleId)
		{
			CTrendScale pScale = m_pScaleList.GetYScale(scaleId);
			return FormatValue(pScale, m_pYValues[scaleId]);
		}
		/// <summary>
		/// Counts curves that are both enabled and visible, writing to the same m_XRows that
		/// CalcXScLegendSize sets, so whichever of the two runs later decides its value.
		/// </summary>
		internal virtual void CalcCurveLegendSize()
		{
			m_XRows = 0;
			if (!IsVisible())
				return;
			for (int i = 0; i < m_pCurveList.GetCount(); i++)
			{
				CTrendCurve pC = m_pCurveList.GetCurve(i);
				if (pC == null || !(pC.GetEnabled() && pC.GetVisible()))
					continue;
				m_XRows++;
			}
		}
		private string FormatCurveValue(int curveId)
		{
			// A nonzero state shows the stored Y value inside Error( ) instead of formatting it
			// with the curve's Y scale.
			if (m_pSValues != null && m_pSValues[curveId] != 0)
				return string.Format("Error({0})", m_pYValues[curveId].ToString());

			CTrendCurve pC = m_pCurveList.GetCurve(curveId);
			CTrendScale pScale = pC.GetYScale();
			return FormatValue(pScale, m_pYValues[curveId]);
		}

		/// <summary>
		/// Treats value as an OLE Automation date and formats it with DateTime's default,
		/// culture-dependent ToString.
		/// </summary>
		protected internal virtual string FormatTime(double value)
		{
			System.DateTime dateTime = new System.DateTime();
			dateTime = System.DateTime.FromOADate(value);
			string strTime = dateTime.ToString();
			return strTime;
		}

		/// <summary>
		/// A null scale gives "****", and a time scale is formatted as a date even when valState is
		/// false. Otherwise, a false valState gives "****" and a true one gives the variant's own
		/// text.
		/// </summary>
		protected internal virtual string FormatValue(CTrendScale pScale, double value, bool valState)
		{
			string str = "****";
			if (pScale == null)
				return str;
			else if (pScale.GetTypeScale() == enumScaleTypes.tsTime)
				return FormatTime(value);

			if (!valState)
				return str;
			CVariantValue<double> dW = new CVariantValue<double>(value);
			str = dW.ToString();
			return str;
		}
		protected internal string FormatValue(CTrendScale pScale, double value)
		{
			return FormatValue(pScale, value, true);
		}
	}
}
