/*
 * Paints the legend box: it fills the legend region, shifted by the print offset, with the
 * background color. Then, for each enabled and visible curve, it writes one cell holding a line
 * sample or symbol, the curve name in the curve color, and the scale name in the scale's fore
 * color between black brackets. Every text goes through DrawText, and each piece moves the cell
 * rectangle right by the measured width of what was just drawn.
 */
namespace TrendViewer3.Net20 {
    using System.Windows.Forms;
    using System.Drawing;
    using System.Drawing.Drawing2D;

    using LANTAVIA.Libraries.TrendLib.MfcLib;
    using LANTAVIA.Libraries;
    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.Core.Generic;



    //============================================================================
    // CTrendLegend - Class implementation
    //============================================================================
    internal class CTrendLegend {

        internal CTrendLegend() {
        }

        //  draws a text as a picture, as the scales draw theirs: a print page of Mono places
        //  DrawString in points, past the page unit and the transform
        private static void DrawText(CTrendGraphics pDC, string text, Font font, Brush brush, Point pos) {
            Size size;
            using (Bitmap measure = new Bitmap(1, 1))
            using (Graphics g = Graphics.FromImage(measure)) {
                // Measuring on a 1x1 bitmap gives a size without the target surface. Size.Ceiling
                // rounds up, so 37.2 by 14.6 becomes 38 by 15 and the bitmap does not clip the
                // text.
                size = Size.Ceiling(g.MeasureString(text, font));
            }
            using (Bitmap bitmap = new Bitmap(size.Width, size.Height)) {
                using (Graphics g = Graphics.FromImage(bitmap)) {
                    g.DrawString(text, font, brush, 0, 0);
                }
                pDC.DrawImage(bitmap, pos.X, pos.Y, size.Width, size.Height);
            }
        }

        internal void Draw(CTrendGraphics pDC, Font drawFont, Color backColor, CTrendCurveList curveList, CRegionizer regionizer) {
            //  prevent NULL pointers
            if (pDC == null) {
                return;
            }
            //  get print offset
            Point printOffset = regionizer.GetPrintOffset();
            //  get draw rect
            CRectEx legendRegion = regionizer.GetLegendRegion().CloneLegendRegion();
            legendRegion.Offset(printOffset.X, printOffset.Y);
            //  fill region
            SolidBrush brush = new SolidBrush(backColor);
            pDC.FillRectangle(brush, legendRegion.CloneAsRectangle());
            brush.Dispose();
            //  draw curves
            int count = -1;
            for (int i = 0; i < curveList.GetCount(); i++) {
                //  get curve
                CTrendCurve pCurve = curveList.GetCurve(i);
                if (!pCurve.GetEnabled() | !pCurve.GetVisible()) {
                    continue;
                }
                //  get curve place
                count++;
                //  update current draw rect for curve
                CRectEx rect = regionizer.GetLegendRegionCell(count);
                //  draw curve symbol
                CLineStyle lineStyle = pCurve.GetLineStyle();
                // The sample line style takes only the curve color, with solid dashes and width 0;
                // the curve's own dash style and width are not used here.
                CLineStyle sample = new CLineStyle();
                Color color = lineStyle.GetColor();
                sample.SetColor(color);
                sample.SetStyle(DashStyle.Solid);
                int pensize = lineStyle.GetWidth();
                sample.SetWidth(0);
                enumCurveSymbols pcs = pCurve.GetSymbolValue();
                //  use user symbol
                if ((pcs < 0) && (pCurve.GetUserSymbol() == string.Empty)) {
                    Pen penSample = sample.GetPen();
                    Point pt1 = new Point(rect.Left + (int)(rect.Width * 0.05) - 4, rect.Top + (int)(rect.Height * 0.5));
                    Point pt2 = new Point(rect.Left + (int)(rect.Width * 0.05) + 4, rect.Top + (int)(rect.Height * 0.5));
                    pDC.DrawLine(penSample, pt1, pt2);
                    penSample.Dispose();
                }
                else {
                    CCurveSymbol pSymbol = pCurve.GetSymbol();
                    Point point = new Point(rect.Left + (int)(rect.Width * 0.05), rect.Top + (int)(rect.Height * 0.5));
                    pSymbol.DrawSymbol(pDC, sample, point, 12, true);
                }
                //  move rect
                rect.Offset((int)(rect.Width * 0.1), 0);

                //  get curve name for legend
                string curveName = pCurve.GetText();
                //  watch on empty legend text
                if (curveName == string.Empty) {
                    // The index is zero-based, so curve 0 without text is labelled Curve 1.
                    curveName = string.Format("Curve {0}", (pCurve.GetIndex() + 1));
                }
                // Names over 10 characters keep the first 9 and add an ellipsis, so a 12-character
                // name becomes 9 characters plus three dots.
                if (curveName.Length > 10) {
                    curveName = curveName.Substring(0, 9) + "...";
                }
                SizeF sizeFloat = pDC.MeasureString(curveName, drawFont); // cell height depends on font size
                Point textPos = new Point(rect.Left, rect.Top + (int)(rect.Height * 0.1));
                DrawText(pDC, curveName, drawFont, new SolidBrush(color), textPos);
                //  move rect
                rect.Offset((int)sizeFloat.Width, 0);

                //  get used data scale
                CTrendScale pScale = pCurve.GetYScale();
                //  draw bracket
                sizeFloat = pDC.MeasureString("[", drawFont);
                Color scaleColor = pScale.GetForeColor();
                // One brush serves both brackets and the scale name by changing its Color, and it
                // is disposed at the end of each curve's pass.
                SolidBrush blackBrush = new SolidBrush(Color.Black);
                textPos.X = rect.Left;
                // Brackets sit at 5% of the cell height, while names sit at 10%.
                textPos.Y = rect.Top + (int)(rect.Height * 0.05);
                DrawText(pDC, "[", drawFont, blackBrush, textPos);

                //  move rect
                rect.Offset((int)sizeFloat.Width, 0);

                //  get scale name for legend
                string scaleName = pScale.GetText();
                //  watch on empty legend text
                if (scaleName == string.Empty) {
                    // The scale name gets the same fallback and 10-character cut as the curve
                    // name, using Data and the scale's one-based index.
                    scaleName = string.Format("Data {0}", (pScale.GetIndex() + 1));
                }
                if (scaleName.Length > 10) {
                    scaleName = scaleName.Substring(0, 9) + "...";
                }
                sizeFloat = pDC.MeasureString(scaleName, drawFont);

                //  set scale color
                blackBrush.Color = scaleColor;
                textPos.X = rect.Left;
                textPos.Y = rect.Top + (int)(rect.Height * 0.1);
                DrawText(pDC, scaleName, drawFont, blackBrush, textPos);
                //  move rect
                rect.Offset((int)sizeFloat.Width, 0);

                //  get used data scale
                scaleColor = pScale.GetForeColor();
                //  draw bracket
                textPos.X = rect.Left;
                textPos.Y = rect.Top + (int)(rect.Height * 0.05);
                blackBrush.Color = Color.Black;
                DrawText(pDC, "]", drawFont, blackBrush, textPos);
                blackBrush.Dispose();
            }
        }
    }
}
