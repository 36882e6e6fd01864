/*
 * Turns a numeric axis range into an angle scale. InitRaster picks the visible window, the
 * resolution and the first grid line. SetTextFormat pulls the scale and tooltip formats from the
 * trend style's format list. GetFormattetText splits each value into degree, minute and second
 * parts by rewriting the HH, mm and ss markers in the format template. The modulo-360 setting that
 * InitRaster copies from the scale data changes how GetFormattetText folds values, so InitRaster
 * has to run before labels are formatted.
 */
using System;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    internal class CAngleScale : CDecimalScale
    {
        internal CAngleScale() : base()
        {
            // Stays off until InitRaster copies the setting from the scale data, so values format
            // without folding before then.
            m_Mod360Deg = false;
        }

        protected internal override void InitRaster(CRectEx rcBound, CScaleRange range, CScaleData scaleData, CScalePosition position)
        {
            m_Ticks.SetBesideRaster(scaleData.GetSecGrid());
            m_Ticks.SetDeviderRaster(scaleData.GetDivGrid());
            m_Ticks.SetMainRaster(1);

            m_Mod360Deg = scaleData.GetModulo360Degrees();
            // With auto grid off, the fixed main grid from the scale data replaces any grid set
            // earlier, for instance by SetTextFormat.
            if (!this.GetAutoGrid())
            {
                this.SetMainGrid(scaleData.GetMainGrid());
            }

            double dblMax = 0;
            range.GetCurMax().GetValue(ref dblMax);
            double dblRangeDiff = 0;
            range.GetCurRangeDiff().GetValue(ref dblRangeDiff);

            // Strip charts show the whole current range; otherwise the window is cut from the top:
            // with max 100, range difference 100, view offset 10 and view size 50 (percent), the
            // range becomes 40 to 90.
            if (position.IsDrawStripCharts())
            {
                double dblMin = 0;
                range.GetCurMin().GetValue(ref dblMin);
                m_MaxRange = dblMax;
                m_MinRange = dblMin;
                m_MinRange = Math.Round(m_MinRange, 10);
            }
            else
            {
                double dblViewOffset = dblRangeDiff * position.GetViewOffset() / (double)100;
                double dblViewSize = dblRangeDiff * position.GetViewSize() / (double)100;
                m_MaxRange = dblMax - dblViewOffset;
                m_MinRange = m_MaxRange - dblViewSize;  // dblViewSize <> RangeDiff
                // Rounding to 10 decimals drops floating-point noise left by the subtraction, so
                // the floor below does not slip one grid step under a value that sits on a grid
                // line.
                m_MinRange = Math.Round(m_MinRange, 10);
            }

            double dblScale = 0;
            range.GetRes().GetValue(ref dblScale);
            SetDeltaRes(dblScale, m_MaxRange - m_MinRange);

            double dblTemp = GetMainGrid();

            // The low scale value is the last main-grid multiple at or below the minimum: min 40
            // with grid 15 gives floor(2.67) = 2 and a start of 30, while the high value stays at
            // the range maximum.
            double times = Math.Floor(m_MinRange / dblTemp);
            double dblScaleMin = times * dblTemp;
            this.SetLowScaleVal(dblScaleMin);
            this.SetHighScaleVal(m_MaxRange);
        }

        protected internal override void SetTextFormat(CScaleRange range, CTrendStyle trendStyle)
        {
            string szFormat = string.Empty;
            double dblScalingValue = (double)0;
            double dblMainGrid = (double)0;

            CFormatList pFormatList = trendStyle.GetFormatList();
            double dblRangeDiff = 0;
            range.GetCurRangeDiff().GetValue(ref dblRangeDiff);
            // Scale format, scaling value and main grid are chosen for the current range
            // difference and stored before the tooltip lookup, which reuses and overwrites the
            // same locals.
            pFormatList.GetFormatString(ref szFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsScale, dblRangeDiff);
            SetScalingValue(dblScalingValue);
            SetFormat(szFormat);
            SetMainGrid(dblMainGrid);
            string szTooltipFormat = string.Empty;

            pFormatList.GetFormatString(ref szTooltipFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsTooltip, dblRangeDiff);
            // An empty tooltip format falls back to the scale format.
            if (szTooltipFormat == string.Empty)
            {
                szTooltipFormat = szFormat;
            }
            SetTooltipFormat(szTooltipFormat);
        }

        protected internal override string GetFormattetText(double value, string formatString)
        {
            string szFullText = string.Empty;
            string szTemplate = formatString;
            double remValue = Math.Abs(value);
            int rotations = 0;

            // 1296000 is 360 × 3600, i.e. 360 of the units the HH step below turns into one
            // degree; whole turns are removed, so -3600 becomes 1292400 and shows as 359°.
            if (m_Mod360Deg)
            {
                rotations = (int)Math.Round(Math.Floor(remValue / 1296000), MidpointRounding.AwayFromZero);
                remValue -= rotations * 1296000;
                //When the input value is negative, the modulo value has to be calculated relative
                //to the next value in positive direction
                if (value < 0)
                {
                    remValue = 1296000 - remValue;
                }
            }

            int startPos = 0;
            // Each marker consumes its share of remValue in order, 3600 per degree and then 60 per
            // minute, leaving the rest for seconds; with a template such as {0:00HH} {0:00mm}
            // {0:00ss}, 45015 gives 12, 30 and 15, read as 12° 30' 15''.
            if ((startPos = szTemplate.IndexOf("HH")) > -1)
            {
                double d = Math.Floor(remValue / 3600);
                remValue -= d * 3600;
                // The placeholder from its last 0: through HH is formatted with the number; HH is
                // a literal in a custom numeric format, so 0:00HH becomes 12HH before HH is
                // replaced by the degree sign.
                string fmtHH = szTemplate.Substring(0, startPos + 2);
                int fmtStart = fmtHH.LastIndexOf("0:");
                if (fmtStart > 0)
                {
                    fmtHH = fmtHH.Substring(fmtStart); //remove textual information at the beginning
                }
                string timeText = string.Format("{" + fmtHH + "}", d);
                szTemplate = szTemplate.Replace(fmtHH, timeText);
                szTemplate = szTemplate.Replace("HH", "°");
            }
            if ((startPos = szTemplate.IndexOf("mm")) > -1)
            {
                double d = Math.Floor(remValue / 60);
                remValue -= d * 60;
                string fmtmm = szTemplate.Substring(0, startPos + 2);
                int fmtStart = fmtmm.LastIndexOf("0:");
                if (fmtStart > 0)
                {
                    fmtmm = fmtmm.Substring(fmtStart); //remove textual information at the beginning
                }
                string timeText = string.Format("{" + fmtmm + "}", d);
                szTemplate = szTemplate.Replace(fmtmm, timeText);
                szTemplate = szTemplate.Replace("mm", "'");
            }
            if ((startPos = szTemplate.IndexOf("ss")) > -1)
            {
                double d = remValue;
                // Unlike HH and mm, the seconds placeholder stops before ss, so the remaining
                // value, fractions included, is formatted by the pattern alone and ss is then
                // swapped for two quotes.
                string fmtss = szTemplate.Substring(0, startPos);
                int fmtStart = fmtss.LastIndexOf("0:");
                if (fmtStart > 0)
                {
                    fmtss = fmtss.Substring(fmtStart); //remove textual information at the beginning
                }
                string timeText = string.Format("{" + fmtss + "}", d);
                szTemplate = szTemplate.Replace(fmtss, timeText);
                szTemplate = szTemplate.Replace("ss", "''");
            }

            if ((value < 0) && (!m_Mod360Deg))
            { //negative sign is only shown if mod360Deg is not set
                szTemplate = "-" + szTemplate;
            }
            // The braces of the original placeholders still surround each formatted part and are
            // stripped last.
            szTemplate = szTemplate.Replace("{", "");
            szTemplate = szTemplate.Replace("}", "");
            szFullText = szTemplate;

            return szFullText;
        }

        #region "get set"

        protected internal double GetScalingValue()
        {
            return m_ScalingValue;
        }

        protected internal void SetScalingValue(double value)
        {
            this.m_ScalingValue = value;
        }

        #endregion
        #region "Attributes"

        /// <summary>
        /// Stored and read only through the accessors in this class.
        /// </summary>
        private double m_ScalingValue;
        /// <summary>
        /// Read only by GetFormattetText.
        /// </summary>
        private bool m_Mod360Deg;
        #endregion
    }
}
