/*
 * Value type that bundles five format strings, for the range value, main grid, scale text, legend
 * text and tooltip text, each copied in by the constructor.
 */
namespace TrendViewer3.Net20
{
    struct s_FormatInfo
    {
        internal s_FormatInfo(string sRangeValue, string sMainGrid, string sScaleTxt, string sLegendTxt, string sTooltipTxt)
        {
            rangeValue = (string)sRangeValue;
            mainGrid = (string)sMainGrid;
            scaleTxt = (string)sScaleTxt;
            legendTxt = (string)sLegendTxt;
            tooltipTxt = (string)sTooltipTxt;
        }

        internal string rangeValue;
        internal string mainGrid;
        internal string scaleTxt;
        internal string legendTxt;
        internal string tooltipTxt;
        
        /// <summary>
        /// Returns the constant 20 whatever the strings contain.
        /// </summary>
        public int GetSizeOf()
        {
            return 20;
        }
    }
}
