namespace TrendViewer3.Net20
{
    /// <summary>Which length of a curve array counts: sample count, size or bound</summary>
    internal enum enumCurveArrayDefines
    {
        cadSampleCount,
        cadSyncSize,
        cadBoundSyncCount
    }
}
