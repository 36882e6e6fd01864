/*
 * Declares the callbacks the viewer uses to raise its events. They cover a refresh and
 * cursor-placement hook, notices that scales or curves changed, moved or changed range, hooks
 * before and after curves are drawn, and requests for tick label text.
 */
using System;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using LANTAVIA.Libraries.Core.Generic;
using System.Runtime.InteropServices;
using System.Drawing;

namespace TrendViewer3.Net20 {
    /// <summary>
    /// Events können nur von Interfaces verschickt werden die in C++ nicht mit Reference
    /// argumenten arbeiten
    /// </summary>
    [ComVisible(true)]
    internal interface IFireEvent {

        #region Delegates
        void RefreshTrendViewer();

        void SetCursorPos(Point point);
        #endregion

        #region Changed events
        void FireXScaleChanged(ref CTrendScale pScale);
        void FireYScaleChanged(ref CTrendScale pScale);
        void FireCurveChanged(ref CTrendCurve pCurve);
        #endregion

        #region ViewerStyle events
        /// <summary>
        /// The ruler change carries both the legend view and the curve; the crosshair change
        /// carries only the legend view.
        /// </summary>
        void FireRulerPosChanged(ref CLegendView pLegend, ref CTrendCurve pCurve);
        void FireCrosshairPosChanged(ref CLegendView pLegend);
        void FireXScalePosChanged(ref CTrendScale pScale);
        void FireYScalePosChanged(ref CTrendScale pScale);
        void FireXScActualRangeChanged(ref CTrendScale pScale, CVariantValue<double> min, CVariantValue<double> max);
        void FireXScActualRangeChanging(ref CTrendScale pScale, CVariantValue<double> min, CVariantValue<double> max);
        void FireYScActualRangeChanged(ref CTrendScale pScale, CVariantValue<double> min, CVariantValue<double> max);
        void FireYScActualRangeChanging(ref CTrendScale pScale, CVariantValue<double> min, CVariantValue<double> max);
        /// <summary>
        /// Passes the curve with its previous and current X and Y values plus movePoint, each
        /// wrapped in CVariantValue&lt;double&gt;.
        /// </summary>
        void FireCurveMoved(ref CTrendCurve pCurve, CVariantValue<double> oldX, CVariantValue<double> oldY, CVariantValue<double> actualX, CVariantValue<double> actualY, CVariantValue<double> movePoint);
        void FireCurveAuxChanged(ref CTrendCurve pCurve);
        /// <summary>
        /// Drawing hooks receive the graphics object and the drawing area as left, top, width and
        /// height in integers.
        /// </summary>
        void FirePreDrawCurves(CTrendGraphics trendDC, Int32 left, Int32 top, Int32 width, Int32 height);
        void FirePostDrawCurves(CTrendGraphics trendDC, Int32 left, Int32 top, Int32 width, Int32 height);
        void FirePreDrawCurve(CTrendGraphics hDC, CTrendCurve pCurve, Int32 left, Int32 top, Int32 width, Int32 height);
        void FirePostDrawCurve(CTrendGraphics hDC, CTrendCurve pCurve, Int32 left, Int32 top, Int32 width, Int32 height);
        /// <summary>
        /// strText is passed by ref so the implementer can hand back a different text for the tick
        /// at pos.
        /// </summary>
        void FireXScaleTickText(CTrendScale pScale, Int32 pos, ref String strText);
        void FireYScaleTickText(CTrendScale pScale, Int32 pos, ref string strText);
        void FireCurveYScaleChanged(ref CTrendCurve pCurve);
        #endregion
    }
}
