/*
 * Lays out a fixed-window trend view, working in the opposite order from the classic view. The
 * curves are placed first in the fixed curve window. The scale margin factors are then derived
 * from the scale list, and the scales are fitted around that fixed window. Finally the scale and
 * button regions are passed on, the curve region is stored back, and a font size changed by the
 * scale layout is pushed to the scales.
 */
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
    internal class CFixWindow : CRegionizer
    {
        internal CFixWindow(CRectEx curveRect, CRegionData regionData)
            : base((short)enumCurveViewTypes.cvt_FixWindow, curveRect, regionData)
        {
        }

        internal override void CalcCurveScale(ref CRectEx scaleCurveRegion, CBitmask groupMask, CTrendCurveList curveList, CTrendScaleList scaleList, CButtonList pButtonList)
        {
            CRegionData regionData = this.GetRegionData();
            CCurveRegion curveRegion = this.GetCurveRegion();

            CTrendScaleList circleScaleList = new CTrendScaleList();
            scaleList.GetInnerScaleList(groupMask, ref circleScaleList);


            CCurveRegionizer pCurveRegionizer = this.GetCurveRegionizer();

            // Layout starts from the fixed curve window set through SetCurveRect, not from space
            // left over by the scales.
            curveRegion.CopyRect(this.GetCurveRect());
            CCurveRegions curveRegions = this.GetCurveRegions();

            CRectEx curveRect = new CRectEx(curveRegion.Location, curveRegion.Size);
            pCurveRegionizer.Calculate(this.GetLegendRegion(), ref curveRect, curveList, circleScaleList, ref regionData, ref curveRegions);
            this.SetCurveRegions(curveRegions);
            curveList.SetRegions(this.GetCurveRegions());

            // The font size is read after the curve layout, so only a change made by the scale
            // regionizer below leads to SetFontSize.
            int oldFontSize = regionData.GetFontSize();
            // This has to run before the scale layout, because
            // CFixWindowScaleRegionizer.CalculateInnerScale reads the margin factor it writes.
            this.CalcScaleMargin(scaleList);


            CScaleRegionizer scaleRegionizer = this.GetScaleRegionizer();
            // The inner rectangle is pinned to the fixed window, so the scale regionizer measures
            // the free space on each side from that window.
            scaleRegionizer.SetInnerRect(this.GetCurveRect());
            CScaleRegions scaleRegions = this.GetScaleRegions();

            CButtonRegions fmButtonRegions = this.GetFMButtonRegions();
            CButtonRegions scaleButtonRegions = this.GetScaleButtonRegions();
            CButtonRegions sizeButtonRegions = this.GetSizeButtonRegions();
            scaleRegionizer.Calculate(this.GetLegendRegion(), ref scaleCurveRegion, scaleList, ref regionData, ref scaleRegions, ref fmButtonRegions, ref scaleButtonRegions, ref sizeButtonRegions);

            // The curve region's bounds are passed to SetRegions together with the scale regions
            // and the trend region.
            CRectEx curveRec1t = new CRectEx(curveRegion.Left, curveRegion.Top, curveRegion.Right, curveRegion.Bottom);
            scaleList.SetRegions(this.GetScaleRegions(), this.GetTrendRegion(), curveRec1t);

            CTrendButtonList fmButtonTclList = pButtonList.GetFMButtonList();
            fmButtonTclList.SetButtonRegion(this.GetFMButtonRegions());
            CTrendButtonList scaleButtonTclList = pButtonList.GetScaleButtonList();
            scaleButtonTclList.SetButtonRegion(this.GetScaleButtonRegions());

            this.SetCurveRegion(curveRegion);
            int newFontSize = regionData.GetFontSize();

            if (oldFontSize != newFontSize)
                scaleList.SetFontSize(newFontSize);
        }
    }
}
