using System;

using System.Drawing;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using static TrendViewer3.Net20.TrendViewer;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// CCurveFormatter class
    /// </summary>
    internal abstract class CCurveFormatter
    {
        /// <summary>
        /// the number points to allocate
        /// </summary>
        protected internal const int cnDrawingBlockSize = 4096;

        // m_pPoints                        // the allocated points
        protected internal Point[] m_pPoints = new Point[cnDrawingBlockSize];

        /// <summary>
        /// a tooltip window to use
        /// </summary>
        private CTooltip m_Tooltip;
        private string m_TooltipFormat;
        // The position of the symbol in the polyline
        protected internal int m_SymbolPos;
        /// <summary>
        /// the graphic mode of the trend x or y
        /// </summary>
        protected internal tvGraphicMode m_GraphicMode;
        // Dynamic internal states
        protected internal CStateSegments m_StateSegments = new CStateSegments();     // the state segments
        /// <summary>
        /// Ctor of class
        /// </summary>
        /// <param name="mode">the graphic mode</param>
        internal CCurveFormatter(tvGraphicMode mode)
        {
            this.m_pPoints = new Point[cnDrawingBlockSize];
            this.m_GraphicMode = mode;
            this.m_SymbolPos = 0;
        }
        /// <summary>
        /// Called from the public destructor
        /// </summary>
        internal void Dispose()
        {
            this.m_pPoints = null;
        }

        /// <summary>
        /// reverse the points
        /// </summary>
        /// <param name="pos">the position</param>
        /// <param name="count">the count</param>
        protected internal void ReversePolyline(int pos, int count)
        {
            int first = Math.Min(pos, cnDrawingBlockSize);
            int last = Math.Min(pos + count, cnDrawingBlockSize) - 1;
            count = ((last - first) / 2) + 1;
            for (int i = 0; i < count; i++)
            {
                // swap the two points
                Point ptTemp = m_pPoints[first];
                m_pPoints[first] = m_pPoints[last];
                m_pPoints[last] = ptTemp;
                ++first;
                --last;
            }
        }

        protected internal void DrawSymbols(CTrendGraphics pdc, CCurveSymbol curveSymbol, int symbolStep, ref CLineStyle lineStyle, int blockPos, int polyCount, int size, bool bDrawAlways)
        {

            int polypointsPerPoint = GetPolyPointsPerPoint();
            int polypointpos = GetPolyPointPos();
            int last = blockPos + (int)Math.Ceiling((double)polyCount / (double)polypointsPerPoint);
            CLineStyle symbolStyle = new CLineStyle();
            symbolStyle.SetColor(lineStyle.GetColor());
            symbolStyle.SetStyle(System.Drawing.Drawing2D.DashStyle.Solid);
            symbolStyle.SetWidth(1);
            // points are at the states!
            int idx = blockPos;
            int pointPos = blockPos;
            while (idx < last)
            {
                if ((idx % symbolStep) == 0)
                    curveSymbol.DrawSymbol(pdc, symbolStyle, m_pPoints[pointPos + polypointpos - m_SymbolPos], size, false);
                ++idx;
                pointPos += polypointsPerPoint;
            }
        }

        protected internal void DrawStateSymbols(CTrendGraphics pdc, CCurveSymbol curveSymbol, int symbolStep, CLineStyle lineStyle,  long blockPos, long polyCount, int size, bool bDrawAlways,bool bOnlyCurveColor, CStateTable stateTable)
        {
            int pointPos = 0;
            CLineStyle symbolStyle = new CLineStyle();
            symbolStyle.SetColor(lineStyle.GetColor());
            symbolStyle.SetStyle(System.Drawing.Drawing2D.DashStyle.Solid);
            symbolStyle.SetWidth(1);


            CVariantValue<int> state = new CVariantValue<int>();
            for (int stateCnt = 0; stateCnt < m_StateSegments.GetCount() && pointPos < polyCount; ++stateCnt)
            {
                int pointsInSeq = 0;
                
                if (!m_StateSegments.GetState(stateCnt, ref state, ref pointPos, ref pointsInSeq))
                    return;
                CLineStyle pStateStyle = stateTable.GetStateStyle(state);
                if (pStateStyle != null)
                {
                    CLineStyle pBlockSymbolStyle = new CLineStyle();
                    Color pSymbolColor = bDrawAlways ? Color.FromArgb(255, pStateStyle.GetColor().R, pStateStyle.GetColor().G, pStateStyle.GetColor().B) : pStateStyle.GetColor();
                    Color pAlphaColor = !bDrawAlways ? Color.FromArgb((int)pStateStyle.GetColor().A, lineStyle.GetColor().R, lineStyle.GetColor().G, lineStyle.GetColor().B) : lineStyle.GetColor();
                    pBlockSymbolStyle.SetColor(bOnlyCurveColor ? pAlphaColor : pSymbolColor);
                    pBlockSymbolStyle.SetStyle(pStateStyle.GetStyle());
                    pBlockSymbolStyle.SetWidth(1);

                    DrawSymbols(pdc, curveSymbol, symbolStep, ref pBlockSymbolStyle, pointPos, pointsInSeq, size, bDrawAlways);
                }
                else
                    DrawSymbols(pdc, curveSymbol, symbolStep, ref symbolStyle, pointPos, pointsInSeq, size, bDrawAlways);
            }
        }
        /// <summary>
        /// draw the curve
        /// </summary>
        /// <param name="pdc">the device context</param>
        /// <param name="polyCount">the count</param>
        /// <param name="lineStyle">the line style of the curve</param>
        protected internal void DrawPolyline(CTrendGraphics pdc, int polyCount, ref CLineStyle lineStyle)
        {
            pdc.DrawCurve(lineStyle.GetPen(), m_pPoints, 0, polyCount, 0f);
        }
        protected internal void DrawStatePolyline(CTrendGraphics pdc, int polyCount, ref CLineStyle lineStyle, ref CStateTable stateTable)
        {
            int pointPos = 0;

            CVariantValue<int> state = new CVariantValue<int>();
            for (int stateCnt = 0; stateCnt < m_StateSegments.GetCount() && pointPos < polyCount; ++stateCnt)
            {
                int pointsInSeq = 0;

                if (!m_StateSegments.GetState(stateCnt, ref state, ref pointPos, ref pointsInSeq))
                    return;

                if (pointsInSeq < 2)
                {
                    continue;
                }
                CLineStyle pStateStyle = stateTable.GetStateStyle(state);
                Pen pPen = null;
                if (pStateStyle != null)
                {
                    if (stateTable.GetOnlyCurveColor(state))
                        pStateStyle.SetColor(lineStyle.GetColor());
                    pPen = pStateStyle.GetPen();
                }
                else
                    pPen = lineStyle.GetPen();

                if (pPen.Width > 0)
                {
                    Point[] pc = new Point[pointsInSeq];
                    Array.Copy(m_pPoints, pointPos, pc, 0, pointsInSeq);
                    pdc.DrawLines(pPen, pc);
                }
            }
        }

        /// <summary>
        /// draws a tooltip window
        /// </summary>
        /// <param name="curveData">the curve</param>
        /// <param name="lineStyle">the line style</param>
        protected internal void DrawTooltip(CCurveData curveData, CLineStyle lineStyle)
        {
            CTooltip tooltip = curveData.GetToolTipWindow();
            if (tooltip != null)
            {
                if (tooltip.IsCreated)
                {
                    CTrendScale yscale = curveData.GetYScale();

                    tooltip.SetTextColor(lineStyle.GetColor());
                    tooltip.ShowToolTip(yscale.GetText());
                }
                tooltip = null;
            }
        }
        /// <summary>
        /// returns the point position in the polypoint
        /// </summary>
        /// <returns>the position</returns>
        protected internal virtual int GetPolyPointPos()
        {
            return 0;
        }
        /// <summary>
        /// draws the curve using the buffered points
        /// </summary>
        /// <param name="pdc">the device context</param>
        /// <param name="polyCount">the number of points</param>
        /// <param name="lineStyle">the line style</param>
        /// <param name="stateTable">the optional state style table</param>
        protected internal void Draw(CTrendGraphics pdc, int polyCount, CLineStyle lineStyle, CStateTable stateTable)
        {
            DrawStatePolyline(pdc, polyCount, ref lineStyle, ref stateTable);
        }

        // Called from the derived classes
        /// <summary>
        /// Get the number of points to arrange
        /// </summary>
        /// <returns>the number</returns>
        internal virtual int GetPolyPointsPerPoint()
        {
            return 1;
        }
        /// <summary>
        /// Checks if the number of points is drawn the same instant
        /// </summary>
        /// <param name="count">the number</param>
        /// <returns>true: is while drawn same instant, otherwise false</returns>
        internal virtual bool IsAllOfAPiece(int count)
        {
            return ((count * GetPolyPointsPerPoint()) <= cnDrawingBlockSize);
        }
        
        /// <summary>
        /// draws the curve values
        /// </summary>
        /// <param name="pdc">device context</param>
        /// <param name="lineStyle">line style</param>
        /// <param name="fillStyle">fill stylw</param>
        /// <param name="curveData">curvedata object</param>
        /// <param name="curvePrepare">prepare values</param>
        /// <param name="stateTable">state table for drawing symbols</param>
        internal virtual void Draw(CTrendGraphics pdc, ref CLineStyle lineStyle, ref CFillStyle fillStyle, CCurveData curveData, CCurvePrepare curvePrepare, ref CStateTable stateTable)
        {
            int polyPointsPerPoint = GetPolyPointsPerPoint();
            int blockSize = cnDrawingBlockSize / polyPointsPerPoint;
            int pos = 0, firstValue = 0, lastValue = 0;
            int symbolStep = curveData.GetSymbolStep();
            curveData.GetSymbolValue();
            bool bAlways = curveData.GetDrawSymbolAlways();
            bool bOnlyCurveColor = curveData.GetDrawSymbolWithCurveColor();
            // For all data segments
            while ((pos = curvePrepare.GetCurXValueRange(pos, ref firstValue, ref lastValue)) != -1)
            {
                // For all data point polylines
                for (int startPos = firstValue; startPos < lastValue; startPos += blockSize)
                {
                    // Polylines are expanded by one to make display adjoined
                    if (startPos > firstValue)
                        --startPos;
                    // Get polyline size      
                    int polyCount = Math.Min(lastValue - startPos + 1, blockSize);
                    // Fill the polyline
                    int polyPos = 0;
                    m_StateSegments.Clear();
                    polyPos = FillPolyline(curvePrepare, startPos, polyCount, ref m_pPoints, polyPos, m_StateSegments, curveData.GetStatePointFrom());
                    m_StateSegments.Done(polyPos);
                    // Draw the polyline
                    Draw(pdc, polyPos, lineStyle, stateTable);

                    // Draw the symbol
                    CTrendScale xscale = curveData.GetXScale();
                    int size = xscale.GetFontSize() + 4;

                    if (symbolStep > 0)
                        DrawStateSymbols(pdc, curveData.GetSymbol(), symbolStep,
                                        lineStyle, startPos, polyPos, size, bAlways, bOnlyCurveColor,stateTable);
                } // For all polylines
            }
            DrawTooltip(curveData, lineStyle);
        }

        internal abstract int FillPolyline(CCurvePrepare curvePrepare, int pos, int count, ref Point[] pPoints, int polyPos, CStateSegments stateSegments, bool bStateFromPoint);
    }
}
