namespace TrendViewer3.Net20 {
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;

    using LANTAVIA.Libraries.TrendLib.MfcLib;
    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.Core.Generic;

    //============================================================================
    // CScaleScrollHandler - Class definition
    //============================================================================
    internal class CScaleScrollHandler : CScaleHandler {
        private const uint cReleaseKey = 4; //  MK_RBUTTON
        protected internal CScaleProjection m_pProjection;
        protected internal CVariantValue<double> m_Value = new CVariantValue<double>(TypeCode.Empty);
        protected internal CVariantValue<double> m_TempValue = new CVariantValue<double>(TypeCode.Empty);
        protected internal CVariantValueRange m_CurRange = new CVariantValueRange();

        internal CScaleScrollHandler() : base() {
            m_pProjection = null;
        }

        internal void Dispose() {
            Detach();
        }

        private void Detach() {
            m_pProjection = null;
            //  do NOT release m_pScale, m_Cur on MouseUp
            base.Detach();
        }

        private bool CalcProjAndValue(uint keyState, Point point, CVariantValueRange range, ref CVariantValue<double> value) {
            //  prevent invalid loads
            if (m_pProjection == null) {
                return false;
            }

            //  prepair vars for value calculation
            bool mirrored = m_pScale.GetMirrored();
            CScaleRegion region = m_pScale.GetRegion();
            bool vh = region.GetRotated() & region.GetVertical();
            bool lb = m_MouseHandler.IsLButton(keyState);
            CRectEx rect = m_Rect.Clone();
            Point pixel;
            if ((lb & !vh) | (!lb & vh)) {
                rect.Left = point.X;
                rect.Bottom = point.Y;
                pixel = new Point(m_Rect.Left, m_Rect.Bottom);
            }
            else {
                rect.Right = point.X;
                rect.Top = point.Y;
                pixel = new Point(m_Rect.Right, m_Rect.Top);
            }

            //  calcualte projection via prepared rect and range
            if (!m_pProjection.CalcProjection(rect, range)) {
                return false;
            }

            //  get calculated value via initial "clicked" pixel
            value = m_pProjection.PixelToValue(pixel);
            return true;
        }

        protected internal virtual void BothButton() {
            m_CurCursor = enumMouseCursor.mcScaleB;
        }
        protected internal virtual void LeftButton() {
            m_CurCursor = enumMouseCursor.mcScaleL;
        }
        protected internal virtual void RightButton() {
            m_CurCursor = enumMouseCursor.mcScaleR;
        }

        internal static bool IsAttachKey(uint keyState) {
            return true;  //  Empty click attach
        }
        internal static bool IsReleaseKey(uint keyState) {
            return (keyState & cReleaseKey) > 1;  //  VK_RBUTTON
        }

        internal override enumMouseCursor GetCurCursor(enumMouseCursor cursor) {
            return m_CurCursor;
        }

        internal override uint GetDefReleaseKey() {
            return cReleaseKey;
        }
        internal override bool Attach(Point point, ref CTrendScale pScale, uint releaseKey) {
            //  sanity
            if ((m_pScale != null) | !pScale.GetInteractive()) {
                return false;
            }

            //  prepair variables
            //1 attach point
            m_pScale = pScale;
            CScalePosition index = pScale.GetPosition();
            //2 projection
            CScaleRegion region = pScale.GetRegion();
            m_pProjection = pScale.CreateProjection(region.GetScaleRect());
            m_Rect = region.GetScaleRect();
            //3 backup values values
            m_Value = m_pProjection.PixelToValue(point);
            m_TempValue = m_Value;
            //4 backup ranges to compensate mouse i/o
            m_CurRange = m_pScale.GetCurRange();
            //5 set our release key as current
            m_MouseHandler.SetRelease(releaseKey);
            return false;
        }

        internal override bool Detach(uint keyState, Point point) {
            if (CMouseHandler.IsMouseKey(keyState)) {
                return false;
            }

            if (m_pScale != null) {
                m_pScale.ScCurRangeChanged(m_CurRange);
            }
            Detach();
            return true;
        }

