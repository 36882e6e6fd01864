/*
 * Time axis whose values are OLE Automation dates. InitRaster moves the current range to UTC,
 * corrects its length across daylight-saving changes, sets the resolution, and places the first
 * grid line on calendar boundaries for absolute time or relative to the start of the data.
 * SetTextFormat and GetLegendEdgesText pick formats from the trend style's format list by the
 * length of the time range, and labels go through FormatTimeString. GetFormattetText reads the
 * absolute-time flag and data-range minimum that InitRaster stores, so InitRaster has to run
 * before tick labels are formatted.
 */
using System;
using System.Windows;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    internal class CTimeScale : CScaleFormatter
    {
        internal CTimeScale(): base()
        {
            m_AbsoluteTime = false;
            m_DataRangeMin = 0;
            m_ScalingValue = 0;
            // Marks this formatter as a time scale through an inherited field.
            m_bIsTimeScale = true;
        }

        internal bool GetAbsoluteTime()
        {
            return m_AbsoluteTime;
        }

        internal void SetAbsoluteTime(bool newValue)
        {
            m_AbsoluteTime = newValue;
        }

        /// <summary>
        /// Length of the current range, converted max minus min, in the same units as the range
        /// values; it is used to choose formats.
        /// </summary>
        protected internal double GetTimeRangeValue(CScaleRange range)
        {
            double dblMin = 0;
            double dblMax = 0;
            range.GetCurMin().GetConvertValue(ref dblMin);
            range.GetCurMax().GetConvertValue(ref dblMax);
            return dblMax - dblMin;
        }

        protected internal override void GetLegendEdgesText(ref string pLeftString, ref string pRightString, CScaleRange range, CTrendStyle trendStyle, CScaleData scaleData)
        {
            string szFormat = string.Empty;
            double dblScalingValue = (double)0;
            double dblMainGrid = (double)0;
            CFormatList formatList;

            // With auto grid off, the edge text format is fixed by the scale data; otherwise the
            // legend format is chosen for the current time range length.
            if (!this.GetAutoGrid())
            {
                szFormat = scaleData.GetEdgeTextFormat();
            }
            else
            {
                formatList = trendStyle.GetFormatList();
                formatList.GetFormatString(ref szFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsLegend, GetTimeRangeValue(range));
            }

            CTimeZoneValue timeZoneValue = new CTimeZoneValue(m_TimeZoneInfo);
            double dblValueMin = (double)0;
            double dblValueMax = (double)0;
            range.GetCurMin().GetConvertValue(ref dblValueMin);
            // Both edges are moved to UTC, the same base the raster uses.
            dblValueMin = timeZoneValue.ConvertLocalToUTC(dblValueMin);
            range.GetCurMax().GetConvertValue(ref dblValueMax);
            dblValueMax = timeZoneValue.ConvertLocalToUTC(dblValueMax);

            // A pending left tick replaces the left edge value and is reset to -1, so it applies
            // to one call only.
            if (this.GetLeftTick() != -1)
            {
                dblValueMin = this.GetLeftTick();
                this.SetLeftTick(-1);
            }
            pLeftString = this.FormatTimeString(dblValueMin, szFormat, GetDataRangeMin(), scaleData.GetAbsoluteTime(), true);
            pRightString = this.FormatTimeString(dblValueMax, szFormat, GetDataRangeMin(), scaleData.GetAbsoluteTime(), true);
        }

        protected internal override void InitRaster(CRectEx rcBound, CScaleRange range, CScaleData scaleData, CScalePosition position)
        {
            if (!this.GetAutoGrid())
            {
                this.SetMainGrid(scaleData.GetMainGrid());
            }
            m_Ticks.SetBesideRaster(scaleData.GetSecGrid());
            m_Ticks.SetDeviderRaster(scaleData.GetDivGrid());
            m_Ticks.SetMainRaster(1);

            // The absolute-time flag and the data minimum are stored for later label formatting by
            // GetFormattetText.
            SetAbsoluteTime(scaleData.GetAbsoluteTime());
            double dblInitVal = 0;
            range.GetDataMin().GetConvertValue(ref dblInitVal);
            SetDataRangeMin(dblInitVal);
            range.GetCurMin().GetConvertValue(ref m_MinRange);
            range.GetCurMax().GetConvertValue(ref m_MaxRange);

            // reference time correction ( UTC <> LT )
            CTimeZoneValue timeZoneValue = new CTimeZoneValue(m_TimeZoneInfo);
            if (timeZoneValue != null)
            {
                //Changes of daylight saving time must be ignored in the scaling of a trend diagram
                //So all calculations are performed on a UTC time base.
                //Because of this Minimum and Maximum of the range must be converted to UTC.
                bool dstMin = (timeZoneValue.IsDaylightSavingTime(m_MinRange));
                bool dstMax = (timeZoneValue.IsDaylightSavingTime(m_MaxRange));
                m_MinRange = timeZoneValue.ConvertLocalToUTC(m_MinRange);
                m_MaxRange = timeZoneValue.ConvertLocalToUTC(m_MaxRange);

                //Réduzieren des Zeitbereiches um den Wert, um den die Uhr während
                //der Sommerzeitumstellungsphase vorgestellt wird
                if ((dstMin == true) && (dstMax == false))
                {
                    // 1/24 is one hour, since OLE date values count in days.
                    m_MaxRange -= 1 / 24.0;
                }
                //Vergrößern des Zeitbereiches um den Wert, um den die Uhr während
                //der Winterzeitumstellungsphase rückgestellt wird
                if (dstMin == false)
                {
                    if (dstMax == true)
                    {
                        m_MaxRange += 1 / 24.0;
                    }
                }
            }

            double dblScale = 0;
            range.GetRes().GetValue(ref dblScale);
            // The resolution uses the UTC span after the daylight-saving correction.
            SetDeltaRes(dblScale, m_MaxRange - m_MinRange);

            double dblMainGrid = this.GetMainGrid();
            DateTime date = new DateTime();

            // Absolute time aligns grid lines to calendar time: the anchor is midnight of the
            // minimum's date, or 1 January of its year once the main grid exceeds one day,
            // converted to UTC; with the minimum at 10:30 and a 0.25-day grid, floor(1.75) = 1
            // puts the first line at 06:00.
            if (scaleData.GetAbsoluteTime())
            {
                date = DateTime.FromOADate(m_MinRange);

                DateTime dateTime = new DateTime(date.Year, date.Month, date.Day);
                if (dblMainGrid > (double)1)
                {
                    DateTime datetime2 = new DateTime(date.Year, 1, 1);
                    dateTime = datetime2;
                }

                double times = (double)0;
                double dblTmpTime = dateTime.ToOADate();
                if (timeZoneValue != null)
                    dblTmpTime = timeZoneValue.ConvertLocalToUTC(dblTmpTime);

                // A zero main grid leaves times at 0, so the scale starts at the anchor itself.
                if (dblMainGrid != 0)
                {
                    times = Math.Floor((m_MinRange - dblTmpTime) / dblMainGrid);
                }
                this.SetLowScaleVal((dblTmpTime + times * dblMainGrid));
            }
            else
            {
                // Relative time aligns grid lines to the start of the data instead, counting
                // backward in whole grid steps.
                double dblRealDataMin = timeZoneValue.ConvertLocalToUTC(this.GetDataRangeMin());
                date = DateTime.FromOADate(dblRealDataMin);
                bool bWasNullValue = Convert.ToBoolean(range.GetDataRange().IsNull());
                // With no data, the current time becomes the anchor and is stored as the data
                // minimum.
                if (bWasNullValue)
                {
                    date = System.DateTime.Now;
                    SetDataRangeMin(date.ToOADate());
                }
                double dblTemp = (double)0;
                range.GetCurMin().GetConvertValue(ref dblTemp);
                dblTemp = timeZoneValue.ConvertLocalToUTC(dblTemp);
                dblTemp = date.ToOADate() - dblTemp;
                // Rounding up makes the start land at or below the current minimum: anchor 100.0,
                // minimum 99.9 and grid 0.04 give ceiling(2.5) = 3 and a start of 99.88.
                double times = Math.Ceiling(dblTemp / dblMainGrid);
                this.SetLowScaleVal(date.ToOADate() - (times * dblMainGrid));

            }
            // The high value is the corrected UTC maximum.
            this.SetHighScaleVal(m_MaxRange);
        }

        protected internal override void SetTextFormat(CScaleRange range, CTrendStyle trendStyle)
        {
            string szFormat = string.Empty;
            double dblScalingValue = (double)0;
            double dblMainGrid = (double)0;

            CFormatList pFormatList = trendStyle.GetFormatList();

            // Formats are chosen by the length of the current time range; the scaling value and
            // main grid are stored before the tooltip lookup overwrites the locals, and an empty
            // tooltip format falls back to the scale format.
            pFormatList.GetFormatString(ref szFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsScale, GetTimeRangeValue(range));
            SetScalingValue(dblScalingValue);
            SetFormat(szFormat);
            SetMainGrid(dblMainGrid);
            string szTooltipFormat = string.Empty;

            pFormatList.GetFormatString(ref szTooltipFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsTooltip, GetTimeRangeValue(range));
            if (szTooltipFormat == string.Empty)
            {
                szTooltipFormat = szFormat;
            }
            SetTooltipFormat(szTooltipFormat);
        }

        protected internal override string GetFormattetText(double value, string formatString)
        {
            // Uses the data minimum and absolute-time flag left by the last InitRaster.
            return FormatTimeString(value, formatString, this.GetDataRangeMin(), GetAbsoluteTime());
        }

        #region "get, set"

        internal double GetDataRangeMin()
        {
            return m_DataRangeMin;
        }

        internal void SetDataRangeMin(double newValue)
        {
            m_DataRangeMin = newValue;
        }

        #region " ScalingValue "

        internal double GetScalingValue()
        {
            return m_ScalingValue;
        }

        internal void SetScalingValue(double value)
        {
            this.m_ScalingValue = value;
        }

        #endregion

        #endregion

        #region " Attributes "

        private bool m_AbsoluteTime;
        #region " DataRangeMin "

        /// <summary>
        /// Start of the data range, passed to FormatTimeString and used as the anchor of the
        /// relative raster; it is set to the current time when the data range is empty.
        /// </summary>
        private double m_DataRangeMin;
        #region " ScalingValue "

        /// <summary>
        /// Stored and read only through the accessors in this class.
        /// </summary>
        private double m_ScalingValue;
        #endregion
        #endregion
        #endregion
    }
}
