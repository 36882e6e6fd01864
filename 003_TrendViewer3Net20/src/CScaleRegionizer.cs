/*
 * Lays out the scale bands, legends and buttons around a trend drawing area. Calculate runs the
 * steps in order: it rebuilds the column and row arrangement from the scale list and picks a font
 * size. From that size it derives the legend and overview widths, then has the subclass size rows
 * and columns, retrying with a smaller scale width factor while any size is negative. Last, it
 * derives the inner trend rectangle and computes one region per scale. The fields carry those
 * results between steps, so CalcInnerRect, CalculateRegions, CalcButtonTop and CalcButtonScale
 * read values that Calculate stored. Region and button collections grow on demand and their
 * entries are reused across calls.
 */
using System;
using System.Collections.Generic;

using LANTAVIA.Libraries.TrendLib;
using TrendViewer3.Net20;
using System.Drawing;

namespace TrendViewer3.Net20
{
    // class definitions...
    abstract class CScaleRegionizer
    {

        #region attributes / component declaration

        /// <summary>
        /// Font size in pixels set by Calculate; in this class the scale, scale text and margin
        /// widths all equal it.
        /// </summary>
        protected internal int
            m_FontSize;
        /// <summary>
        /// Overview bar and legend widths, recomputed from the font size on each Calculate and zero
        /// when the feature is off.
        /// </summary>
        protected internal double
            m_OverviewWidth,
            m_LegendWidth;

        /// <summary>
        /// View types compared with m_Type; rFixWindow changes where left groups are anchored in
        /// CalculateRegions.
        /// </summary>
        internal enum
            rTypes
        {
            rInvalid = -1,
            /// <summary> Arrange Classic  </summary>
            rClassic,
            /// <summary> Arrange in a fix window  </summary>
            rFixWindow
        }


        /// <summary>
        /// Scale columns and rows on each side of the trend area, replaced from the scale list on
        /// every Calculate.
        /// </summary>
        protected internal CScaleArrangement
            m_Arrangement = new CScaleArrangement();
        /// <summary>
        /// Column size (width of a vertical band, length of its scale area) and row size (height of
        /// a horizontal band, length of its scale area), both filled by CalculateInnerScale.
        /// </summary>
        protected internal CSizeDbl
            m_ColSize = new CSizeDbl(),
            m_RowSize = new CSizeDbl();

        /// <summary>
        /// Trend area inside all bands, set by Calculate from CalcInnerRect and used to anchor
        /// groups in CalculateRegions.
        /// </summary>
        protected internal CRectEx
            m_InnerRect = new CRectEx();
        /// <summary>
        /// Starts at -1, the rInvalid value, until SetViewType is called.
        /// </summary>
        protected internal short
            m_Type = -1;

        #endregion

        #region Construction


        internal CScaleRegionizer()
        {
        }

        #endregion


        #region abstract methods
      
        protected internal abstract int CalculateFont( CRectEx rect,
            CTrendScaleList scaleList, ref CRegionData regionData );

        protected internal abstract void CalculateInnerScale(
            CRectEx rect, CTrendScaleList scaleList,
            ref CRegionData regionData, ref CSizeDbl col,
            ref CSizeDbl row );

        #endregion

        #region Misc


        /// <summary>
        /// Hands out m_InnerRect.Clone() rather than the field, while SetInnerRect stores the
        /// object it is given as is.
        /// </summary>
        internal CRectEx GetInnerRect()
        {
            return (this.m_InnerRect.Clone());
        }
        internal void SetInnerRect( CRectEx rect )
        {
            this.m_InnerRect = rect;
        }
        internal short GetViewType()
        {
            return (this.m_Type);
        }
        internal void SetViewType( short viewType )
        {
            this.m_Type = viewType;
        }

        #endregion

        #region Virtual methods
        /// <summary>
        /// Width of one vertical band before scaling: font 12 with legends and overview bars gives
        /// 8 + 12 + 12 + 24 = 56.
        /// </summary>
        protected internal virtual double TotalWidth()
        {
            return (this.OverviewWidth() + this.ScaleWidth() + this.ScaleTextWidth() + this.LegendWidth());
        }
        /// <summary>
        /// Places the trend area right of the left columns and below the top rows, each at least as
        /// far in as the scaled margin. The top also reserves the curve button row when buttons sit
        /// on top, or at the scales without scale legends. Its width and height come from the row
        /// width and column height minus both margins.
        /// </summary>
        protected internal virtual CRectEx CalcInnerRect( CRegionData regionData )
        {
            int
                leftCols = this.m_Arrangement.GetLeftCols(),
                topRows = this.m_Arrangement.GetTopRows();

            bool
                usingLegendButts = ((regionData.GetCurveButtons() == enumCurveButtons.cbTop) ||
                (!regionData.GetScaleLegends() && (regionData.GetCurveButtons() == enumCurveButtons.cbScale)));
            double
                scaleButtRowWidth = usingLegendButts ? (int)Math.Round((decimal)this.ScaleTextWidth() + 2, MidpointRounding.AwayFromZero) : 0;


            CRectDbl
                marginFactor = regionData.GetMarginFactor();
            marginFactor.Scale(MarginWidth());

            // One left column of width 56 with left margin 12 gives xLeft 56; a row width of 500
            // minus margins of 24 then gives xRight 532.
            double
                // x-left
                xLeft = Math.Round(
                Math.Max(leftCols * this.m_ColSize.Width, marginFactor.GetLeft()),
                MidpointRounding.AwayFromZero),

                // x-right
                xRight = Math.Round(xLeft + this.m_RowSize.Width - (marginFactor.GetLeft() + marginFactor.GetRight()),
                MidpointRounding.AwayFromZero),

                // y-top
                yTop = Math.Round(
                Math.Max(topRows * this.m_RowSize.Height + scaleButtRowWidth,
                Math.Round(Math.Max(marginFactor.GetTop(), scaleButtRowWidth),MidpointRounding.AwayFromZero)),
                MidpointRounding.AwayFromZero),

                // y-bottom
                yBottom = Math.Round(yTop + this.m_ColSize.Height - (marginFactor.GetTop() + marginFactor.GetBottom()),
                MidpointRounding.AwayFromZero);

            // A width of 9 pixels or less collapses to 1, and a non-positive height likewise
            // becomes 1.
            if (xRight <= xLeft + 9)
            {
                xRight = xLeft + 1;
            }
            if (yBottom <= yTop)
            {
                yBottom = yTop + 1;
            }


            return (new CRectEx((int)xLeft, (int)yTop, (int)xRight, (int)yBottom));
        }

