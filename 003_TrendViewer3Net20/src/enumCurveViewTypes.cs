namespace TrendViewer3.Net20
{
    /// <summary>Types of the curve view, the same values as CScaleRegionizer.rTypes</summary>
    internal enum enumCurveViewTypes
    {
        cvt_Classic = CScaleRegionizer.rTypes.rClassic,
        cvt_FixWindow = CScaleRegionizer.rTypes.rFixWindow
    }
}
