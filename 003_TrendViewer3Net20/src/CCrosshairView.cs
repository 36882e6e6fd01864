/*
 * Draws a crosshair as one vertical and one horizontal line through the legend position m_Center,
 * and reads scale values at that point. Drawing is clipped to the given rectangle, and nothing is
 * drawn while the view is hidden or disabled. CreateLegendWnd gives no window, so the base class
 * legend-value setters and Update do nothing for this view. GetCurvePos hit-tests a curve at the
 * current position, briefly forcing the curve to be moveable for the test.
 */
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using System.Drawing;

namespace TrendViewer3.Net20
{
    public class CCrosshairView : CLegendView
    {

        private enumRulerStyle m_RulerType;
        private long m_HitPos;
        private CTrendCurve m_pHitCurve;

        /// <summary>
        /// The bool the scale returns is what GetScValue hands back as its in-range flag.
        /// </summary>
        protected internal bool GetValue(CTrendScale pScale, Point center, ref LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value)
        {
            return pScale.CalcScaleValue(center, ref value);
        }
        /// <summary>
        /// Both lines span the whole rect. For example, with rect (10,20)-(110,80) and center
        /// (50,40), the vertical line runs at x=50 from y=20 to 80 and the horizontal one at y=40
        /// from x=10 to 110. trendRect is not used here.
        /// </summary>
        protected internal void DrawCrosshair(CTrendGraphics pdc, Point center, 	CRectEx rect, CRectEx trendRect)
        {
            Region rgnOld = new Region();
            CRectEx rc = new CRectEx();
            Pen pPen;
            if (!GetVisible() || !GetEnabled())
            {
                return;
            }
            // The old clip is kept so it can be put back at the end; without that, later drawing
            // on pdc would stay clipped to this rect.
            rgnOld = pdc.Clip;
            rc = (CRectEx)rect.Clone();
            // The clip is widened by one pixel on each side so the line ends lying on the rect
            // border are still painted.
            rc.Inflate(1, 1);
            Region rgn = new Region(rc.CloneAsRectangle());
            pdc.Clip = rgn;
            pPen = m_LineStyle.GetPen();
            // The crosshair is always drawn one pixel wide, whatever width the line style holds;
            // the base Create sets that width to LINE_WIDTH.
            pPen.Width = 1;
            pdc.DrawLine(pPen, center.X, rect.Top, center.X, rect.Bottom);
            pdc.DrawLine(pPen, rect.Left, center.Y, rect.Right, center.Y);
            pdc.Clip = rgnOld;
        }

        protected internal override CLegendWindow CreateLegendWnd()
        {
            // With no window, SetLegXValue, SetLegYValue and SetLegSValue in the base do nothing,
            // and Update returns at once.
            return null;
        }

        protected internal override bool UpdateValues()
        {
            // False means the base Update never asks a legend window to refresh its values.
            return false;
        }

        internal CCrosshairView(int classId) : base(classId)
        {
			m_pHitCurve = null;
			// -1 stands for no hit position.
			m_HitPos = -1;
        }

        internal override short GetType()
        {
            // SetLastPos checks for this value to raise crosshairPosChanged instead of
            // rulerPosChanged.
            return (int)lvType.lvCrosshair;
        }

        internal override void Draw(CTrendGraphics pdc, 
					CRectEx rect, CRectEx trendRect)
        {

            DrawCrosshair(pdc, m_Center, rect, trendRect);
        }

        internal LANTAVIA.Libraries.Core.Generic.CVariantValue<double> GetScValue(CTrendScale pScale, ref bool bInRange)
        {
            // The single-point overload uses index 0.
            return GetScValue(pScale, ref bInRange, 0);
        }

        public override LANTAVIA.Libraries.Core.Generic.CVariantValue<double> GetScValue(CTrendScale pScale, ref bool bInRange, int index)
        {

            // The result starts as an Empty-typed value; if the scale cannot place m_Center, it is
            // returned as it came back, with bInRange false. The index is ignored.
            CVariantValue<double> val = new CVariantValue<double>((object)System.TypeCode.Empty);
            bInRange = GetValue(pScale, m_Center, ref val);
            pScale.GetRange();

            return (val);
        }

        public override bool GetCurveValue(CTrendCurve pCurve, CVariantValue<double> value, int index)
        {
            return false;
        }

        public override void SetCurveValue(CTrendCurve pCurve, CVariantValue<double> value, int index)
        {
            // Only index 0 leads to a refresh; the value and curve are not stored here.
            if (index != 0)
            {
                return;
            }
            Refresh();
        }

        public override int GetCurvePos(CTrendCurve pCurve)
        {
            // The base GetPosition returns m_Center for any index.
            Point point = GetPosition(-1);
            int pIndex = -1, pComponent = 0;
            bool pbHit = false;
            uint moveMask = 0;
            short curveMove;

            curveMove = pCurve.GetMoveable();
            // The curve's own moveable setting is saved and restored around the test so the curve
            // keeps its setting afterwards.
            pCurve.SetMoveable(1);
            // Only a HitTest result of 2 keeps the found index; any other result gives -1. For
            // example, a result of 2 with pIndex 17 returns 17, and a result of 1 returns -1.
            if (pCurve.HitTest(point, ref pIndex, ref pComponent, ref pbHit, moveMask) != 2)
            {
                pIndex = -1;
            }
            pCurve.SetMoveable(curveMove);
            return pIndex;

        }

    }
}
