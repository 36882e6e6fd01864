/*
 * Holds one tick label's text and scale bounds, and measures its text rectangle at (x, y) from the
 * style font, falling back to Arial when the style has none.
 */
using System.Drawing;

using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    /// <summary>Used to display non-modulo ticks on linear time area.</summary>
    internal class CTextClassic : CTicksText
    {
        internal CTextClassic() : base() { }
        internal CTextClassic(CTrendGraphics pdc, CRectEx rcBound, int x, int y, ref CTrendStyle style, string text)
            : base()
        {
            // Text must be set before SetTextRect, because that call measures the stored text.
            this.SetText(text);
            this.SetScaleRect(rcBound);
            this.SetTextRect(pdc, x, y, ref style);
        }

        internal override void DrawText(CTrendGraphics pdc, int HTextAlign, bool isRotated, bool isMirrored, bool isHorizontal, bool isSideShifted, ref CTrendStyle style, Color foreColor)
        {
        }
    }
}
