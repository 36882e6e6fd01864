namespace TrendViewer3.Net20
{
    /// <summary>Results of the curve hit test that count as a hit, starting with the curve's ruler position</summary>
    internal enum enumHitTestCurveState
    {
        cpOnCurvePos = CTrendCurve.eCurveHit.chLegend
    }
}
