/*
 * Drags one point of a trend curve, chosen by the index passed to Attach. Attach saves that
 * point's original x, y and state. Each Move turns the pointer into curve values and writes them
 * at that index, either on the real curve or on an echo copy. Detach writes the final position and
 * calls SetLinear. Cancel without an echo writes the saved values back. Every change is reported
 * to the real curve through CurveMoved with the original values, the new values and the point
 * index.
 */
namespace TrendViewer3.Net20
{
    using LANTAVIA.Libraries.TrendLib.MfcLib;
    using LANTAVIA.Libraries.TrendLib;
    using System;
    using System.Drawing;
    using LANTAVIA.Libraries.Core.Generic;
    using static TrendViewer3.Net20.TrendViewer;

    internal class CCurvePointDragHandler : CCurveHandler
    {
        private CVariantValue<double> m_XValue;
        private CVariantValue<double> m_YValue;
        /// <summary>
        /// Index of the dragged point; -1 until Attach sets it.
        /// </summary>
        private int m_Data;
        private CVariantValue<int> m_State;
        private CTrendCurve m_Echo = new CTrendCurve(tvGraphicMode.gGDI);
        private bool m_UseEcho = false;

        private bool Move(CTrendCurve pCurve, Point point, bool persist)
        {
            CVariantValue<double> x = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> y = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> pointX = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> pointY = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<int> state = new CVariantValue<int>(TypeCode.Empty);
            CVariantValue<int> pState = new CVariantValue<int>(TypeCode.Empty);

            pCurve.CalcCurveValue(point, ref x, ref y);

            // syncCount is read here but not used in this method.
            int syncCount = pCurve.GetSyncCount();
            CTrendScale xScale = pCurve.GetXScale();
            // The pixel extent comes from GetPixelExtent, which a subclass can override.
            xScale.CalcRangeFromSize(GetPixelExtent());

            // Reads the point's current state so that the next SetValue writes it back unchanged.
            pCurve.GetValue(m_Data, ref pointX, ref pointY, ref pState);
            pCurve.SetValue(m_Data, x, y, pState);
            // With a shared x scale the point keeps its old x and only its y follows the pointer.
            if ((xScale.GetShared()) & (x != pointX))
            {
                pCurve.SetValue(m_Data, pointX, y, pState);
            }

            // The point index is sent as a double so CurveMoved can tell which point moved.
            CVariantValue<double> pointVal = new CVariantValue<double>(m_Data);
            CVariantDoubleData data = new CVariantDoubleData(12, m_XValue, m_YValue, x, y, pointVal);
            m_pCurve.CurveMoved(data);

            return (true);
        }

        /// <summary>
        /// Default of 4 pixels, passed to CalcRangeFromSize on every Move.
        /// </summary>
        protected internal virtual int GetPixelExtent()
        {
            return 4;
        }

        internal CCurvePointDragHandler()
        {
            m_XValue = new CVariantValue<double>(TypeCode.Empty);
            m_YValue = new CVariantValue<double>(TypeCode.Empty);
            m_Data = -1;
            m_State = new CVariantValue<int>(-1);
            m_UseEcho = false;
        }

        internal CCurvePointDragHandler(bool useEcho)
        {
            m_XValue = new CVariantValue<double>(TypeCode.Empty);
            m_YValue = new CVariantValue<double>(TypeCode.Empty);
            m_Data = -1;
            m_State = new CVariantValue<int>(-1);
            m_UseEcho = useEcho;
        }

        internal void Dispose()
        {
            Detach();
        }

        internal override bool Cancel()
        {
            if (!m_UseEcho)
            {
                CVariantValue<int> none = new CVariantValue<int>(-1);
                // Writes back the values saved at Attach, with state -1 in place of the saved
                // state.
                m_pCurve.SetValue(m_Data, m_XValue, m_YValue, none);
            }

            m_pCurve = null;

            Detach();

            return (true);
        }

        internal override bool Attach(Point point, CTrendCurve pCurve, int data, uint releaseKey)
        {
            if (m_pCurve != null)
            {
                return (false);
            }

            m_pCurve = pCurve;
            m_Data = data;
            m_State.SetValue(-1);
            // The saved original values, used by Cancel and sent to CurveMoved as the starting
            // point.
            m_pCurve.GetValue(m_Data, ref m_XValue, ref m_YValue, ref m_State);

            if (m_UseEcho)
            {
                m_Echo.Create(m_pCurve);
                m_Echo.Copy(m_pCurve, data - 5, 10);
            }

            return (true);
        }

        internal override bool Detach(uint keyState, Point point)
        {
            if (m_pCurve == null)
            {
                return (false);
            }

            // The final position is written with persist set, and only then is SetLinear called.
            Move(m_pCurve, point, true);
            m_pCurve.SetLinear();

            Detach();

            return (true);
        }

        internal override bool Move(uint keyState, Point point, CRectEx rect)
        {
            if (m_UseEcho)
            {
                return (Move(m_Echo, point, false));
            }

            return (Move(m_pCurve, point, false));
        }
    }
}