        internal override bool Move(uint keyState, Point point, CRectEx rect) {
            //  sanity
            if ((m_pProjection == null) | (m_pScale == null) | (m_MouseHandler == null) | (keyState == 0)) {
                return false;
            }
            //  NOTE - we don't want to apply transient changes
            if (!m_MouseHandler.IsReleased(keyState) | m_pScale.GetBinary()) {
                return false;
            }

            //  keep our cursor oriented to AXIS (CUR has no meaning here)
            CVariantValueRange range = m_pScale.GetCurRange().Clone();

            //  compensate cursor out of range
            double minRaw = 0.0;
            range.GetMinRaw().GetConvertValue(ref minRaw);
            double maxRaw = 0.0;
            range.GetMaxRaw().GetConvertValue(ref maxRaw);
            double tempValue = 0.0;
            m_TempValue.GetConvertValue(ref tempValue);
            if (tempValue < minRaw || tempValue > maxRaw) {
                return false;
            }

            //  calculate new values
            CVariantValue<double> value = null;
            bool button = m_MouseHandler.IsMButton(keyState) | m_MouseHandler.IsLRButton(keyState) | m_pScale.GetRangeMoveOnly();
            // MK_MBUTTON, MK_LBUTTON|MK_RBUTTON
            if (button) {
                BothButton();
                value = m_pProjection.PixelToValue(point);

                CVariantValue<double> variable = range.GetMax();
                double max = 0.0;
                variable.GetConvertValue(ref max);
                variable = range.GetMin();
                double min = 0.0;
                variable.GetConvertValue(ref min);
                double val = 0.0;
                m_Value.GetConvertValue(ref val);
                double pos = 0.0;
                value.GetConvertValue(ref pos);
                double delta = val - pos; //  + may be overlapped, we don't care

                //  don't allow scroll to go overrange (either overlap beyound scale area)
                CScaleRange scaleRange = m_pScale.GetRange();
                variable = scaleRange.GetMax();
                double scaleMax = 0.0;
                variable.GetConvertValue(ref scaleMax);
                variable = scaleRange.GetMin();
                double scaleMin = 0.0;
                variable.GetConvertValue(ref scaleMin);
                if ((max + delta) > scaleMax) {
                    delta = scaleMax - max;
                }
                else if ((min + delta) < scaleMin) {
                    delta = scaleMin - min;
                }

                CVariantValue<double> deltaValue = new CVariantValue<double>(delta);
                range.Move(deltaValue);

                m_Value = value;
            }
            // MK_LBUTTON | MK_RBUTTON        
            else {
                CScaleRegion pRegion = m_pScale.GetRegion();
                bool vh = pRegion.GetRotated();
                bool mirrored = m_pScale.GetMirrored();
                bool lb = m_MouseHandler.IsLButton(keyState);
                bool rb = m_MouseHandler.IsRButton(keyState);

                //  regular scale, min change
                if ((lb & !mirrored) | (rb & mirrored)) {
                    if (mirrored) {
                        RightButton();
                    }
                    else {
                        LeftButton();
                    }

                    //  set min point to range to prevent overlap in min and avoid delta
                    range.SetMinRaw(m_Value);

                    //  calcualte projection via min-point and rect
                    if (!CalcProjAndValue(keyState, point, range, ref value)) {
                        return false;
                    }

                    //  set resulting MIN value for moving max point
                    range.SetMinRaw(value);

                } // regular scale, max change
                else if ((rb & !mirrored) | (lb & mirrored)) {
                    if (mirrored) {
                        LeftButton();
                    }
                    else {
                        RightButton();
                    }

                    //  set max point to range to prevent overlap in max and avoid delta
                    range.SetMaxRaw(m_Value);

                    //  calcualte projection via max-point and rect
                    if (!CalcProjAndValue(keyState, point, range, ref value)) {
                        return false;
                    }

                    //  set resulting MAX value for moving min point
                    range.SetMaxRaw(value);
                }
            }

            //  out new range
            m_pScale.SetCurRange(range);
            m_pScale.ScCurRangeChanging(m_CurRange);
            return true;
        }

    } // CScaleScrollHandler
} // namespace
