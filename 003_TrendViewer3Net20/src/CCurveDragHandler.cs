/*
 * Drags a whole trend curve so that all its points shift by the same amount. Attach records the
 * curve value under the pointer as the grab point, plus the smallest and largest x and y values in
 * the curve's data. Each Move turns the pointer into curve values, limits the offset so the data
 * extremes stay inside the scale ranges, and shifts either the real curve or an echo copy without
 * persisting. Detach applies the last offset with persist set. Every shift is reported to the real
 * curve through CurveMoved.
 */
namespace TrendViewer3.Net20
{
    using LANTAVIA.Libraries.TrendLib.MfcLib;
    using LANTAVIA.Libraries.TrendLib;
    using System;
    using System.Drawing;
    using LANTAVIA.Libraries.Core.Generic;
    using static TrendViewer3.Net20.TrendViewer;

    internal class CCurveDragHandler : CCurveHandler
    {
        private CVariantValue<double> m_XValue;
        private CVariantValue<double> m_YValue;
        private CVariantValue<double> m_MaxXValue;
        private CVariantValue<double> m_MaxYValue;
        private CVariantValue<double> m_MinXValue;
        private CVariantValue<double> m_MinYValue;
        /// <summary>
        /// Preview copy of 10 points around the index given to Attach; it is moved and drawn only
        /// when m_UseEcho is set.
        /// </summary>
        private CTrendCurve m_Echo = new CTrendCurve(tvGraphicMode.gGDI);
        private bool m_UseEcho = false;

        /// <summary>
        /// Clamps the offset before applying it. Example: x range 0..100, largest x 90, grab x 50,
        /// pointer x 70 gives 90+70-50 = 110, which is out of range, so fX becomes 70-(110-100) =
        /// 60 and the largest point lands exactly on 100.
        /// </summary>
        private bool Move(CTrendCurve pCurve, Point point, bool persist)
        {
            CVariantValue<double> fX = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> fY = new CVariantValue<double>(TypeCode.Empty);
            CValueArray<double> _curveXArray = pCurve.GetCurveArray().GetXValues();
            CValueArray<double> _curveYArray = pCurve.GetCurveArray().GetYValues();
            CTrendScale _xScale = pCurve.GetXScale();
            CVariantValueRange _xValueRange = _xScale.GetRange().GetRange();
            CTrendScale _yScale = pCurve.GetYScale();
            CVariantValueRange _yValueRange = _yScale.GetRange().GetRange();

            pCurve.CalcCurveValue(point, ref fX, ref fY);
            double _maxXValue = 0;
            m_MaxXValue.GetValue(ref _maxXValue);
            CVariantValue<double> value = new CVariantValue<double>(_maxXValue) + fX - m_XValue;
            if (!_xValueRange.IsInRange(value))
            {
                fX -= value - _xValueRange.GetMax();
            }

            value = m_MinXValue + fX - m_XValue;
            if (!_xValueRange.IsInRange(value))
            {
                fX -= value - _xValueRange.GetMin();
            }

            value = m_MaxYValue + fY - m_YValue;
            if (!_yValueRange.IsInRange(value))
            {
                fY -= value - _yValueRange.GetMax();
            }

            value = m_MinYValue + fY - m_YValue;
            if (!_yValueRange.IsInRange(value))
            {
                fY -= value - _yValueRange.GetMin();
            }

            // With a shared x scale, any new x value becomes the grab x, so the x offset is zero
            // and the curve only moves vertically.
            if (!(m_XValue == fX) & _xScale.GetShared())
            {
                m_XValue = fX;
            }

            // The offset is always measured from the grab point taken at Attach, not from the
            // previous Move.
            pCurve.Move(fX - m_XValue, fY - m_YValue, persist);

            // -1 is passed where the point drag handler passes a point index, because here the
            // whole curve moves.
            CVariantValue<double> pointVal = new CVariantValue<double>(-1);
            CVariantDoubleData data = new CVariantDoubleData(12, m_XValue, m_YValue, fX, fY, pointVal);
            // Reports to the real curve even when pCurve is the echo copy.
            m_pCurve.CurveMoved(data);

            return (true);
        }                          

        internal CCurveDragHandler()
        {
            m_XValue = new CVariantValue<double>(TypeCode.Empty);
            m_YValue = new CVariantValue<double>(TypeCode.Empty);
            m_MaxXValue = new CVariantValue<double>(TypeCode.Empty);
            m_MaxYValue = new CVariantValue<double>(TypeCode.Empty);
            m_MinXValue = new CVariantValue<double>(TypeCode.Empty);
            m_MinYValue = new CVariantValue<double>(TypeCode.Empty);  
            m_UseEcho = false;
        }

        /// <summary>
        /// Selects echo mode; the min and max fields are filled by Attach.
        /// </summary>
        internal CCurveDragHandler(bool useEcho)
        {
            m_XValue = new CVariantValue<double>(TypeCode.Empty);
            m_YValue = new CVariantValue<double>(TypeCode.Empty);
            m_UseEcho = useEcho;
        }

        internal void Dispose()
        {
            Detach();
        }

        /// <summary>
        /// Draws only in echo mode, refreshing the copy first so the last Move is shown.
        /// </summary>
        internal override void Draw(CTrendGraphics pdc)
        {
            if (!m_UseEcho)
            {
                return;
            }

            m_Echo.Update();
            m_Echo.Draw(pdc, null);
        }

        /// <summary>
        /// Without an echo the real curve was shifted by Move, so a zero offset puts it back; in
        /// echo mode only the copy moved. m_pCurve is cleared before the base Detach runs.
        /// </summary>
        internal override bool Cancel()
        {
            if (!m_UseEcho)
            {
                CVariantValue<double> x = new CVariantValue<double>(0.0);
                CVariantValue<double> y = new CVariantValue<double>(0.0);
                m_pCurve.Move(x, y, false);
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
            // The grab point in curve units; every later Move measures its offset from it.
            m_pCurve.CalcCurveValue(point, ref m_XValue, ref m_YValue);

            CValueArray<double> _xValueArray = pCurve.GetCurveArray().GetXValues();
            CValueArray<double> _yValueArray = pCurve.GetCurveArray().GetYValues();

            // The data extremes are taken once here and used by every Move to clamp the offset.
            _xValueArray.GetMaxValue(ref m_MaxXValue);
            _xValueArray.GetMinValue(ref m_MinXValue);
            _yValueArray.GetMaxValue(ref m_MaxYValue);
            _yValueArray.GetMinValue(ref m_MinYValue);

            if (m_UseEcho)
            {
                m_Echo.Create(m_pCurve);
                // Copies 10 points, starting 5 before the index in data, into the echo.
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

            // Only this call passes persist as true, so the drag takes lasting effect when the
            // mouse is released.
            Move(m_pCurve, point, true);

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