        protected internal virtual double ScaleWidth()
        {
            // 3.0 * f / 3.0 equals the font size itself.
            return 3.0 * this.m_FontSize / 3.0;
        }
        protected internal virtual double ScaleTextWidth()
        {
            return this.m_FontSize;
        }
        protected internal virtual double OverviewWidth()
        {
            return this.m_OverviewWidth;
        }
        protected internal virtual double MarginWidth()
        {
            return this.m_FontSize;
        }

        internal virtual double LegendWidth()
        {
            return this.m_LegendWidth;
        }

        /// <summary>
        /// Calculates all relevant scale Regions (rect's, text-rect's, overview rect's, legend rect's)
        /// using the given Scalelist and offset rect.
        /// </summary>
        /// <param name="offsetRect">
        /// Draw Rect from property DrawRect of the Manager object
        /// </param>
        /// <param name="scaleList">
        /// List of all trend scales.
        /// </param>
        /// <param name="regionData"></param>
        /// <param name="scaleRegions">
        /// Collection of scale regions, all defined regions within this collection
        /// determines the drawing rect for each scale group. There is one overview rect
        /// per group, one Scale rect for all scales within the group, and one or more legend rect's
        /// (depending of wether scale legends are used or not.)
        /// </param>
        /// <param name="FMButtonRegions">
        /// Collection of rect's used for placing Follow Mode buttons within the group.
        /// </param>
        /// <param name="ScaleButtonRegions">
        /// Collection of rect's used for placing The Dock scale button within the group.
        /// </param>
        /// <param name="SizeButtonRegions">
        /// Collection of rect's used to place the Size scale button within the group.
        /// </param>
        internal virtual void CalculateRegions(CRectEx offsetRect, CTrendScaleList scaleList, ref CRegionData regionData,
            ref CScaleRegions scaleRegions, ref CButtonRegions FMButtonRegions, ref CButtonRegions ScaleButtonRegions, ref CButtonRegions SizeButtonRegions)
        {
            #region setup

            // Copy of the inner rectangle moved one pixel left; it anchors right and bottom groups
            // and the start of top groups.
            CRectEx
                innerRect = this.GetInnerRect();
            innerRect.X -= 1;
            double
                scaleLeft = 0,
                scaleTop = 0,
                horzBandFactor = 1;

            // Next index into the follow-mode, size and scale button collections; each advances
            // only for scales that use that kind of button.
            int
                fmCount = 0,
                sdCount = 0,
                zdCount = 0;

            CRectDbl
                marginFactor = regionData.GetMarginFactor();
            marginFactor.Scale(this.MarginWidth());

            // Length along a band available to scales: column height minus top and bottom margins
            // for vertical groups, row width minus left and right margins for horizontal groups.
            double
                rowColWidth = Math.Round((double)this.m_ColSize.Height - (marginFactor.GetTop() + marginFactor.GetBottom()), MidpointRounding.AwayFromZero),
                rowColHeight = this.m_RowSize.Width - (marginFactor.GetLeft() + marginFactor.GetRight());
            #endregion

            // One region per scale in list order; missing entries are appended, existing ones are
            // cleared and reused.
            for (int scaleIndex = 0; scaleIndex < scaleList.GetCount(); scaleIndex++)
            {
                #region relevant scale data

                CTrendScale
                    scale = scaleList.GetScale(scaleIndex);

                CScalePosition
                    scalePosition = scale.GetPosition();

                CScalePosition.eScaleGroup
                groupNumber = CScalePosition.eScaleGroup.sgInvalid;
                short
                    groupRow = 0,
                    groupCol = 0;
                // Group, row and column of this scale within its side of the trend area.
                scalePosition.GetViewPosition(ref groupNumber, ref groupRow,
                    ref groupCol);

                CRectSingle
                    marginFactorGroup = scale.GetMarginFactor();
                marginFactorGroup.Scale(this.MarginWidth());

                // View size and offset are percentages of the band length: size 50 with offset 50
                // is the second half, a tail scale but not a head scale.
                double
                    sizeFactor = (double)scalePosition.GetViewSize() / 100,
                    offsetFactor = (double)scalePosition.GetViewOffset() / 100,
                    additionalSideSpace = 0;

                // The head scale (offset 0) and the tail scale (reaching 100%) take the band's
                // outer margins into their own rectangle.
                bool
                    headGroup = offsetFactor == 0,
                    tailGroup = offsetFactor + sizeFactor >= 1;


                CScaleRegion
                    scaleRegion = null;
                if (scaleIndex >= scaleRegions.Count)
                {
                    scaleRegion = new CScaleRegion();
                    scaleRegions.Add(scaleRegion);
                }
                else
                {
                    scaleRegion = scaleRegions[scaleIndex];
                }
                CButtonRegion
                    FMButtonRegion = null,
                    ScaleButtonRegion = null,
                    SizeButtonRegion = null;
                scaleRegion.Clear();

                CRectEx
                    overviewRect = new CRectEx(),
                    alignmentRect = new CRectEx(),
                    headRect = new CRectEx(),
                    tailRect = new CRectEx(),
                    legOriginRect = new CRectEx(),
                    legRect = new CRectEx(),
                    FMButtonRect = new CRectEx(),
                    scaleButtonRect = new CRectEx(),
                    sizeButtonRect = new CRectEx();

                #endregion

                #region head and tail rect's

                headRect.SetRectEmpty();
                tailRect.SetRectEmpty();
                alignmentRect.SetRectEmpty();

                #endregion

                #region rect calculation for group left or right

                if( groupNumber == CScalePosition.eScaleGroup.sgLeft || 
                    groupNumber == CScalePosition.eScaleGroup.sgRight)
                {
                    // A position of 1 drops the scale's own top margin and 2 its bottom margin; a
                    // clear bit 2 also adds a size button further down.
                    short
                        c = scalePosition.GetPosInCol();

                    double
                        factorTop = c == 1 ? 0 : marginFactorGroup.GetTop(),
                        factorBottom = c == 2 ? 0 : marginFactorGroup.GetBottom();

                    int
                        colWidth = (int)Math.Round(this.m_ColSize.Width, MidpointRounding.AwayFromZero);
                    // Column 1 of width 56 starts at x 56; a non-head scale at offset 0.5 of 400
                    // pixels with top margin 12 starts at y 12 + 200 = 212 and is 200 tall plus
                    // the margins it owns.
                    scaleLeft = groupCol * colWidth;
                    scaleTop = headGroup ? 0 : Math.Round(marginFactor.GetTop(), MidpointRounding.AwayFromZero);
                    scaleTop += offsetFactor * rowColWidth;
                    sizeFactor *= rowColWidth;

                    if (headGroup) additionalSideSpace += marginFactor.GetTop();
                    if (tailGroup) additionalSideSpace += marginFactor.GetBottom();

                    additionalSideSpace += factorTop + factorBottom;

                    overviewRect = new CRectEx(scaleLeft,
                        scaleTop,
                        scaleLeft + colWidth,
                        scaleTop + sizeFactor + additionalSideSpace);

                    // sePoint and seSize build each inner rectangle relative to the overview
                    // rectangle's top-left corner.
                    Point
                        sePoint = new Point();
                    sePoint.X = 0;
                    sePoint.Y = 0;
                    Size
                        seSize = new Size();
                    seSize.Width = 0;
                    seSize.Height = (int)sizeFactor;
                    if (headGroup)
                    {
                        sePoint.Y = (int)Math.Round(marginFactor.GetTop(), MidpointRounding.AwayFromZero);
                        headRect = new CRectEx(0, 0, overviewRect.Width, sePoint.Y);
                    }
                    if (tailGroup)
                    {
                        tailRect = new CRectEx(0, overviewRect.Height - (int)Math.Round(marginFactor.GetBottom(), MidpointRounding.AwayFromZero),
                            overviewRect.Width, overviewRect.Height);
                    }

                    // A scale's own top margin moves the whole rectangle up by that amount and
                    // becomes its head area.
                    if (factorTop > 0)
                    {
                        overviewRect.Top -= (int)Math.Round(factorTop, MidpointRounding.AwayFromZero);
                        overviewRect.Bottom -= (int)Math.Round(factorTop, MidpointRounding.AwayFromZero);
                        sePoint.Y = (int)Math.Round(factorTop, MidpointRounding.AwayFromZero);
                        headRect = new CRectEx(0, 0, overviewRect.Width, (int)Math.Round(factorTop, MidpointRounding.AwayFromZero));
                    }
                    if (factorBottom > 0)
                    {
                        tailRect = new CRectEx(0, overviewRect.Height - (int)Math.Round(factorBottom, MidpointRounding.AwayFromZero),
                            overviewRect.Width, overviewRect.Height);

                    }

                    // Overview 
                    seSize.Width = (int)Math.Round(this.OverviewWidth(), MidpointRounding.AwayFromZero);
                    // The overview bar sits at the band's left edge before mirroring; a zero width
                    // (bars off, or font under 9) leaves it empty.
                    if (seSize.Width != 0)
                    {
                        alignmentRect = new CRectEx(sePoint, seSize);
                    }
                    // Legend
                    sePoint.X = overviewRect.Width - (int)Math.Round(this.LegendWidth(), MidpointRounding.AwayFromZero);
                    seSize.Width = (int)Math.Round(this.LegendWidth(), MidpointRounding.AwayFromZero);
                    if (seSize.Width != 0)
                    {
                        legRect = new CRectEx(sePoint, seSize);
                    }

                    // The width left between overview bar and legend is the scale area itself,
                    // spanning the full band height.
                    sePoint.X = (int)Math.Round((decimal)alignmentRect.Width, MidpointRounding.AwayFromZero);
                    seSize.Width = overviewRect.Width - (alignmentRect.Width + legRect.Width);
                    legOriginRect = new CRectEx(sePoint, seSize);
                    // Define Scale Button Regions
                    #region  Define Scale Button Regions
                    if (zdCount >= ScaleButtonRegions.Count)
                    {
                        ScaleButtonRegion = new CButtonRegion();
                        ScaleButtonRegions.Add(ScaleButtonRegion);
                    }
                    else
                    {
                        ScaleButtonRegion = ScaleButtonRegions[zdCount];
                    }
                    zdCount++;

                    // A docking scale gets a 14x14 button centred at the top of the legend, and
                    // the legend starts below it.
                    if (scale.GetDockingScale())
                    {
                        sePoint = new Point(
                            legRect.Left,
                            legRect.Top);
                        sePoint.X += (legRect.Width / 2) - 7;
                        sePoint.Y += 1;
                        seSize = new Size(14, 14);
                        scaleButtonRect = new CRectEx(sePoint, seSize);
                        
                        legRect.Top += scaleButtonRect.Height;
                    }
                    else
                    {
                        scaleButtonRect = new CRectEx(0, 0, 0, 0);
                    }

                    if (sdCount >= SizeButtonRegions.Count)
                    {
                        SizeButtonRegion = new CButtonRegion();
                        SizeButtonRegions.Add(SizeButtonRegion);
                    }
                    else
                    {
                        SizeButtonRegion = SizeButtonRegions[sdCount];
                    }
                    sdCount++;

                    // Unless bit 2 of the position is set, a 14x4 size button goes near the legend
                    // bottom and the legend gives up a third of its width in height.
                    if ((c & 2) == 0)
                    {
                        sePoint = new Point(
                            legRect.Left,
                            legRect.Bottom - 6);
                        sePoint.X += (legRect.Width / 2) - 7;
                        sePoint.Y += 1;
                        seSize = new Size(14, 4);
                        sizeButtonRect = new CRectEx(sePoint, seSize);

                        legRect.Bottom -= legRect.Width / 3;
                    }
                    else
                    {
                        sizeButtonRect = new CRectEx(0, 0, 0, 0);
                    }
                    #endregion

                }

                #endregion

                #region calculate rect's for groups top or bottom

                else if (groupNumber == CScalePosition.eScaleGroup.sgFirst || 
                            groupNumber == CScalePosition.eScaleGroup.sgBottom)
                {
                    // Horizontal groups stack downward by row height, and the scale's share runs
                    // along rowColHeight from the left margin; per-scale margins are not applied
                    // here.
                    scaleTop = groupRow * this.m_RowSize.Height;
                    scaleLeft = headGroup ? 0 : marginFactor.GetLeft();
                    scaleLeft += offsetFactor * rowColHeight;
                    sizeFactor *= rowColHeight;

                    if (headGroup) additionalSideSpace += marginFactor.GetLeft();
                    if (tailGroup) additionalSideSpace += marginFactor.GetRight();

                    overviewRect = new CRectEx(scaleLeft,
                        scaleTop,
                        scaleLeft + sizeFactor + additionalSideSpace,
                        scaleTop + this.m_RowSize.Height);

                    Point
                        sePoint = new Point();
                    sePoint.X = 0;
                    sePoint.Y = 0;
                    Size
                        seSize = new Size();
                    seSize.Width = (int)sizeFactor;
                    seSize.Height = 0;
                    if (headGroup)
                    {
                        sePoint.Y = (int)Math.Round(marginFactor.GetLeft(), MidpointRounding.AwayFromZero);
                        headRect = new CRectEx(0, 0, sePoint.Y, overviewRect.Bottom);
                    }
                    if (tailGroup)
                    {
                        tailRect = new CRectEx(overviewRect.Width - (int)Math.Round(marginFactor.GetRight(), MidpointRounding.AwayFromZero),
                            0, overviewRect.Width, overviewRect.Height);
                    }
                    // The head margin width held in Y becomes the X start of the overview bar,
                    // legend and scale area, and it is 0 for a non-head scale.
                    sePoint.X = sePoint.Y;
                    sePoint.Y = 0;

                    // OverviewBars
                    seSize.Height = (int)Math.Round(this.OverviewWidth(), MidpointRounding.AwayFromZero);
                    if (horzBandFactor != 0)
                    {
                        alignmentRect = new CRectEx(sePoint, seSize);
                    }
                    // Legend
                    sePoint.Y = overviewRect.Height - (int)Math.Round(this.LegendWidth(), MidpointRounding.AwayFromZero);
                    seSize.Height = (int)Math.Round(this.LegendWidth(), MidpointRounding.AwayFromZero);
                    if (horzBandFactor != 0)
                    {
                        legRect = new CRectEx(sePoint, seSize);
                    }
                    // ScaleArea
                    sePoint.Y = (int)Math.Round((decimal)alignmentRect.Height, MidpointRounding.AwayFromZero);
                    seSize.Height = overviewRect.Height - (alignmentRect.Height + legRect.Height);
                    legOriginRect = new CRectEx(sePoint, seSize);
                    // Class 0 scales get a docking button slot at the legend's right end, other
                    // classes a follow-mode button slot.
                    if ((int)scale.GetScClass() == 0)
                    {
                        #region handle scale buttons
                        if (zdCount >= ScaleButtonRegions.Count)
                        {
                            ScaleButtonRegion = new CButtonRegion();
                            ScaleButtonRegions.Add(ScaleButtonRegion);
                        }
                        else
                        {
                            ScaleButtonRegion = ScaleButtonRegions[zdCount];
                        }
                        zdCount++;

                        if (scale.GetDockingScale())
                        {
                            // The 14x14 button is centred vertically at the legend's right edge,
                            // and the legend narrows by its height.
                            sePoint = new Point(
                                legRect.Right - 14,
                                legRect.Top + ((legRect.Height / 2) - 7));
                            sePoint.Y += 1;
                            seSize = new Size(14, 14);
                            scaleButtonRect = new CRectEx(sePoint, seSize);
                            legRect.Width -= legRect.Height;
                        }
                        else
                        {
                            scaleButtonRect = new CRectEx(0, 0, 0, 0);
                        }
					    #endregion

                    }
                    else
                    {
                        #region handle FM button regions
                        if (fmCount >= FMButtonRegions.Count)
                        {
                            FMButtonRegion = new CButtonRegion();
                            FMButtonRegions.Add(FMButtonRegion);
                        }
                        else
                        {
                            FMButtonRegion = FMButtonRegions[fmCount];
                        }
                        fmCount++;

                        if (scale.GetFollowModeButton())
                        {
                            // The 16x16 follow-mode button sits 18 pixels in from the legend's
                            // right, centred vertically, and the legend narrows by 18.
                            sePoint = new Point(
                                legRect.Right - 18,
                                legRect.Top + ((legRect.Height / 2) - 9));
                            seSize = new Size(16, 16);
                            FMButtonRect = new CRectEx(sePoint, seSize);
                            legRect.Width -= 18;
                        }
                        else
                        {
                            FMButtonRect = new CRectEx(0, 0, 0, 0);
                        }
					    #endregion

                    }
                }
                #endregion

                #region final touches for group left or right

                // Left groups flip their inner rectangles around the band's centre, which puts the
                // legend on the left and the overview bar on the right. scaleLeft and scaleTop
                // become the group anchor.
                if (groupNumber == CScalePosition.eScaleGroup.sgLeft)
                {
                    overviewRect.X -= 1;
                    // The scale area lines up with the trend area: inner top minus the rounded top
                    // margin.
                    scaleTop = Math.Round(innerRect.Top - Math.Round(marginFactor.GetTop(), MidpointRounding.AwayFromZero));

                    // A fixed window anchors left bands on the inner rectangle's left edge, other
                    // views on the left margin; negative results are clamped to 0.
                    if (this.GetViewType() == (short)rTypes.rFixWindow)
                    {
                        scaleLeft = innerRect.Left - this.m_ColSize.Width * (this.m_Arrangement.GetLeftCols());
                    }
                    else
                    {
                        scaleLeft = marginFactor.GetLeft() - this.m_ColSize.Width * (this.m_Arrangement.GetLeftCols());
                    }

                    if (scaleLeft < 0)
                    {
                        scaleLeft = 0;
                    }
                    int
                        halfWidth = overviewRect.Width / 2;
                    alignmentRect.MirrorHoriz(halfWidth);
                    legRect.MirrorHoriz(halfWidth);
                    legOriginRect.MirrorHoriz(halfWidth);
                    scaleButtonRect.MirrorHoriz(halfWidth);
                    FMButtonRect.MirrorHoriz(halfWidth);
                    sizeButtonRect.MirrorHoriz(halfWidth);
                    // With an odd width the half was truncated (57 gives 28), so every inner
                    // rectangle shifts one pixel right.
                    if (overviewRect.Width % 2 == 1)
                    {
                        alignmentRect.Offset(1, 0);
                        legRect.Offset(1, 0);
                        legOriginRect.Offset(1, 0);
                        scaleButtonRect.Offset(1, 0);
                        FMButtonRect.Offset(1, 0);
                        sizeButtonRect.Offset(1, 0);
                    }
                }
                else if (groupNumber == CScalePosition.eScaleGroup.sgRight)
                {
                    // Right groups start at the inner rectangle's right edge, with the band moved
                    // 2 pixels right.
                    overviewRect.X += 2;
                    scaleTop = Math.Round(innerRect.Top - Math.Round(marginFactor.GetTop(), MidpointRounding.AwayFromZero));
                    scaleLeft = innerRect.Right;
                }

                #endregion

                #region final touches for group top and bottom

                else if (groupNumber == CScalePosition.eScaleGroup.sgFirst)
                {
                    // The top group sits above the inner rectangle by all top rows, clamped at 0,
                    // and is flipped vertically.
                    overviewRect.Offset(1, -1);

                    scaleLeft = innerRect.Left - marginFactor.GetLeft();

                    if (this.GetViewType() == (short)rTypes.rFixWindow)
                    {
                        scaleTop = innerRect.Top - this.m_RowSize.Height * this.m_Arrangement.GetTopRows();
                    }
                    else
                    {
                        scaleTop = innerRect.Top - this.m_RowSize.Height * this.m_Arrangement.GetTopRows();
                    }

                    if (scaleTop < 0)
                    {
                        scaleTop = 0;
                    }

                    // The half height is rounded here (57 gives 29), and odd heights shift
                    // everything up by one.
                    int
                        halfWidth = (int)Math.Round((double)overviewRect.Height / (double)2, MidpointRounding.AwayFromZero);
                    alignmentRect.MirrorVert(halfWidth);
                    legRect.MirrorVert(halfWidth);
                    legOriginRect.MirrorVert(halfWidth);
                    scaleButtonRect.MirrorVert(halfWidth);
                    FMButtonRect.MirrorVert(halfWidth);
                    sizeButtonRect.MirrorVert(halfWidth);

                    if( overviewRect.Height % 2 == 1 )
                    {
                        alignmentRect.Offset(0, -1);
                        legRect.Offset(0, -1);
                        legOriginRect.Offset(0, -1);
                        scaleButtonRect.Offset(0, -1);
                        FMButtonRect.Offset(0, -1);
                        sizeButtonRect.Offset(0, -1);
                    }
                }
                else if (groupNumber == CScalePosition.eScaleGroup.sgBottom)
                {
                    // The bottom group starts one pixel below the inner rectangle's bottom.
                    overviewRect.Top += 1;
                    overviewRect.X += 1;

                    scaleLeft = innerRect.Left - marginFactor.GetLeft();
                    scaleTop = innerRect.Bottom + 1;
                }

                #endregion
                ///////////////////////
                // global touch up
                ///////////////////////

                if (regionData.IsLeft())
                {
                    // Final placement adds the group anchor; with IsLeft, offsetRect.Right is also
                    // added to x, and with IsTop, offsetRect.Bottom to y.
                    overviewRect.Offset((int)Math.Round(scaleLeft + offsetRect.Right, MidpointRounding.AwayFromZero),
                        (int)Math.Round(scaleTop,MidpointRounding.AwayFromZero));
                }
                else if (regionData.IsTop())
                {
                    overviewRect.Offset((int)Math.Round(scaleLeft,MidpointRounding.AwayFromZero),
                        (int)Math.Round(scaleTop + offsetRect.Bottom, MidpointRounding.AwayFromZero));
                }
                else
                {
                    overviewRect.Offset((int)Math.Round(scaleLeft,MidpointRounding.AwayFromZero),
                        (int)Math.Round(scaleTop,MidpointRounding.AwayFromZero));
                }
           
                scaleRegion.SetVertical(scalePosition.IsVertical());
                scaleRegion.SetRotated(regionData.GetRotated());

                // ScaleRegion
                scaleRegion.CopyRect(overviewRect);
                // Slots 0 to 4 hold scale area, legend, head, tail and overview bar;
                // CalcButtonScale later rewrites slot 1.
                scaleRegion.SetRect(2, headRect);
                scaleRegion.SetRect(3, tailRect);
                scaleRegion.SetRect(4, alignmentRect);
                scaleRegion.SetRect(0, legOriginRect);
                scaleRegion.SetRect(1, legRect);

                // FollowModeButton
                if (FMButtonRegion != null)
                {
                    // Button regions share the overview rectangle, and only scales that took a
                    // slot of that kind set one; the inner rectangle is empty when the scale has
                    // no such button.
                    FMButtonRegion.CopyRect(overviewRect);
                    FMButtonRegion.SetRect(FMButtonRect);
                }
                // ScaleButton
                if (ScaleButtonRegion != null)
                {
                    ScaleButtonRegion.CopyRect(overviewRect);
                    ScaleButtonRegion.SetRect(scaleButtonRect);
                }
                // SizeButton
                if (SizeButtonRegion != null)
                {
                    SizeButtonRegion.CopyRect(overviewRect);
                    SizeButtonRegion.SetRect(sizeButtonRect);
                }
            }
        }
        /// <summary>
        /// Subroutine, to specify a bundle of -not evidently- regions within the draw rect, where the draw rect is 
        /// covered by the scale data.
        /// </summary>
        /// <param name="offsetRect">
        /// Draw Rect from property DrawRect of the Manager object
        /// </param>
        /// <param name="rect">
        /// This is used as the inner rect of the regions. 
        /// </param>
        /// <param name="scaleList">
        /// List of all trend scales.
        /// </param>
        /// <param name="scaleRegions">
        /// Collection of scale regions, all defined regions within this collection
        /// determines the drawing rect for each scale group. There is one overview rect
        /// per group, one Scale rect for all scales within the group, and one or more legend rect's
        /// (depending of wether scale legends are used or not.)
        /// </param>
        /// <param name="FMButtonRegions">
        /// Collection of rect's used for placing Follow Mode buttons within the group.
        /// </param>
        /// <param name="ScaleButtonRegions">
        /// Collection of rect's used for placing The Dock scale button within the group.
        /// </param>
        /// <param name="SizeButtonRegions">
        /// Collection of rect's used to place the Size scale button within the group.
        /// </param>
        /// <returns>
        /// Number of scale regions (aka scale groups being used by the existing scales) 
        /// </returns>
        internal virtual int Calculate( CRectEx offsetRect, ref CRectEx rect,
            CTrendScaleList scaleList, ref CRegionData regionData,
            ref CScaleRegions scaleRegions, ref CButtonRegions FMButtonsRegions, 
            ref CButtonRegions ScaleButtonRegions, ref CButtonRegions SizeButtonRegions)
        {
            int left = 0;
            int right  = 0;
            int top = 0;
            int bottom = 0;
            // Rebuilding the arrangement on every call keeps column and row counts in step with
            // the current scales.
            scaleList.GetArrangement(ref left, ref right, ref top, ref bottom);

            this.m_Arrangement = new CScaleArrangement(left, right, top, bottom);

            // Without this flag m_FontSize keeps its previous value; a computed size below 1 is
            // raised to 1 and written back to regionData.
            if (regionData.GetCalculateFont())
            {
                this.m_FontSize = this.CalculateFont(rect, scaleList, ref regionData);
                if (this.m_FontSize < 1)
                {
                    this.m_FontSize = 1;
                }
                regionData.SetFontSize(this.m_FontSize);
            }

            this.m_LegendWidth = 0;
            if (regionData.GetScaleLegends())
            {
                this.m_LegendWidth = 2 * this.m_FontSize;
            }

            this.m_OverviewWidth = 0;
            if (regionData.GetOverviewBars() && (this.m_FontSize >= 9))
            {
                // Integer division: font 12 gives 12/2 + 2 = 8, while font 8 gives no bars.
                this.m_OverviewWidth = this.m_FontSize / 2 + 2;
            }

            bool
                recalculate = true;

            // Negative sizes make regionData reduce its scale width factor and the sizes are
            // recomputed. This repeats until they fit or ReduceScaleWidthFactor returns false.
            // Fitting sizes normalize the factor.
            while (recalculate)
            {
                this.CalculateInnerScale(rect, scaleList, ref regionData,
                    ref this.m_ColSize, ref this.m_RowSize);
                recalculate = this.m_ColSize.IsNegative || this.m_RowSize.IsNegative;
                if (recalculate)
                {
                    recalculate = regionData.ReduceScaleWidthFactor();
                }
                else
                {
                    regionData.NormalizeScaleWidthFactor();
                }
            }

            // Order matters: the inner rectangle needs the new sizes, and CalculateRegions needs
            // the inner rectangle.
            this.m_InnerRect = this.CalcInnerRect(regionData);

            this.CalculateRegions(offsetRect, scaleList, ref regionData,
                ref scaleRegions, ref FMButtonsRegions, ref ScaleButtonRegions,
                ref SizeButtonRegions);

            // This method and CalculateRegions only append regions, so the count can exceed the
            // current number of scales.
            return (scaleRegions.Count);
        }
        /// <summary>
        /// Lays out curve buttons in one row just above the top scale rows, centred over the trend
        /// rectangle. Buttons are squares of the scale text width, capped at rect.Top, and only as
        /// many as fit in rect.Width get one. Enabled curves get rectangles in list order until the
        /// cap; every other curve gets an empty one. Always returns 0.
        /// </summary>
        internal virtual int CalcButtonTop(CRectEx rect,
            CRectEx trendRect, CTrendCurveList curveList, CRegionData regionData,
            ref CButtonRegions buttonRegions, CScaleRegions scaleRegions)
        {
            int
                topRows = this.m_Arrangement.GetTopRows();

            CRectDbl
                marginFactor = regionData.GetMarginFactor();
            marginFactor.Scale(this.MarginWidth());

            _ = scaleRegions[0];
            


            int
                buttonWidth = (int)(this.ScaleTextWidth() * 1.0);
            buttonWidth = Math.Min(buttonWidth, rect.Top);
            // Bottom of the button row: 2 pixels above the topmost scale row.
            double
                buttonTop = rect.Top - topRows * this.m_RowSize.Height - 2;

            int
                currentButtonCount = 0,
                legendedCurves = (regionData.GetCurveButtons() == enumCurveButtons.cbNone) ? 0 : curveList.GetEnabledCount(),
                maximumButtonCount = 0;
            if (buttonWidth > 0)
            {
                maximumButtonCount = rect.Width / buttonWidth;
            }
            if (legendedCurves > maximumButtonCount)
            {
                legendedCurves = maximumButtonCount;
            }

            // Width 12, trend left 100 and width 400 with 5 buttons give a first left edge of 100
            // + 200 - 30 = 270.
            int
                buttonLeft = trendRect.Left
                + (int)Math.Round((decimal)(trendRect.Width / 2), MidpointRounding.AwayFromZero)
                - (int)Math.Round((decimal)(legendedCurves * buttonWidth / 2), MidpointRounding.AwayFromZero);

            for (int curveIndex = 0; curveIndex < curveList.GetCount(); curveIndex++)
            {
                CRectEx
                    buttRect = new CRectEx(0, 0, 0, 0);
                CButtonRegion
                    region = null;
                // defining necessary buttonregion
                if (curveIndex >= buttonRegions.Count)
                {
                    region = new CButtonRegion();
                    buttonRegions.Add(region);
                }
                else
                {
                    region = buttonRegions[curveIndex];
                }
                // defining buttonrect and appropriate region
                CTrendCurve
                    curve = curveList.GetCurve(curveIndex);
                if (curve.GetEnabled() && currentButtonCount < legendedCurves)
                {
                    buttRect.Bottom = (int)Math.Round(buttonTop, MidpointRounding.AwayFromZero);
                    buttRect.Top = (int)Math.Round(buttonTop, MidpointRounding.AwayFromZero)
                        - (int)Math.Round((decimal)buttonWidth, MidpointRounding.AwayFromZero);
                    buttRect.Left = buttonLeft;
                    buttRect.Right = buttonLeft + (int)Math.Round((double)buttonWidth, MidpointRounding.AwayFromZero);
                    buttonLeft = buttRect.Right;
                    currentButtonCount++;
                }
                region.SetRect(buttRect);
            }

            return (0);
        }
        /// <summary>
        /// Places a small square button at the bottom of each enabled, visible curve's vertical
        /// legend and shortens that region's legend by the button height. Curves on horizontal
        /// scales get an empty button, and their legend slot is set from GetLegendRectOrigin.
        /// Always returns 0.
        /// </summary>
        internal virtual int CalcButtonScale(CRectEx rect, CTrendCurveList curveList,
            CTrendScaleList scaleList, ref CButtonRegions buttonRegions,
            ref CScaleRegions scaleRegions, CRegionData regionData)
        {
			int
				currentButtonCount	=	0,
				legendedCurves		=	curveList.GetEnabledCount();
			for ( int curveIndex = 0; curveIndex < curveList.GetCount(); curveIndex++ )
			{
                CRectEx
                    buttRect = new CRectEx(0,0,0,0);
                CButtonRegion
                    region = null;
				// defining necessary buttonregion
				if (curveIndex >= buttonRegions.Count)
				{
					region = new CButtonRegion();
					buttonRegions.Add(region);
				}
				else
				{
					region = buttonRegions[curveIndex];
				}

				// defining buttonrect and appropriate region
				CTrendCurve
					curve = curveList.GetCurve(curveIndex);
                bool
					trendVisible	=	curve.GetYScale().GetVisible() & 
										curve.GetYScale().GetEnabled();
				// Button side is half the legend width, so a legend 24 wide gives 12; a legend
				// shorter than that gets no button.
				int
					legOriginRectHeight	=	(int)Math.Round(this.LegendWidth(), MidpointRounding.AwayFromZero) / 2;
				if (	curve.GetEnabled() 
						&& (currentButtonCount < legendedCurves) 
						&& trendVisible	)
				{
					CTrendScale
						scale	=	curve.GetYScale();
					short
						trendIndex	=	scale.GetIndex();
                    CScalePosition
						scalePos	=	scale.GetPosition();
                    CScalePosition.eScaleGroup
						scaleGroup	=	CScalePosition.eScaleGroup.sgInvalid;
					short
						groupRow	=	0,
						groupCol	=	0;
					scalePos.GetViewPosition(ref scaleGroup, ref groupRow, ref groupCol);
					bool
						horz	=	(scaleGroup == CScalePosition.eScaleGroup.sgFirst) || 
										(scaleGroup == CScalePosition.eScaleGroup.sgBottom);
                    CScaleRegion
						someScaleRegion	=	scaleRegions[trendIndex + 2];
					CRectEx
						legendRect	=	new CRectEx();
					CRectEx
						origLegendRect	=	new CRectEx();
					legendRect = someScaleRegion.GetLegendRect();

					if (horz)
					{
						buttRect.Bottom = 0;
						buttRect.Top = 0;
                        buttRect.Left = 0;
                        buttRect.Right = 0;
						origLegendRect = someScaleRegion.GetLegendRectOrigin();
					}
					else
					{
						if (legendRect.Height < legOriginRectHeight)
						{
							legOriginRectHeight = 0;
						}
						buttRect.Bottom = legendRect.Bottom;
						buttRect.Top = legendRect.Bottom
							- legOriginRectHeight;
						// Insetting by half the side centres the button: legend 24 wide, side 12,
						// inset 6.
						buttRect.Left = legendRect.Left
							+ legOriginRectHeight / 2;
						buttRect.Width = legOriginRectHeight;
						origLegendRect = someScaleRegion.GetLegendRectOrigin();
						origLegendRect.Bottom -= legOriginRectHeight;
					}
					someScaleRegion.SetRect(1, origLegendRect);		
					currentButtonCount++;
				}
                region.SetRect(buttRect);
                currentButtonCount = 0;
			}
            return (0);
        }
        #endregion
    }
}
