/*
 * Base for scale labels, where each instance is one label and also a list of child labels that
 * subclasses paint in DrawText. A label keeps its text, a rectangle measured from the style font,
 * and its scale bounds. The border checks push a label centered on Left back inside those bounds.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    /// <summary>Represents all labels.</summary>
    internal abstract class CTicksText : List<CTicksText>
    {
        /// <summary>
        /// Gap, in drawing units, that CTextModulo keeps between neighboring labels.
        /// </summary>
        internal const int TextMargin = 2;

        private string m_Text = string.Empty;
        private int m_TextHeight;
        private CRectEx m_Rect = new CRectEx();
        private CRectEx m_ScaleRect = new CRectEx();

        internal CTicksText() : base(10) { }

        internal abstract void DrawText(CTrendGraphics pdc, int HTextAlign, bool isRotated, bool isMirrored, bool isHorizontal, bool isSideShifted, ref CTrendStyle style, Color foreColor);

        internal string GetText() { return this.m_Text; }
        internal void SetText(string value) { this.m_Text = value; }
        internal CRectEx GetTextRect() { return this.m_Rect.Clone(); }
        /// <summary>
        /// Sets the rectangle's top-left to (x, y) and its size to the measured text size, each
        /// rounded half away from zero by RoundUp. Example: 37.4 by 13.6 at (100, 20) gives Right
        /// 137, Bottom 34 and text height 14.
        /// </summary>
        internal void SetTextRect(CTrendGraphics pdc, int x, int y, ref CTrendStyle style)
        {
            string str = this.GetText();

            Font lf = style.GetLogFont();
            if (lf == null)
                lf = new Font("Arial", (float)11.0);
            SizeF szF=pdc.MeasureString(str, lf);
            MathMethods mm = new MathMethods();
            this.m_Rect.Top = y;
            this.m_Rect.Left = x;
            this.m_Rect.Bottom = y + mm.RoundUp(szF.Height);
            this.m_Rect.Right = x + mm.RoundUp(szF.Width);
            this.m_TextHeight = mm.RoundUp(szF.Height);
        }
        internal int GetTextHeight() { return this.m_TextHeight; }
        internal CRectEx GetScaleRect() { return this.m_ScaleRect.Clone(); }
        internal void SetScaleRect(CRectEx value) { this.m_ScaleRect = value; }
        /// <summary>
        /// Treats Left as the label's center. For mirrored or non-left labels it checks the right
        /// half against the scale's right edge, otherwise the left half against its left edge, and
        /// shifts both edges by the overshoot. Example: Left 190, Width 30 and scale Right 200 give
        /// 205, so Left becomes 185.
        /// </summary>
        internal CRectEx CheckVBorder(CRectEx textRect, bool isMirrored, bool isLeft)
        {
            CRectEx r = textRect;

            int diff = 0;
            if ((isMirrored) | (isLeft == false))
            {
                if ((r.Left + (int)Math.Round((decimal)(r.Width / 2), MidpointRounding.AwayFromZero)) > this.m_ScaleRect.Right)
                {
                    diff = this.m_ScaleRect.Right - (r.Left + (int)Math.Round((decimal)(r.Width / 2), MidpointRounding.AwayFromZero));
                }
            }
            else
            {
                if ((r.Left - (int)Math.Round((decimal)(r.Width / 2), MidpointRounding.AwayFromZero)) < this.m_ScaleRect.Left)
                {
                    diff = this.m_ScaleRect.Left - (r.Left - (int)Math.Round((decimal)(r.Width / 2), MidpointRounding.AwayFromZero));
                }
            }
            r.Left += diff;
            r.Right += diff;
            return r;
        }
        /// <summary>
        /// Same test for labels turned sideways, using Height as the extent along the axis.
        /// Rectangle is a struct, so the shifted copy is returned and the caller's value is left
        /// unchanged.
        /// </summary>
        internal Rectangle CheckHBorder(Rectangle textRect, CRectEx scaleRect, bool isMirrored, bool isLeft)
        {
            Rectangle r = textRect;

            int diff = 0;
            if ((isMirrored) | (isLeft == false))
            {
                if ((r.Left + (int)Math.Round((decimal)(r.Height / 2), MidpointRounding.AwayFromZero)) > scaleRect.Right)
                {
                    diff = scaleRect.Right - (r.Left + (int)Math.Round((decimal)(r.Height / 2), MidpointRounding.AwayFromZero));
                }
            }
            else
            {
                if ((r.Left - (int)Math.Round((decimal)(r.Height / 2), MidpointRounding.AwayFromZero)) < this.m_ScaleRect.Left)
                {
                    diff = scaleRect.Left - (r.Left - (int)Math.Round((decimal)(r.Height / 2), MidpointRounding.AwayFromZero));
                }
            }
            r.Width += diff;
            r.X += diff;
            return r;
        }

        /// <summary>
        /// Returns the larger of the seed and every child's text width, and returns the seed
        /// unchanged when there are no children. Example: seed 0 and widths 40, 55, 30 give 55.
        /// </summary>
        internal int GetMaxTextWidth(int maxWidth)
        {
            int pos;
            for (pos = 0; pos < this.Count; pos++)
            {
                CTicksText txt = this[pos];
                CRectEx r = txt.GetTextRect();
                if (r.Width > maxWidth)
                {
                    maxWidth = r.Width;
                }
            }
            return maxWidth;
        }
    }
}
