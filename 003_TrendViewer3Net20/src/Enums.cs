/*
 * Gives the scale range event ids of CTrendObiator short constants: a changing and a changed event
 * for each of the X and Y scales.
 */
namespace TrendViewer3.Net20
{
    /// <summary>Event ids of the scale range events</summary>
    internal static class Enums
    {
        internal static class eFSType
        {
            /// <summary>
            /// Each cast is a constant conversion, so an id that does not fit in a short fails to
            /// compile.
            /// </summary>
            internal const short XScaleCurrentRangeChanged = (short)CTrendObiator.eEventId.xScActualRangeChanged;
            internal const short XScaleCurrentRangeChanging = (short)CTrendObiator.eEventId.xScActualRangeChanging;
            internal const short YScaleCurrentRangeChanged = (short)CTrendObiator.eEventId.yScActualRangeChanged;
            internal const short YScaleCurrentRangeChanging = (short)CTrendObiator.eEventId.yScActualRangeChanging;
        }
    }
}
