/*
 * Draws the child tick labels of a linear scale and thins them so neighbors do not overlap.
 * DrawText always paints child 0, then GetModulizer picks a step from the 1, 2, 5, 10, 20 series,
 * and only children whose index is a multiple of that step are painted. GetTransTextRect centers
 * each stored rectangle on its X. In horizontal mode, TransformHTextRect first turns the graphics
 * by 90 degrees, and state is saved and restored around every label.
 */
using System;
using System.Drawing;
using System.Linq;

using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    /// <summary>Represents all labels on the linear time scale.</summary>
    internal class CTextModulo:CTicksText
    {
        /// <summary>
        /// Walks the labels from startTick by the current step and tracks the far edge x of the
        /// last accepted one. A label within TextMargin of x grows the step and restarts the walk
        /// from startTick and startX. The loop ends once startTick plus the step passes Count, so a
        /// step is always returned.
        /// </summary>
        private int GetModulizer(int startX, int startTick, bool isSideShifted, bool isMirrored, bool isHorizontal)
        {
            int x = startX;
            int i = 1;
            int iBase = 1;
            int exp = 0;
            int iTick = startTick;
            Rectangle transTextRect = new Rectangle();
            while (iTick < this.Count)
            {
                CRectEx rect = this[iTick].GetTextRect().Clone();
                this.GetTransTextRect(ref transTextRect, isSideShifted, rect);
                int compare = 0;
                bool inc = false;
                if (isHorizontal)
                {
                    transTextRect.Width = transTextRect.Height;
                }
                if (isMirrored)
                {
                    // On mirrored scales labels run right to left, so a clash is a right edge that
                    // comes within TextMargin of the previous left edge.
                    if (transTextRect.Right >= (x - CTicksText.TextMargin))
                    {
                        inc = true;
                    }
                    compare = transTextRect.Left;
                }
                else
                {
                    // Example: with a previous right edge of 120 and TextMargin 2, a left edge of
                    // 122 clashes, while 123 is accepted and moves x to that label's right edge.
                    if (transTextRect.Left <= (x + CTicksText.TextMargin))
                    {
                        inc = true;
                    }
                    compare = transTextRect.Right;
                }
                if (inc == true)
                {
                    // After the restart, iTick += i lands on startTick plus the new step, so the
                    // label at startTick is only tested on the first pass.
                    i = this.GetNextMod(ref iBase, ref exp);
                    x = startX;
                    iTick = startTick;
                }
                else
                {
                    x = compare;
                }
                iTick += i;
            }
            return i;
        }
        private int GetNextMod(ref int iBase, ref int exP)
        {
            // Starting from iBase 1 and exP 0, successive calls return 2, 5, 10, 20, 50, 100, and
            // both values persist between calls through the ref parameters.
            if (iBase == 1)
            {
                iBase = 2;
            }
            else if (iBase == 2)
            {
                iBase = 5;
            }
            else
            {
                iBase = 1;
                exP = exP + 1;
            }
            return (int)(((double)iBase) * Math.Pow(10.0, (double)exP));
        }
        private void GetTransTextRect(ref Rectangle displayRect, bool isSideShifted, CRectEx rect)
        {
            // Centers the label on its stored X and lifts it by one. Example: X 100, Width 30, Y
            // 10, Height 14 gives X 85 and Y 9, or Y -2 when side-shifted.
            int y = (rect.Y - 1);
            if (isSideShifted)
            {
                y -= rect.Height - 3;
            }
            displayRect.X = rect.X - rect.Width / 2;
            displayRect.Y = y;
            displayRect.Width = rect.Width;
            displayRect.Height = rect.Height;
        }
        private void TransformHTextRect(ref CTrendGraphics pdc, ref Rectangle displayRectangle, int textAlign, bool isSideShifted, CRectEx rect, CRectEx scaleRect)
        {
            displayRectangle.X = -(rect.Width / 2);
            displayRectangle.Y = -(rect.Height / 2);
            int diff;
            MathMethods mm = new MathMethods();
            // With textAlign 1 the label slides along the rotated axis by diff. Example: scale Y
            // 0, Height 50, label Y 10 and length 20 give 50 - 20 - 10 = 20, or -30 + 50 - 10 = 10
            // when side-shifted.
            if (textAlign == 1)
            {
                diff = 0;
                if (isSideShifted)
                {
                    diff = -(scaleRect.Height - displayRectangle.Width) + (scaleRect.Y + scaleRect.Height) - rect.Y;
                }
                else
                {
                    diff = scaleRect.Height - (displayRectangle.Width) - (rect.Y - scaleRect.Y);
                }
                displayRectangle.Offset(diff, 0);
            }

            /*
            translate to  top right corner to display rect
            rotate
            translate the top right corner x from y coordinate
            translate the top right corner y from x coordinate
             */
            pdc.RotateTransform((float)90.0);
            // Integer division runs before RoundUp, so a width of 31 yields 15, and -15 when
            // side-shifted.
            int translateXCoordinate = rect.Width;
            if (isSideShifted)
            {
                translateXCoordinate = (rect.Width) * -1;
            }
            pdc.TranslateTransform((float)(rect.Y + mm.RoundUp(translateXCoordinate / 2)), (float)(-rect.X));
        }

        internal CTextModulo() { }
        internal CTextModulo(CTrendGraphics pdc,CRectEx rcBound, int x, int y, ref CTrendStyle style, string text) : base()
        {
            this.SetText(text);
            this.SetScaleRect(rcBound);
            this.SetTextRect(pdc, x, y, ref style);
        }

        /// <summary>
        /// Needs at least one child, because this[0] is read without a check. The font, brush,
        /// alignment and angle are shared by every label drawn.
        /// </summary>
        internal override void DrawText(CTrendGraphics pdc, int textAlign, bool isRotated, bool isMirrored, bool isHorizontal, bool isSideShifted, ref CTrendStyle style, Color foreColor)
        {
            System.Drawing.Drawing2D.GraphicsState oldState = pdc.Save();

            string text = this[0].GetText();
            CRectEx tRect = this[0].GetTextRect().Clone();
            CRectEx scaleRect = this[0].GetScaleRect();
            Rectangle transTextRect = new Rectangle();
              this.GetTransTextRect(ref transTextRect,isSideShifted , tRect);

            StringFormat sf = new StringFormat(StringFormatFlags.NoWrap);
            Font logfont = style.GetLogFont();
            SolidBrush brush = new SolidBrush(foreColor);

            pdc.MeasureString(text, logfont);

            // Kept before TransformHTextRect rewrites the rectangle, because a mirrored scale
            // starts its overlap checks from this left edge.
            int oldLeft = transTextRect.Left;
            if (isHorizontal)
            {
                oldLeft = transTextRect.Left;
                this.TransformHTextRect(ref pdc, ref transTextRect, textAlign, isSideShifted, tRect, scaleRect);
            }

            sf.LineAlignment = StringAlignment.Far;
            sf.Alignment = StringAlignment.Center;

            float angle= 0.0F;
            if (isRotated)
            {
                angle = (float)180.0;
            }
            // Turning about the rectangle's center (move the center to the origin, rotate by 0 or
            // 180 degrees, move back) flips a label in place without shifting it.
            System.Drawing.Drawing2D.Matrix oldMat = pdc.Transform;
            pdc.TranslateTransform((float)(transTextRect.X + transTextRect.Width / 2), (float)(transTextRect.Y + transTextRect.Height / 2));
            pdc.RotateTransform(angle);
            pdc.TranslateTransform((float)(-transTextRect.X - transTextRect.Width / 2), (float)(-transTextRect.Y - transTextRect.Height / 2));

            pdc.DrawString(text, logfont, brush, transTextRect, sf);

            pdc.Transform = oldMat;

            pdc.Restore(oldState);
            int x = transTextRect.Right;
            if (isMirrored)
            {
                x = oldLeft;
            }
            int mod = this.GetModulizer(x, 1, isSideShifted, isMirrored, isHorizontal);
            for (int i = 1; i < this.Count; i++)
            {
                // With mod 5 and 12 children, only children 5 and 10 are drawn here, in addition
                // to child 0 above.
                if ((i % mod) == 0)
                {
                    oldState = pdc.Save();
                    text = this[i].GetText();
                    tRect = this[i].GetTextRect().Clone();
                    scaleRect = this[i].GetScaleRect();
                    this.GetTransTextRect(ref transTextRect, isSideShifted, tRect);
                    if (isHorizontal)
                    {
                        this.TransformHTextRect(ref pdc, ref transTextRect, textAlign, isSideShifted, tRect, scaleRect);
                    }
                    pdc.TranslateTransform((float)(transTextRect.X + transTextRect.Width / 2), (float)(transTextRect.Y + transTextRect.Height / 2));
                    pdc.RotateTransform(angle);
                    pdc.TranslateTransform((float)(-transTextRect.X - transTextRect.Width / 2), (float)(-transTextRect.Y - transTextRect.Height / 2));
                    pdc.DrawString(text, logfont, brush, transTextRect, sf);
                    pdc.Transform = oldMat;
                    pdc.Restore(oldState);
                }
            }
        }
    }
}
