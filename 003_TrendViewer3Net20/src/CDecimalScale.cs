/*
 * Base for the decimal scales. Each override here does nothing, and text formatting returns an
 * empty string, so the derived angle and linear scales supply the working behavior.
 */
using LANTAVIA.Libraries.TrendLib;
using System.Windows;

namespace TrendViewer3.Net20
{
    internal class CDecimalScale : CScaleFormatter
    {
        internal CDecimalScale()
            : base()
        {
        }

        protected internal override void InitRaster(CRectEx rcBound, CScaleRange range, CScaleData scaleData, CScalePosition position)
        { }
        protected internal override void SetTextFormat(CScaleRange range, CTrendStyle trendStyle)
        { }

        protected internal override string GetFormattetText(double value, string formatString)
        {
            return string.Empty;
        }
    }
}
