/*
 * Lays out the classic arrangement of scale bands by sizing their rows and columns around the
 * trend area and choosing a font size from the available rectangle. CalculateInnerScale fills the
 * column and row sizes it receives by reference. The base class Calculate may call it several
 * times, lowering the region's scale width factor while any size comes out negative.
 * m_oldScaleFactor carries a factor between those calls, so a factor clamped to fit a narrow
 * rectangle is restored once the rectangle is wide enough again.
 */
using System;

using LANTAVIA.Libraries.TrendLib;
using TrendViewer3.Net20;

namespace TrendViewer3.Net20
{
    internal class CClassicScaleRegionizer : CScaleRegionizer
    {

        /// <summary>
        /// Width factor remembered when the requested factor had to be clamped; zero means nothing
        /// is remembered.
        /// </summary>
        double
            m_oldScaleFactor;

        #region Overridden Methods


        protected internal override void CalculateInnerScale( CRectEx rect,
            CTrendScaleList scaleList, ref CRegionData regionData,
            ref CSizeDbl col, ref CSizeDbl row )
        {
            // Base column width is overview, scale, scale text and legend width plus 4, and the
            // row height starts at the same value.
            col.Width = this.TotalWidth() + 4;
            row.Height = col.Width;

            // Largest width factor at which all left and right columns fit: rect width 400, column
            // width 40 and GetLeftRight() of 5 give 2.0.
            double calcScaleFactor = rect.Width / (col.Width * this.m_Arrangement.GetLeftRight());
            double scaleFactor = regionData.GetScaleWidthFactor();
            // A factor remembered from an earlier clamp is taken back and cleared as soon as it
            // fits again.
            if (m_oldScaleFactor != 0 && calcScaleFactor >= m_oldScaleFactor )
            {
                scaleFactor = this.m_oldScaleFactor;
                this.m_oldScaleFactor = 0;
            }
            // A factor that does not fit is remembered only on the first clamp, then replaced by
            // the fitting factor rounded to two decimals (2.0 in the example above).
            if (scaleFactor > calcScaleFactor)
            {
                if (this.m_oldScaleFactor == 0)
                {
                    this.m_oldScaleFactor = scaleFactor;
                }
                scaleFactor = Math.Round(calcScaleFactor, 2);

            }
            // Rotated regions apply the factor to the row's vertical component, others to the
            // column's horizontal one.
            if (regionData.GetRotated())
            {
                row.Scale(1, scaleFactor);
            }
            else
            {
                col.Scale(scaleFactor, 1);
            }

            double
                div = 2 * MarginWidth();
            if (div != 0)
            {
                calcScaleFactor = rect.Height / div;
            }
            else calcScaleFactor = 0;
            CRectDbl
                rectDbl = regionData.GetMarginFactor();

            scaleFactor = rectDbl.GetTop() + rectDbl.GetBottom();
            if (scaleFactor > calcScaleFactor)
            {
                calcScaleFactor = Math.Round(calcScaleFactor,2);
            }


            // Same test as CalcInnerRect: when it holds, the top band reserves a curve button row
            // of the scale text width plus 2.
            bool macth = ((regionData.GetCurveButtons() == enumCurveButtons.cbTop) ||
                (!regionData.GetScaleLegends() && (regionData.GetCurveButtons() == enumCurveButtons.cbScale)));


            int scaleTextWidth = macth ?
                (int)Math.Round(this.ScaleTextWidth() + 2, MidpointRounding.AwayFromZero) : 0;

            rectDbl.YScale(MarginWidth());

            // Top space is the larger of the top rows plus the button row and the scaled top
            // margin, with the button row as a floor.
            double valTop = Math.Max(row.Height * m_Arrangement.GetTopRows() + scaleTextWidth,
            Math.Max(rectDbl.GetTop(), (double)scaleTextWidth));


            double valBottom = Math.Max(row.Height * m_Arrangement.GetBottomRows(), rectDbl.GetBottom());

            // Column height is what remains between top and bottom bands with the margins added
            // back: height 300, top 50, bottom 40 and margins 20 give 230; 3 pixels or fewer fall
            // back to 35.
            if (rect.Height - (valTop + valBottom) > 3)
            {
                col.Height = rect.Height - (valTop + valBottom) +
                    (rectDbl.GetTop() + rectDbl.GetBottom());
            }
            else
            {
                col.Height = 35;
            }

            if (div != 0)
            {
                calcScaleFactor = rect.Width / div;
            }
            else calcScaleFactor = 0;

            rectDbl = regionData.GetMarginFactor();

            scaleFactor = rectDbl.GetLeft() + rectDbl.GetRight();
            if (scaleFactor > calcScaleFactor)
            {
                scaleFactor = Math.Round(calcScaleFactor,2);
            }

            rectDbl.XScale(MarginWidth());
            // valTop and valBottom are reused for the left and right bands, and the row width
            // comes from them just as the column height did.
            valTop = Math.Max(col.Width * this.m_Arrangement.GetLeftCols(),
                rectDbl.GetLeft());
            valBottom = Math.Max(col.Width * this.m_Arrangement.GetRightCols(),
                rectDbl.GetRight());
            row.Width = rect.Width - (valTop + valBottom) +
                (rectDbl.GetLeft() + rectDbl.GetRight());
        }
        /// <summary>
        /// A fixed font returns the configured size. Otherwise the size is the smaller of
        /// width/(6·columns+15) and height/(6·rows+12), times the font scale factor, with any
        /// excess over the fixed size halved. Width 600 with 2 columns and height 400 with 1 row
        /// both give 22.2; factor 1 rounds to 22, and a fixed size of 10 yields 10 + 12/2 = 16.
        /// </summary>
        protected internal override int CalculateFont( CRectEx rect,
            CTrendScaleList scaleList, ref CRegionData regionData )
        {
            int
                fixedFontSize = regionData.GetFixedFontSize();
            if (regionData.GetFixedFont())
            {
                return (fixedFontSize);
            }

            double
                scaleFactor = regionData.GetFontScaleFactor();

            int
                leftRight = this.m_Arrangement.GetLeftRight(),
                topBottom = this.m_Arrangement.GetTopBottom();

            double
                divH = rect.Width / (leftRight * 6.0 + 15.0),
                divV = rect.Height / (topBottom * 6.0 + 12.0);

            int
                calcFontSize = (int)Math.Round(
                Math.Min(divH, divV) * scaleFactor,
                MidpointRounding.AwayFromZero);

            if (calcFontSize > fixedFontSize)
            {
                calcFontSize = fixedFontSize + (calcFontSize - fixedFontSize) / 2;
            }

            return (calcFontSize);
        }



        #endregion

        #region Construction


        internal CClassicScaleRegionizer() : base()
        {
            this.m_oldScaleFactor = 0;

        }


        #endregion
    }
}
