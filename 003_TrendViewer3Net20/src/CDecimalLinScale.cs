/*
 * Linear or logarithmic decimal axis. InitRaster fixes the visible range from the current range
 * and view position, sets the resolution and aligns the first grid line. SetTextFormat takes the
 * scale and tooltip formats, scaling value and main grid from the trend style's format list.
 * GetFormattetText formats tick values and gives fractions a short form on logarithmic auto-grid
 * scales. Rotation and logarithmic mode come from inherited state read through GetRotated and
 * GetLogarithmic.
 */
using System;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    internal class CDecimalLinScale : CDecimalScale
    {
        internal CDecimalLinScale()
            : base()
        { }

        protected internal override void InitRaster(CRectEx rcBound, CScaleRange range, CScaleData scaleData, CScalePosition position)
        {
            // Base grids -----------
            m_Ticks.SetBesideRaster(scaleData.GetSecGrid());
            m_Ticks.SetDeviderRaster(scaleData.GetDivGrid());
            m_Ticks.SetMainRaster(1);

            // With auto grid off, the fixed main grid from the scale data replaces any grid set
            // earlier.
            if (!this.GetAutoGrid())
            {
                this.SetMainGrid(scaleData.GetMainGrid());
            }

            // ------------------------------
            if (position.IsDrawStripCharts())
            {
                // Strip charts take the current min and max as converted values, with no view
                // window applied.
                range.GetCurMax().GetConvertValue(ref m_MaxRange);
                range.GetCurMin().GetConvertValue(ref m_MinRange);
            }
            else
            {
                double dblViewOffset = 0;
                double dblViewSize = 0;
                CVariantValue<double> dblCurDiff = range.GetCurRangeDiff();
                double dblRangeDiff = 0;
                dblCurDiff.GetValue(ref dblRangeDiff);
                // A rotated scale cuts the window upward from the minimum: min 0, range difference
                // 200, offset 25 and size 50 percent give 50 to 150; otherwise the window is cut
                // downward from the maximum.
                if (GetRotated())
                {
                    dblViewOffset = dblRangeDiff * position.GetViewOffset() / (double)100;
                    dblViewSize = dblRangeDiff * position.GetViewSize() / (double)100;
                    CVariantValue<double> dblCurrentMin = range.GetCurMin();
                    double dblMin = 0;
                    dblCurrentMin.GetValue(ref dblMin);
                    m_MinRange = dblMin + dblViewOffset;
                    m_MaxRange = m_MinRange + dblViewSize;
                    // Rounding to 10 decimals removes subtraction noise before the grid floor
                    // below.
                    m_MinRange = Math.Round(m_MinRange, 10);
                }
                else
                {
                    dblViewOffset = dblRangeDiff * position.GetViewOffset() / (double)100;
                    dblViewSize = dblRangeDiff * position.GetViewSize() / (double)100;
                    CVariantValue<double> dblCurrentMax = range.GetCurMax();
                    double dblMax = 0;
                    dblCurrentMax.GetValue(ref dblMax);
                    m_MaxRange = dblMax - dblViewOffset;
                    m_MinRange = m_MaxRange - dblViewSize;  // dblViewSize <> RangeDiff
                    m_MinRange = Math.Round(m_MinRange, 10);
                }
            }

            double dblScale = 0;
            range.GetRes().GetValue(ref dblScale);
            // On a logarithmic scale the resolution covers decades, so 1 to 1000 spans 3; this
            // needs a positive minimum and maximum.
            if (GetLogarithmic())
            {
                SetDeltaRes(dblScale, Math.Log10(m_MaxRange) - Math.Log10(m_MinRange));
            }
            else
            {
                SetDeltaRes(dblScale, m_MaxRange - m_MinRange);
            }
            double dblTemp = GetMainGrid();

            // The low value snaps down to a main-grid multiple, linearly even on a logarithmic
            // scale: min 37 with grid 10 starts at 30.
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
            // The value passed to the format list is the current range difference.
            CVariantValue<double> dblCurrentMin = range.GetCurRangeDiff();
            double dblMin = 0;
            dblCurrentMin.GetValue(ref dblMin);

            pFormatList.GetFormatString(ref szFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsScale, dblMin);
            SetFormat(szFormat);
            SetScalingValue(dblScalingValue);
            SetMainGrid(dblMainGrid);
            string szTooltipFormat = string.Empty;

            // The tooltip lookup overwrites the local scaling value and main grid, which were
            // already stored above; an empty tooltip format falls back to the scale format.
            pFormatList.GetFormatString(ref szTooltipFormat, ref dblScalingValue, ref dblMainGrid, CFormatList.eTypes.tsTooltip, dblMin);
            if (szTooltipFormat == string.Empty)
            {
                szTooltipFormat = szFormat;
            }
            SetTooltipFormat(szTooltipFormat);
        }

        protected internal override string GetFormattetText(double value, string formatString)
        {
            string szFullText = string.Empty;
            szFullText = string.Format(formatString, value);

            // Only on logarithmic auto-grid scales are values strictly between 0 and 1
            // reformatted, and only if the format has no E or e after its first character.
            if ((GetLogarithmic() == true) && (GetAutoGrid() == true))
            {
                if (((value < 1) && (value > 0)))
                {
                    if (formatString.IndexOf("E") > 0 | formatString.IndexOf("e") > 0)
                    {
                        return szFullText;
                    }
                    // Six fixed decimals are written and trailing zeros are then cut: 0.05 gives
                    // 0.050000 and then 0.05.
                    szFullText = string.Format("{0:0.000000}", value);
                    int indLength = szFullText.Length - 1;
                    bool blFound = false;
                    while ((indLength > 0) & (blFound == false))
                    { //Entfernen von überflüssigen Nullen am Ende des Wertes
                        if (szFullText.Substring(indLength, 1) != "0")
                        {
                            break;
                        }
                        indLength -= 1;
                    }
                    // When every decimal is zero the loop stops at the separator at index 1, so
                    // only the leading 0 is kept; for example, 0.0000001 prints as 0.
                    if (indLength == 1)
                    {
                        indLength = 0;
                    }
                    szFullText = szFullText.Substring(0, indLength + 1);
                }

            }
            return szFullText;
        }

        #region "get, set"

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
        #endregion
    }
}
