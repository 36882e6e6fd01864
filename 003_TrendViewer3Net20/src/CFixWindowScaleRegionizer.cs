/*
 * Sizes scales for a fixed window. The space between the fixed inner rectangle and the outer
 * rectangle is shared out per scale column and row, which gives one common scale width. The font
 * size and the legend and overview widths are derived from that width. Column and row sizes are
 * then recomputed, with the width factor reduced, until neither size is negative. When the window
 * gets smaller, the reduced width factor is remembered so it can be restored once the window is
 * large enough again.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
    internal class CFixWindowScaleRegionizer : CClassicScaleRegionizer
    {


        internal CFixWindowScaleRegionizer(): base()
        {
            // Both start at zero; an m_oldScaleFactor of 0 means no width factor is being held
            // back.
            m_EntireScaleWidth = 0;
            m_oldScaleFactor = 0;
        }

        /// <summary>
        /// This holds the ScaleWidthFactor that was in force before it had to be shrunk to fit, and
        /// is kept until the inner width allows it again.
        /// </summary>
        double m_oldScaleFactor;

        /// <summary>
        /// This is the width per scale column or row that Calculate derives from the free space,
        /// and is never negative.
        /// </summary>
        double m_EntireScaleWidth;
        protected internal override double TotalWidth()
        {
            return m_EntireScaleWidth;
        }

        /// <summary>
        /// The part left for the scale itself. For example, an entire width of 38, a legend of 16
        /// and an overview bar of 8 leave 14.
        /// </summary>
        protected internal override double ScaleWidth()
        {
            return m_EntireScaleWidth - LegendWidth() - OverviewWidth();
        }

        protected internal override void CalculateInnerScale(CRectEx rect, CTrendScaleList scaleList, ref CRegionData regionData, ref CSizeDbl col, ref CSizeDbl row)
        {
            // A column is as wide as a row is high, and both start at the entire scale width.
            CRectEx _innerRect = new CRectEx(GetInnerRect());
            col.Width = TotalWidth();
            row.Height = col.Width;
            double value = 0;

            // The value is the largest factor that still fits all left and right columns into the
            // inner width; it stays 0 when there are no columns or no width.
            if (col.Width * m_Arrangement.GetLeftRight() > 0)
            {
                value = _innerRect.Width / (col.Width * m_Arrangement.GetLeftRight());
            }
            double factor = regionData.GetScaleWidthFactor();
            //work around to keep ScaleWidthFactor untill window gets bigger ngin
            if ((m_oldScaleFactor != 0) & (value >= m_oldScaleFactor))
            {
                factor = m_oldScaleFactor;
                m_oldScaleFactor = 0;
            }

            if (factor > value)
            {
                if (m_oldScaleFactor == 0)
                    m_oldScaleFactor = factor;

                factor = System.Math.Round(value, 2);
            }
            // When the view is rotated the factor stretches the row height; otherwise it stretches
            // the column width.
            if (regionData.GetRotated())
            {
                row.Scale(1.0, factor);
            }
            else
            {
                col.Scale(factor, 1.0);
            }
            // With a margin width of 0 both ratios fall back to 0, which avoids dividing by zero.
            double _width = 2 * MarginWidth();
            if (_width != 0)
            {
                value = _innerRect.Height / _width;
            }
            else
            {
                value = 0;
            }
            CRectDbl margin = regionData.GetMarginFactor();
            factor = margin.GetTop() + margin.GetBottom();
            if (factor > value)
                value = System.Math.Round(value, 2);

            margin.YScale(MarginWidth());
            // Each margin is the larger of the space taken by the scale rows on that side and the
            // scaled margin factor, so a side without scales still keeps its margin.
            double _marginTop = System.Math.Max(row.Height * m_Arrangement.GetTopRows(), margin.GetTop());
            double _marginBottom = System.Math.Max(row.Height * m_Arrangement.GetBottomRows(), margin.GetBottom());
            // The column height spans the inner height plus both vertical margins.
            col.Height = _innerRect.Height + _marginTop + _marginBottom;

            if (_width != 0)
            {
                value = _innerRect.Width / _width;
            }
            else
            {
                value = 0;
            }
            margin = regionData.GetMarginFactor();
            factor = margin.GetLeft() + margin.GetRight();
            if (factor > value)
            {
                factor = System.Math.Round(value, 2);
            }
            margin.XScale(MarginWidth());
            double _marginLeft = System.Math.Max(col.Width * m_Arrangement.GetLeftCols(), margin.GetLeft());
            double _marginRight = System.Math.Max(col.Width * m_Arrangement.GetRightCols(), margin.GetRight());
            // Likewise, the row width spans the inner width plus both horizontal margins.
            row.Width = _innerRect.Width + _marginLeft + _marginRight;
        }

        internal override int Calculate(CRectEx offsetRect, ref CRectEx rect, CTrendScaleList scaleList, ref CRegionData regionData, ref CScaleRegions scaleRegions, ref CButtonRegions FMButtonsRegions, ref CButtonRegions ScaleButtonRegions, ref CButtonRegions SizeButtonRegions)
        {
            CRectEx _innerRect = new CRectEx(GetInnerRect());
            // The outer rectangle is moved to 0,0 so that its offsets compare with the inner
            // rectangle in the same coordinates.
            CRectEx _newRect = new CRectEx(rect);
            //whene offset is set to a 0X0
            _newRect.MoveToXY(0, 0);
            int _left = 0;
            int _right = 0;
            int _top = 0;
            int _bottom = 0;
            scaleList.GetArrangement(ref _left, ref _right, ref _top, ref _bottom);

            m_Arrangement = new CScaleArrangement(_left, _right, _top, _bottom);
            int xOffset = 0;
            int yOffset = 0;
            int xyOffset = 0;
            int xyOffset1 = 0;
            // Each side's free space is divided by that side's count of scale columns or rows. For
            // example, an inner left of 120 with 2 left columns gives 60.
            if (_left > 0)
                xOffset = (int)System.Math.Round((decimal)((_innerRect.Left - _newRect.Left) / _left), MidpointRounding.AwayFromZero);
            if (_right > 0)
                yOffset = (int)System.Math.Round((decimal)((_newRect.Right - _innerRect.Right) / _right), MidpointRounding.AwayFromZero);
            if (_top > 0)
                xyOffset = (int)System.Math.Round((decimal)((_innerRect.Top - _newRect.Top) / _top), MidpointRounding.AwayFromZero);
            if (_bottom > 0)
                xyOffset1 = (int)System.Math.Round((decimal)((_newRect.Bottom - _innerRect.Bottom) / _bottom), MidpointRounding.AwayFromZero);

            int Offset = 0;
            // there are Cols without scales

            if (_left == 0 | _right == 0)
                Offset = System.Math.Max(xOffset, yOffset);
            else
                Offset = System.Math.Min(xOffset, yOffset);


            int Offset1 = 0;
            // there are Rows without scales

            if (_top == 0 | _bottom == 0)
                Offset1 = System.Math.Max(xyOffset, xyOffset1);
            else
                Offset1 = System.Math.Min(xyOffset, xyOffset1);

            //test if the one is not  0
            if (Offset <= 0 & Offset1 > 0)
                Offset = Offset1;
            else if (Offset > 0 & Offset1 <= 0)
                Offset1 = Offset;


            // Example: shares of 60 and 40 give 40 - 2 = 38.
            m_EntireScaleWidth = System.Math.Min(Offset, Offset1) - 2;
            if (m_EntireScaleWidth <= 0)
                m_EntireScaleWidth = 0;

            // With a fixed font the configured size is used. Otherwise the size follows the scale
            // width, so 38 / 5 × 1.0 = 7.6 rounds to 8. Either way the result is written back to
            // regionData.
            if (regionData.GetCalculateFont())
            {
                int fontSize = regionData.GetFixedFontSize();
                if (regionData.GetFixedFont())
                    m_FontSize = fontSize;
                else
                {
                    double factor = regionData.GetFontScaleFactor();
                    m_FontSize = (int)System.Math.Round(System.Math.Round(m_EntireScaleWidth / 5f * factor, MidpointRounding.AwayFromZero), MidpointRounding.AwayFromZero);
                }
                regionData.SetFontSize(m_FontSize);
            }

            m_LegendWidth = 0;
            // Scale legends take twice the font size, so 16 at font 8.
            if (regionData.GetScaleLegends())
                m_LegendWidth = 2 * m_FontSize;

            m_OverviewWidth = 0;

            // Set overViewWidth anyway... in case overview gets started after Region calculation
            if ((regionData.GetOverviewBars()) & ((int)(m_FontSize / 3) >= 3) & (m_FontSize >= 9))
                m_OverviewWidth = (int)(m_FontSize / 2) + 2;


            bool flag = true;
            // Each pass that leaves a negative column or row size lowers the width factor and
            // tries again. The pass that succeeds normalizes the factor.
            while (flag)
            {
                CalculateInnerScale(rect, scaleList, ref regionData, ref m_ColSize, ref m_RowSize);
                flag = m_ColSize.IsNegative | m_RowSize.IsNegative;
                if (flag)
                    regionData.ReduceScaleWidthFactor();
                else
                    regionData.NormalizeScaleWidthFactor();
            }
            CalculateRegions(offsetRect, scaleList, ref regionData, ref scaleRegions, ref FMButtonsRegions, ref ScaleButtonRegions, ref SizeButtonRegions);
            // The return value is the number of scale regions produced.
            return scaleRegions.Count;
        }


    }
}
