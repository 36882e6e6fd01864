namespace TrendViewer3.Net20
{
    /// <summary>Class ids of the obiator lists and of the obiators that have no id of their own</summary>
    internal static class enumObiatorClasses
    {
        internal const int CURVE_LIST = (int)CTrendObiator.eClassId.cidCurve;
        internal const int AUX_LINE = (int)CTrendObiator.eClassId.cidButton + 1;
    }
}
