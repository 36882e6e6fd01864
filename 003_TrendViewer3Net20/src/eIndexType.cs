namespace TrendViewer3.Net20
{
    /// <summary>Class ids of the priority lists</summary>
    internal static class eIndexType
    {
        internal const short idtCurve = (short)CTrendObiator.eClassId.cidCurve;
    }
}
