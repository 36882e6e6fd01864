/*
 * Assigns each trend curve the rectangle it is drawn in. It fills a shared CCurveRegions list by
 * curve index, reusing existing entries and appending new ones. The base regionizer first shifts
 * the target rectangle past a left or top legend. For a curve whose Y scale is in the scale list,
 * it cuts the rectangle to that scale's vertical extent less its margin rectangles. The
 * fixed-window variant gives every curve the same shifted rectangle. CScaleArrangement only counts
 * scale columns and rows on each side.
 */
using System;

using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    internal class CCurveRegionizer
    {
        internal CCurveRegionizer()
        {
        }

        /// <summary>
        /// The rect argument is shifted in place, so the caller sees the moved rectangle. The
        /// result is curveRegions.Count; the list is only appended to, never trimmed, so this can
        /// exceed the curve count.
        /// </summary>
        internal virtual int Calculate(CRectEx offsetRect, ref CRectEx rect, CTrendCurveList curveList, CTrendScaleList scaleList, ref CRegionData regionData, ref CCurveRegions curveRegions)
        {
            // set origin
            if (regionData.IsLeft() == true)
            {
                // Rounding goes through decimal with AwayFromZero, so a half value such as 2.5
                // becomes 3.
                rect.Offset((int)Math.Round((decimal)offsetRect.Right, MidpointRounding.AwayFromZero), 0);
            }
            else if (regionData.IsTop() == true)
            {
                rect.Offset(0, (int)Math.Round((decimal)offsetRect.Bottom, MidpointRounding.AwayFromZero));
            }

            // copy curveregions
            for (int i = 0; i < curveList.GetCount(); i++)
            {
                CTrendCurve curve = curveList.GetCurve(i);
                CTrendScale scale = curve.GetYScale();

                CCurveRegion cr = null;

                // Entries beyond the current list are created on demand; earlier ones are reused
                // and overwritten by CopyRect.
                if (i >= curveRegions.Count)
                {
                    cr = new CCurveRegion();

                    curveRegions.Add(cr);
                }
                else
                {
                    cr = curveRegions[i];
                }

                // are we in scalelist?
                CRectEx rectThis = new CRectEx();
                // Clipping applies only when the curve's Y scale is one of the scales in
                // scaleList.
                if (scaleList.Find(scale) != -1)
                {
                    CScalePosition scPos = scale.GetPosition();
                    CScaleRegion scRegion = scale.GetRegion();

                    //required size
                    CRectEx lMarginRect = scRegion.GetLMarginRect();
                    CRectEx rMarginRect = scRegion.GetRMarginRect();

                    // limitation pos
                    int nTop = scRegion.Top + lMarginRect.Height;
                    // Example: region Top 100, Height 300, left margin height 10 and right margin
                    // height 20 give nTop 110 and nHeight 270. The curve then spans 110 to 380
                    // vertically, with rect's horizontal edges.
                    int nHeight = scRegion.Height - (lMarginRect.Height + rMarginRect.Height);

                    rectThis = new CRectEx(rect.Left,
                                            nTop,
                                             rect.Right,
                                             nTop + nHeight);

                    // mark first, only if not second right or left scale
                    // settings, we draw partition (lines left and right)
                    // (normally first is invisible)
                    short nPosInCol = scPos.GetPosInCol();
                    // The partition lines are switched off only for the curve whose scale is first
                    // in its column.
                    if (nPosInCol == 1)
                    {
                        cr.SetDrawPartition(false);
                    }
                    else
                    {
                        cr.SetDrawPartition(true);
                    }
                }
                else
                {
                    // A curve whose scale is not listed gets the whole rectangle and no partition
                    // lines.
                    rectThis = new CRectEx(rect);

                    // mark invisible
                    cr.SetDrawPartition(false);
                }

                cr.CopyRect(rectThis);
            }


            return curveRegions.Count;
        }


    };


    //is the same like standard, but draws for all curves the same region
    // used for fixed window scale
    internal class CFixWindowCurveRegionizer : CCurveRegionizer
    {
        internal CFixWindowCurveRegionizer()
        {
        }

        /// <summary>
        /// Shifts the rectangle in the same way as the base class, then copies the same rect into
        /// every region. The partition flag of a reused region is left as it was.
        /// </summary>
        internal override int Calculate(CRectEx offsetRect, ref CRectEx rect, CTrendCurveList curveList, CTrendScaleList scaleList, ref CRegionData regionData, ref CCurveRegions curveRegions)
        {
            // set origin
            if (regionData.IsLeft() == true)
            {
                rect.Offset((int)Math.Round((decimal)offsetRect.Right, MidpointRounding.AwayFromZero), 0);
            }
            else if (regionData.IsTop() == true)
            {
                rect.Offset(0, (int)Math.Round((decimal)offsetRect.Bottom, MidpointRounding.AwayFromZero));
            }

            // copy curveregions
            for (int i = 0; i < curveList.GetCount(); i++)
            {
                CTrendCurve curve = curveList.GetCurve(i);
                CTrendScale scale = curve.GetYScale();

                CCurveRegion cr = null;

                if (i >= curveRegions.Count)
                {
                    cr = new CCurveRegion();

                    curveRegions.Add(cr);
                }
                else
                {
                    cr = curveRegions[i];
                }

                cr.CopyRect(rect);
            }

            return curveRegions.Count;
        }
    };


    /// <summary>
    /// Counts of scale columns on the left and right and of scale rows on the top and bottom. All
    /// are 0 by default.
    /// </summary>
    internal class CScaleArrangement
    {
        int m_LeftCols;
        int m_RightCols;
        int m_TopRows;
        int m_BottomRows;

        internal CScaleArrangement()
        {
            m_LeftCols = 0;
            m_RightCols = 0;
            m_TopRows = 0;
            m_BottomRows = 0;
        }
        internal CScaleArrangement(int leftCols, int rightCols, int topRows, int bottomRows)
        {
            m_LeftCols = leftCols;
            m_RightCols = rightCols;
            m_TopRows = topRows;
            m_BottomRows = bottomRows;
        }

        internal int GetLeftCols() { return m_LeftCols; }
        internal int GetRightCols() { return m_RightCols; }
        internal int GetTopRows() { return m_TopRows; }
        internal int GetBottomRows() { return m_BottomRows; }

        /// <summary>
        /// Total scale columns on both sides; GetTopBottom gives the same total for the rows.
        /// </summary>
        internal int GetLeftRight() { return m_LeftCols + m_RightCols; }
        internal int GetTopBottom() { return m_TopRows + m_BottomRows; }
    };
}
