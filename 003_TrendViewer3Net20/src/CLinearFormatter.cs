/*
 * Builds the pixel polyline for a linearly connected curve. FillPolyline reads count samples from
 * pos out of the prepared curve, converts each to a pixel point with a state, and appends it to
 * pPoints from polyPos. It records that state for every appended point in the state segments, and
 * returns the next free position, which the caller uses as the polyline length.
 */
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using System.Drawing;
using static TrendViewer3.Net20.TrendViewer;


namespace TrendViewer3.Net20
{
    /// <summary>
    /// CLinearFormatter class (not CTwoPointsFormatter!)
    /// </summary>
    internal class CLinearFormatter : CCurveFormatter
    {
        /// <summary>
        /// Ctor of the object
        /// </summary>
        /// <param name="mode">the graphic mode of the trend view x/y</param>
        internal CLinearFormatter(tvGraphicMode mode)
            : base(mode)
        {
            this.m_GraphicMode = mode;
            this.m_SymbolPos = 0;
        }

        internal override int FillPolyline(CCurvePrepare curvePrepare, int pos, int count, ref Point[] pPoints, int polyPos, CStateSegments pStateSegments, bool bStateFromPoint)
        {
            int last = pos + count;
            // Last state influences the segmenting
            int lastState = -1;
            CVariantValue<double> x = new CVariantValue<double>(0.0);
            CVariantValue<double> y = new CVariantValue<double>(0.0);
            CVariantValue<int> state = new CVariantValue<int>(-1);

            CVariantValue<double> lastx = new CVariantValue<double>(0.0);
            CVariantValue<double> lasty = new CVariantValue<double>(0.0);
            CVariantValue<int> laststate = new CVariantValue<int>(-1);

            for (int curPos = pos; curPos < last; ++curPos)
            {
                Point point = curvePrepare.GetValue(curPos, ref lastx, ref lasty, ref laststate);
                double lasty1 = 0.0;
                int laststate1 = 0;

                lastx.GetValue(ref lasty1);
                x.SetValue(lasty1);
                lasty.GetValue(ref lasty1);
                y.SetValue(lasty1);
                laststate.GetValue(ref laststate1);
                state.SetValue(laststate1);
                // Unless the state is taken from the point itself, GetNextState supplies the state
                // for this position.
                if (!bStateFromPoint)
                    state = curvePrepare.GetNextState(curPos, state);
                int laststate2 = 0;
                state.GetValue(ref laststate2);

                // A sample is dropped only when it repeats the previous pixel with the same state,
                // so state changes keep their own point. Example: pixels (5,7), (5,7), (6,8) all
                // in state 1 give two points; with state 2 on the second sample they give three.
                if ((polyPos <= 0) || (point != pPoints[polyPos - 1] || (lastState != laststate2)))
                {
                    pPoints[polyPos] = point;
                    if (pStateSegments != null)
                        pStateSegments.SetState(polyPos, state);
                    int state2 = 0;
                    state.GetConvertValue(ref state2);
                    lastState = state2;
                    ++polyPos;
                }
            }
            return (polyPos);
        }
    }
}
