namespace TrendViewer3.Net20
{
    /// <summary>Defines constants for the scale formatting process.</summary>
    internal sealed class DefineConstantsScaleFormatter
    {
        internal const double Log10Sub = 0.15;
    }
}
