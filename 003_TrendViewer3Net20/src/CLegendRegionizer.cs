/*
 * Places the curve legend on one side of the trend rectangle, counting only curves that are
 * enabled and visible. The legend rectangle is cut off that side and the trend rectangle shrinks
 * by the same amount. The cell size is stored in the region data. The legend is then split into
 * cells, one per curve: a single stacked column on the left or right, or rows of three cells at
 * the top or bottom. The cells are kept so they can be looked up by index later.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
    internal class CLegendRegionizer
    {
        private CLegendRegions m_LegendRegions = new CLegendRegions();

        internal CLegendRegionizer()
        {
            m_LegendRegions = new CLegendRegions(33);
        }

        internal CRectEx GetLegendRegionCell(int index)
        {
            int count = m_LegendRegions.Count;
            CRectEx cell = new CRectEx(0,0,0,0);
            // An index past the last cell gives an empty rectangle rather than throwing.
            if (index >= count)
                return cell;

            cell = new CRectEx(m_LegendRegions[index].Location, m_LegendRegions[index].Size);
            return cell;
        }

        /// <summary>
        /// Top and bottom legends divide their width by 4 for the cell width but place only 3 cells
        /// per row, as cMAX_CURVE_PER_ROW says.
        /// </summary>
        const int cTOP_BOTTOM_COLUMN = 4;
        const int cLEFT_RIGHT_COLUMN = 1;
        const int cMAX_CURVE_PER_ROW = 3;
        internal virtual bool Calculate(CTrendCurveList curveList, ref CRegionData regionData, ref CRectEx trendRect, ref CLegendRegion legendRect)
        {
            // When the legend is hidden, the rectangles are left untouched and the cells from the
            // previous pass are kept.
            if (!regionData.IsVisible())
                return false;

            int legendCount = 0;
            int curveCount = curveList.GetCount();
            CTrendCurve curve;
            for (int index = 0; index < curveCount; index++)
            {
                curve = curveList.GetCurve(index);
                if (((curve.GetEnabled())) & ((curve.GetVisible())) )
                    legendCount++;
            }

            int fourthParts = -1;
            int cols = -1;
            // Left and right legends need one line per curve. Top and bottom legends need one line
            // per three curves, and at least one line: 7 curves give ceil(7/3) = 3 lines, and 0
            // curves give 1.
            if (regionData.IsLeft() | regionData.IsRight())
            {
                cols = cLEFT_RIGHT_COLUMN;
                fourthParts = legendCount;
            }

            else if (regionData.IsTop() | regionData.IsBottom())
            {
                cols = cTOP_BOTTOM_COLUMN;
                fourthParts = (int)System.Math.Ceiling(legendCount / (float)cMAX_CURVE_PER_ROW);//3 items per top/bottom column
                
                if (fourthParts == 0)
                    fourthParts++;
            }

            // One line is 2.5% of the trend height, so 10 pixels at a height of 400.
            int oneLineHeight  = (int)System.Math.Round(trendRect.Height * 0.025, MidpointRounding.AwayFromZero);

            int tbWidth = -1;
            int lrWidth = -1;
            if ((regionData.IsLeft()))
            {
                // Side legends take a quarter of the width, for example 200 of 800. For the left
                // side the trend rectangle is rebuilt so that it starts after the legend.
                lrWidth = (int)System.Math.Round(trendRect.Width * 0.25, MidpointRounding.AwayFromZero);
                legendRect.Left = trendRect.Left;
                legendRect.Top = trendRect.Top;
                legendRect.Right = trendRect.Left + lrWidth;
                legendRect.Bottom = trendRect.Bottom;
                trendRect = new CRectEx(trendRect.Left + lrWidth, trendRect.Top, trendRect.Right, trendRect.Bottom);
            }
            else if ((regionData.IsTop()))
            {
                // Example: 3 lines of 10 give a 30-pixel band, and the trend area starts below it.
                tbWidth = fourthParts * oneLineHeight;
                legendRect.Left =trendRect.Left;
                legendRect.Top =trendRect.Top;
                legendRect.Right =trendRect.Right;
                legendRect.Bottom = trendRect.Top + tbWidth;
                trendRect.Top += tbWidth;
            }
            else if ((regionData.IsRight()))
            {
                lrWidth = (int)System.Math.Round(trendRect.Width * 0.25, MidpointRounding.AwayFromZero);
                legendRect.Left = trendRect.Right - lrWidth;
                legendRect.Top = trendRect.Top;
                legendRect.Right = trendRect.Right;
                legendRect.Bottom = trendRect.Bottom;
                trendRect.Right -= lrWidth;
            }
            else if ((regionData.IsBottom()))
            {
                tbWidth = fourthParts * oneLineHeight;
                legendRect.Left = trendRect.Left;
                legendRect.Top = trendRect.Bottom - tbWidth;
                legendRect.Right = trendRect.Right;
                legendRect.Bottom = trendRect.Bottom;
                // A bottom legend takes its own band plus a further 30 pixels off the trend area.
                trendRect.Bottom -= (tbWidth + 30);
            }

            int fontHeight = regionData.GetFontSize();
            Size cellSize = new Size(0,0);
            // Width carries the line height, and Height carries the horizontal extent of one cell.
            // For example, at the top of an 800-wide legend each cell is 200 across and 10 high.
            cellSize.Width = oneLineHeight;
            cellSize.Height = (int)System.Math.Round(legendRect.Width / (float)cols, MidpointRounding.AwayFromZero);
            regionData.SetLegendCellSize(cellSize);

            // The cells are rebuilt from scratch on every call.
            m_LegendRegions.Clear();
            CRectEx cell = new CRectEx(0, 0, 0, 0);
            CLegendRegion curveRect = null;
            for (int index = 0; index < legendCount; index++)
            {
                if (index == 0)
                {
                    cell.Left = legendRect.Left;
                    cell.Top = legendRect.Top;
                    cell.Right = cell.Left + cellSize.Height;
                    cell.Bottom = cell.Top + cellSize.Width;
                    curveRect = new CLegendRegion(cell.Left, cell.Top, cell.Right, cell.Bottom);
                    m_LegendRegions.Add(curveRect);
                }
                else
                {
                    if (regionData.IsLeft() | regionData.IsRight())
                    {
                        // Side legends stack their cells one line apart.
                        cell.Top += cellSize.Width;
                        cell.Bottom = cell.Top + cellSize.Width;
                    }
                    else if (regionData.IsTop() | regionData.IsBottom())
                    {
                        // Every third cell starts a new line back at the left edge. So cells 0–2
                        // sit on line one and cell 3 opens line two.
                        if (index % 3 != 0)
                        {
                            cell.Left += cellSize.Height;
                            cell.Right += cellSize.Height;
                        }
                        else
                        {
                            cell.Left = legendRect.Left;
                            cell.Right = legendRect.Left + cellSize.Height;
                            cell.Top += cellSize.Width;
                            cell.Bottom = cell.Top + cellSize.Width;
                        }
                    }
                    curveRect = new CLegendRegion(cell.Left, cell.Top, cell.Right, cell.Bottom);
                    m_LegendRegions.Add(curveRect);
                }
            }
            return true;
        }
    }
}
