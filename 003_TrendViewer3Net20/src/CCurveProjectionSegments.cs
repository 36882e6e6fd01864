namespace TrendViewer3.Net20
{
    /// <summary>Hits of the curve projection: a hit on the curve line, taken with Ctrl or Shift</summary>
    internal class CCurveProjectionSegments
    {
        internal enum eHitPoint
        {
            hpNone = CCurveHitHandler.eCurveHit.chNone,
            hpCurve = CCurveHitHandler.eCurveHit.chCurveLine,
            hpCurveCtrl = CCurveHitHandler.eCurveHit.chCurvePoint,
            hpCurveShift = CCurveHitHandler.eCurveHit.chCurvePointLine
        }
    }
}
