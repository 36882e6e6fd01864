/*
 * Lays out a classic trend view. The scales are placed first, inside the area the legend left
 * free. The curves then fill the inner rectangle that remains between the scale columns and rows.
 * Scale and button regions are handed on to the scale list and the button lists. A changed font
 * size is pushed to every scale, and the edited curve region is stored back at the end.
 */
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
    internal class CClassicWindow : CRegionizer
    {
        internal CClassicWindow(CRectEx curveRect, CRegionData regionData) : base((short)enumCurveViewTypes.cvt_Classic, curveRect, regionData)
        {
        }

        internal override void CalcCurveScale(ref CRectEx scaleCurveRegion, CBitmask groupMask, CTrendCurveList curveList, CTrendScaleList scaleList, CButtonList pButtonList)
        {

            CRegionData regionData = this.GetRegionData();
            CCurveRegion curveRegion = this.GetCurveRegion();
            // The font size is read before the scale regionizer runs, because that call may
            // recalculate it; only a real change triggers SetFontSize on the scales.
            int oldFontSize = regionData.GetFontSize();

            // These are the curve region's bounds from before this layout pass, captured before
            // curveRegion is overwritten with the new inner rectangle below.
            CRectEx oldCurveRect = new CRectEx(curveRegion.Left, curveRegion.Top, curveRegion.Right, curveRegion.Bottom);
            CScaleRegionizer scaleRegionizer = this.GetScaleRegionizer();
            CLegendRegion legendRect = GetLegendRegion();
            CScaleRegions scaleRegions = this.GetScaleRegions();
            CButtonRegions FMButtonRegions = this.GetFMButtonRegions();
            CButtonRegions scaleButtonRegions = this.GetScaleButtonRegions();
            CButtonRegions sizeButtonRegions = this.GetSizeButtonRegions();
            // scaleCurveRegion arrives as the trend rectangle already shrunk by the legend, and it
            // is passed by ref so the regionizer can adjust it. The region collections are the
            // base class's own fields, so they are filled in place.
            scaleRegionizer.Calculate(legendRect, ref scaleCurveRegion, scaleList, ref regionData, ref scaleRegions, ref FMButtonRegions, ref scaleButtonRegions, ref sizeButtonRegions);

            CRectEx trendRect = new CRectEx(this.GetTrendRegion());
            scaleList.SetRegions(scaleRegions, trendRect, oldCurveRect);

            CTrendButtonList fmButtonTclList = pButtonList.GetFMButtonList();
            fmButtonTclList.SetButtonRegion(this.GetFMButtonRegions());
            CTrendButtonList scaleButtonTclList = pButtonList.GetScaleButtonList();
            scaleButtonTclList.SetButtonRegion(this.GetScaleButtonRegions());
            CTrendButtonList sizeButtonTclList = pButtonList.GetSizeButtonList();
            sizeButtonTclList.SetButtonRegion(this.GetSizeButtonRegions());


            int newFontSize = regionData.GetFontSize();
            if (oldFontSize != newFontSize)
                scaleList.SetFontSize(newFontSize);


            // Only the scales selected by groupMask are handed to the curve regionizer, so the
            // curves are fitted to that scale group alone.
            CTrendScaleList circleScaleList = new CTrendScaleList();
            scaleList.GetInnerScaleList(groupMask, ref circleScaleList);

            CCurveRegionizer pCurveRegionizer = this.GetCurveRegionizer();
            // The curves take exactly the rectangle left inside the scales, which the scale
            // regionizer worked out in the call above.
            curveRegion.CopyRect(scaleRegionizer.GetInnerRect());
            CRectEx pCurveRect = new CRectEx(curveRegion.Location, curveRegion.Size);

            CCurveRegions curveRegions = this.GetCurveRegions();
            pCurveRegionizer.Calculate(legendRect, ref pCurveRect, curveList, circleScaleList, ref regionData, ref curveRegions);
            this.SetCurveRegions(curveRegions);
            curveList.SetRegions(this.GetCurveRegions());
            curveRegion.CopyRect(pCurveRect);   // moved past a left or top legend like the curves
            this.SetCurveRegion(curveRegion);
        }
    }
}
