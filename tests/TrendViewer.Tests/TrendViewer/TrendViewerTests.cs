/*
 * Drives the chart control through its public API in a shown test window and checks the results in
 * rendered bitmaps. Each test draws with Snapshot and then searches for pixels of a chosen colour,
 * placing expected points with Screen, which maps data coordinates to pixels. Curve data is
 * checked through data round trips, and events through handlers that record what they receive.
 * Printing goes either to a bitmap's Graphics or to a PrintDocument whose controller renders into
 * a bitmap. Dispose closes every window the test opened, since xUnit creates a new instance for
 * each test and disposes it afterwards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using TrendViewer3.Net20;
using Xunit;

namespace TrendViewer.Tests.TrendViewer
{
    // Prints onto a bitmap: the machine has no printer.
    internal class BitmapPrintController : PrintController
    {
        /// <summary>
        /// Every page of a print job draws onto this one 400 by 300 bitmap, so after printing it
        /// holds the last page.
        /// </summary>
        public readonly Bitmap Page = new Bitmap(400, 300);
        /// <summary>
        /// Overridden as empty so that starting a job does no setup of its own.
        /// </summary>
        public override void OnStartPrint(PrintDocument document, PrintEventArgs e) { }
        public override Graphics OnStartPage(PrintDocument document, PrintPageEventArgs e) { return Graphics.FromImage(Page); }
    }

    // The control's core (CTrendView) through the public API of TrendViewer.
    public class TrendViewerTests : System.IDisposable
    {
        public void Dispose()
        {
            TestViewer.CloseAll();
        }

        /// <summary>
        /// Returns the pixel rectangle spanned by the data corners (0,0) and (10,10). Y grows
        /// upward on the chart, so the top edge comes from the (10,10) corner.
        /// </summary>
        private static Rectangle CurveArea(TestViewer tv)
        {
            int l = 0, t = 0, w = 0, h = 0;
            tv.GetTrendWindow(ref l, ref t, ref w, ref h);
            Point p0 = tv.Screen(0, 0), p1 = tv.Screen(10, 10);
            return Rectangle.FromLTRB(p0.X, p1.Y, p1.X, p0.Y);
        }

        [Fact]
        public void DrawsTheCurvesBetweenTheDrawEvents()
        {
            var tv = TestViewer.Show();
            var order = new List<string>();
            tv.PreDrawCurves += (dc, l, t, w, h) => order.Add("PreDrawCurves");
            tv.PreDrawCurve += (dc, c, l, t, w, h) => order.Add("PreDrawCurve");
            tv.PostDrawCurve += (dc, c, l, t, w, h) => order.Add("PostDrawCurve");
            tv.PostDrawCurves += (dc, l, t, w, h) => order.Add("PostDrawCurves");
            tv.GetCurve(0).LineStyle.Color = Color.Red;
            tv.LoadLine();
            // LoadLine draws too, so the record is emptied to keep only the events from the next
            // Snapshot.
            order.Clear();
            var bmp = tv.Snapshot();
            // With one curve, its own Pre and Post events must fall between the outer pair.
            Assert.Equal(new[] { "PreDrawCurves", "PreDrawCurve", "PostDrawCurve", "PostDrawCurves" }, order);
            Assert.True(TestViewer.CountColor(bmp, Color.Red, CurveArea(tv)) > 100);
            // The test expects the loaded line to pass through the data point (5, 5).
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(tv.Screen(5, 5).X, tv.Screen(5, 5).Y).ToArgb());
        }

        [Fact]
        public void LockUpdateHoldsRefreshesAndSendsOne()
        {
            var tv = TestViewer.Show();
            tv.LockUpdate = true;
            // The count starts from zero after locking, so invalidations from showing the window
            // are not counted.
            tv.Invalidations = 0;
            tv.TrendBackColor = Color.Yellow;
            tv.GetYScale(0).Range.ActualMax = 50;
            Assert.Equal(0, tv.Invalidations);
            tv.LockUpdate = false;
            // The two changes made while locked must be merged into one invalidation when the lock
            // is released.
            Assert.Equal(1, tv.Invalidations);
        }

        [Fact]
        public void CurvesAndScalesGrowAndShrink()
        {
            var tv = TestViewer.Show(3, 3);
            Assert.NotNull(tv.GetCurve(2));
            Assert.NotNull(tv.GetYScale(2));
            // Curve 0 is tied to scale 2, which the next line removes.
            tv.GetCurve(0).YScale = tv.GetYScale(2);
            tv.YScales = 1;
            Assert.Null(tv.GetYScale(1));
            // After the scale count drops to 1, the curve must report the same range as scale 0.
            Assert.Equal(tv.GetYScale(0).Range.ActualMax, tv.GetCurve(0).YScale.Range.ActualMax);
            tv.Curves = 1;
            Assert.Null(tv.GetCurve(1));
            Assert.Equal(1, tv.Curves);
            tv.Curves = 2;
            Assert.NotNull(tv.GetCurve(1));
            // Drawing after the counts shrink and grow again must not throw.
            tv.Snapshot();
        }

        [Fact]
        public void SettingsShowInTheDrawing()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.BackColor = Color.Lime;
            tv.TrendBackColor = Color.Yellow;
            var bmp = tv.Snapshot();
            // A point near the top right corner of the control lies outside the trend area and
            // shows the control's back colour.
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(tv.Width - 2, 2).ToArgb());
            // Data point (8, 2) lies inside the trend area and away from the line, so it shows the
            // trend background.
            Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(tv.Screen(8, 2).X, tv.Screen(8, 2).Y).ToArgb());
            var picture = new Bitmap(4, 4);
            using (var g = Graphics.FromImage(picture)) g.Clear(Color.Magenta);
            tv.TrendPicture = picture;
            bmp = tv.Snapshot();
            // A background picture, even a 4 by 4 one, must cover that same point in place of the
            // colour.
            Assert.Equal(Color.Magenta.ToArgb(), bmp.GetPixel(tv.Screen(8, 2).X, tv.Screen(8, 2).Y).ToArgb());
            // A window of zero width is refused.
            Assert.False(tv.SetTrendWindow(0, 0, 0, 10));
        }

        [Fact]
        public void ScalesAnswerInRangeInsideTheCurveArea()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            double value = 0;
            Point inside = tv.Screen(4, 6);
            Assert.True(tv.GetXScale(0).CalculateValue(inside.X, inside.Y, ref value));
            // The precision 0 compares the values after rounding to whole numbers, so a pixel's
            // rounding is tolerated.
            Assert.Equal(4, value, 0);
            Assert.True(tv.GetYScale(0).CalculateValue(inside.X, inside.Y, ref value));
            Assert.Equal(6, value, 0);
            Point left = tv.Screen(-1, 6), above = tv.Screen(4, 11);
            // Pixels just outside the curve area, one unit left of it or above it, must return
            // false.
            Assert.False(tv.GetXScale(0).CalculateValue(left.X, left.Y, ref value));
            Assert.False(tv.GetYScale(0).CalculateValue(above.X, above.Y, ref value));
        }

        [Fact]
        public void CurveKeepsTheLastSymbolAndALoneAuxLine()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.GetCurve(0).Symbol.Value = enumCurveSymbols.tcOctX;
            Assert.Equal(enumCurveSymbols.tcOctX, tv.GetCurve(0).Symbol.Value);
            var curve = tv.GetCurve(0);
            curve.AuxLineStyle.Color = Color.Red;
            curve.SetAuxVisible(enumCurveAuxLine.crvAuxLineFirst, true);
            curve.SetAuxValue(enumCurveAuxLine.crvAuxLineFirst, 8);
            var bmp = tv.Snapshot();
            // After drawing, the value may be held by either aux line, so the test reads whichever
            // one is visible.
            var shown = curve.GetAuxVisible(enumCurveAuxLine.crvAuxLineFirst) ? enumCurveAuxLine.crvAuxLineFirst : enumCurveAuxLine.crvAuxLineSecond;
            Assert.Equal(8, curve.GetAuxValue(shown));
            // Exactly one of the two aux lines may be visible.
            Assert.NotEqual(curve.GetAuxVisible(enumCurveAuxLine.crvAuxLineFirst), curve.GetAuxVisible(enumCurveAuxLine.crvAuxLineSecond));
            // The red aux line must show in a three-pixel-high band across the whole width at data
            // value 8.
            Assert.True(TestViewer.CountColor(bmp, Color.Red, new Rectangle(0, tv.Screen(0, 8).Y - 1, tv.Width, 3)) > 50);
        }

        [Fact]
        public void StepCurveDrawsAsStepsAgainAfterAveraging()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.GetCurve(0).TypeTrendCurve = enumCurveTypes.tcStepsRight;
            var steps = tv.Snapshot();
            tv.GetCurve(0).Average = true;
            // Averaging must change the picture, and turning it off must give back exactly the
            // picture of steps.
            Assert.False(SamePicture(steps, tv.Snapshot()));
            tv.GetCurve(0).Average = false;
            Assert.True(SamePicture(steps, tv.Snapshot()));
        }

        // points (x, 10x) added to the curve as 004's Curve dialog adds them
        private static void AddPoints(CTVData data, params double[] xs)
        {
            var ys = new double[xs.Length];
            for (int i = 0; i < xs.Length; i++) ys[i] = 10 * xs[i];
            data.AddXData(xs, xs.Length);
            // Each point gets a state of 0.
            data.AddYData(ys, new int[xs.Length], false, xs.Length);
        }

        // the X values the curve holds, then its data range X min, X max, Y min, Y max
        private static double[] PointsAndRange(CTVData data)
        {
            double[] xs = new double[0], ys = new double[0];
            int[] state = new int[0];
            // The full current count is requested, and the arrays passed by ref come back filled
            // with that many values.
            data.GetXData(0, ref xs, data.GetXDataCount(), false);
            data.GetYData(0, ref ys, ref state, false, data.GetYDataCount(), false);
            // Each Y must still equal ten times its X, so trimming or replacing never separates a
            // pair.
            for (int i = 0; i < xs.Length; i++) Assert.Equal(10 * xs[i], ys[i]);
            double xMin = 0, xMax = 0, yMin = 0, yMax = 0;
            data.GetDataRange(ref xMin, ref xMax, ref yMin, ref yMax);
            return xs.Concat(new[] { xMin, xMax, yMin, yMax }).ToArray();
        }

        /// <summary>
        /// Both ends are included, so Seq(4, 19) gives the 16 values 4 to 19.
        /// </summary>
        private static double[] Seq(int from, int to) { return Enumerable.Range(from, to - from + 1).Select(i => (double)i).ToArray(); }

        [Fact]
        public void LimitedCurveKeepsTheNewestPointsAndTheirRange()
        {
            var data = TestViewer.Show().GetCurve(0).Data;
            AddPoints(data, Seq(0, 19));
            // Of the 20 points 0 to 19, lowering the limit to 16 drops the 4 oldest, and the range
            // follows the kept points: X 4 to 19, Y 40 to 190.
            data.MaxDataSets = 16;
            Assert.Equal(Seq(4, 19).Concat(new double[] { 4, 19, 40, 190 }), PointsAndRange(data));
            data.MaxDataSets = 8;
            Assert.Equal(Seq(12, 19).Concat(new double[] { 12, 19, 120, 190 }), PointsAndRange(data));
            // At limit 8 the points are 12 to 19, so adding three more pushes out 12, 13 and 14.
            AddPoints(data, 100, 101, 102);
            // Raising the limit to 12 does not bring back dropped points, so 8 remain.
            data.MaxDataSets = 12;
            Assert.Equal(new double[] { 15, 16, 17, 18, 19, 100, 101, 102, 15, 102, 150, 1020 }, PointsAndRange(data));
            // A limit of 0 lets the next two points join without dropping any, giving 10.
            data.MaxDataSets = 0;
            AddPoints(data, 200, 201);
            Assert.Equal(new double[] { 15, 16, 17, 18, 19, 100, 101, 102, 200, 201, 15, 201, 150, 2010 }, PointsAndRange(data));
        }

        [Fact]
        public void ReplaceOnALimitedCurve()
        {
            var data = TestViewer.Show().GetCurve(0).Data;
            AddPoints(data, Seq(0, 99));
            // The limit keeps the newest 64 points, 36 to 99.
            data.MaxDataSets = 64;
            var xs = Seq(1000, 1049);
            // Index 10 counts from the kept points, so values 46 to 95, at indices 10 to 59, are
            // replaced, and the count of replaced values is returned.
            Assert.Equal(50, data.ReplaceXData(10, xs, 50));
            Assert.Equal(50, data.ReplaceYData(10, xs.Select(x => 10 * x).ToArray(), new int[50], false, 50));
            // Indices 0 to 9 (36 to 45) and 60 to 63 (96 to 99) stay, and the range now runs from
            // 36 to 1049 in X and 360 to 10490 in Y.
            Assert.Equal(Seq(36, 45).Concat(xs).Concat(Seq(96, 99)).Concat(new double[] { 36, 1049, 360, 10490 }), PointsAndRange(data));
        }

        [Fact]
        public void RulerPosChangedOnlyWhenTheShownRulerMoves()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            var positions = new List<Point>();
            tv.RulerPosChanged += r => { int x = 0, y = 0; ((CTVRuler)r).GetPosition(ref x, ref y); positions.Add(new Point(x, y)); };
            tv.Ruler.ViewType = enumRulerStyle.rsVerticalRuler;
            tv.Ruler.SetPosition(tv.Screen(4, 0).X, tv.Screen(4, 5).Y);
            tv.Ruler.Visible = false;
            // A hidden ruler raises no event when its scale changes.
            tv.GetXScale(0).Range.ActualMax = 20;
            Assert.Empty(positions);
            tv.Ruler.Visible = true;
            tv.Ruler.SetScValue(tv.GetXScale(0), 4, 0);
            // A vertical ruler set by an X value does not move when the Y range changes.
            tv.GetYScale(0).Range.ActualMax = 20;
            Assert.Empty(positions);
            int shownX = 0, shownY = 0;
            tv.Ruler.GetPosition(ref shownX, ref shownY);
            tv.GetXScale(0).Range.ActualMax = 10;
            // Only the change to the X range of the shown ruler raises the event, and it is raised
            // once.
            Assert.Equal(new[] { new Point(shownX, shownY) }, positions);
        }

        [Fact]
        public void ShownRulerStaysAtItsValueWhenTheLayoutChanges()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.Ruler.ViewType = enumRulerStyle.rsVerticalRuler;
            tv.Ruler.Visible = true;
            tv.Ruler.SetScValue(tv.GetXScale(0), 4, 0);
            int rulerX = 0, rulerY = 0;
            tv.Size = new Size(900, 400);
            tv.Ruler.GetPosition(ref rulerX, ref rulerY);
            // After a resize, the ruler is placed again at the pixel of its value 4.
            Assert.Equal(tv.Screen(4, 0).X, rulerX);
            tv.Rotated = true;
            // Snapshot draws the rotated layout before the position is read again.
            tv.Snapshot();
            tv.Ruler.GetPosition(ref rulerX, ref rulerY);
            Assert.Equal(tv.Screen(4, 0).X, rulerX);
        }

        private static bool SamePicture(Bitmap a, Bitmap b)
        {
            // Compares colours pixel by pixel over the first bitmap's size, so the second must be
            // at least as large.
            for (int x = 0; x < a.Width; x++)
                for (int y = 0; y < a.Height; y++)
                    if (a.GetPixel(x, y) != b.GetPixel(x, y)) return false;
            return true;
        }

        [Fact]
        public void PrintingAndOrientationLeaveTheScreenAsItWas()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            var before = tv.Snapshot();
            var page = new Bitmap(800, 1000);
            using (var g = Graphics.FromImage(page))
            {
                // A variable declared in a using statement is read-only and cannot be passed by
                // ref, so it is copied into a local.
                var graphics = g;
                tv.PrintTrend(ref graphics, 0, 0, 800, 1000, false, enumPrintLegendStyles.plNoLegend);
            }
            // Printing into another Graphics must not change what the screen then draws.
            Assert.True(SamePicture(before, tv.Snapshot()));
            tv.Orientation = 1;
            tv.Snapshot();
            tv.Orientation = 0;
            // Switching the orientation and back must restore the first picture exactly.
            Assert.True(SamePicture(before, tv.Snapshot()));
        }

        [Fact]
        public void StripChartsBandTheCurvesAsTheirScales()
        {
            foreach (var style in new[] { enumStripChartsStyle.scLeftSide, enumStripChartsStyle.scBothSides })
            {
                var tv = TestViewer.Show(2, 2);
                tv.LoadLine();
                tv.GetYScale(1).Range.ActualMin = 0;
                tv.GetYScale(1).Range.ActualMax = 100;
                tv.GetCurve(1).YScale = tv.GetYScale(1);
                tv.GetYScale(0).Position.SetPosition(enumScaleGroup.sgLeft, 0, 0, 50);
                // Both scales go into the left group as neighbouring bands of 50 each, scale 0 at
                // index 0 and scale 1 at index 1.
                tv.GetYScale(1).Position.SetPosition(enumScaleGroup.sgLeft, 0, 1, 50);
                tv.GetCurve(1).LineStyle.Color = Color.Red;
                tv.GetCurve(1).Data.AddXData(new double[] { 0, 10 }, 2);
                tv.GetCurve(1).Data.AddYData(new double[] { 45, 45 }, new int[2], false, 2);
                tv.StripChartsStyle = style;
                var bmp = tv.Snapshot();
                int x = 0, y = 0;
                tv.GetYScale(1).CalculatePoint(45, ref x, ref y);
                // The red line must appear at the pixel height that scale 1 gives for 45, in a
                // three-row band starting at data X 2.
                Assert.True(TestViewer.CountColor(bmp, Color.Red, new Rectangle(tv.Screen(2, 0).X, y - 1, 100, 3)) > 50);
                // Windows are closed inside the loop so that each style starts with a fresh
                // viewer.
                TestViewer.CloseAll();
            }
        }

        [Fact]
        public void PrintsTheChartWithItsLegend()
        {
            var tv = TestViewer.Show();
            tv.GetCurve(0).LineStyle.Color = Color.Red;
            tv.GetCurve(0).Text = "Line";
            tv.LoadLine();
            var page = new Bitmap(800, 1000);
            using (var g = Graphics.FromImage(page))
            {
                // The page starts white so the red count below comes only from the print.
                g.Clear(Color.White);
                var graphics = g;
                tv.PrintTrend(ref graphics, 0, 0, 800, 1000, false, enumPrintLegendStyles.plBottom);
            }
            Assert.True(TestViewer.CountColor(page, Color.Red, new Rectangle(0, 0, 800, 1000)) > 200);
            var screen = tv.Snapshot();
            // After the print, the screen must still draw the red curve at (5, 5).
            Assert.Equal(Color.Red.ToArgb(), screen.GetPixel(tv.Screen(5, 5).X, tv.Screen(5, 5).Y).ToArgb());

            var doc = new PrintDocument { PrintController = new BitmapPrintController() };
            int pages = 0;
            doc.PrintPage += (s, e) => pages++;
            // Printing through a PrintDocument must produce exactly one page, and this page lands
            // in the controller's bitmap.
            tv.PrintTrend(doc, 0, 0, 400, 300, true, enumPrintLegendStyles.plNoLegend);
            Assert.Equal(1, pages);
            Assert.True(TestViewer.CountColor(((BitmapPrintController)doc.PrintController).Page, Color.Red, new Rectangle(0, 0, 400, 300)) > 100);
        }

        [Fact]
        public void PrintGoesIntoTheRectangleWithTheRulerAtItsValue()
        {
            var tv = TestViewer.Show();
            tv.GetCurve(0).LineStyle.Color = Color.Red;
            tv.LoadLine();
            tv.Ruler.ViewType = enumRulerStyle.rsVerticalRuler;
            tv.Ruler.Visible = true;
            tv.Ruler.LineStyle.Color = Color.Blue;
            tv.Ruler.SetScValue(tv.GetXScale(0), 4, 0);
            var inside = new Rectangle(150, 100, 400, 600);
            foreach (var style in new[] { enumPrintLegendStyles.plLeft, enumPrintLegendStyles.plBottom, enumPrintLegendStyles.plNoLegend })
            {
                var page = new Bitmap(700, 800);
                using (var g = Graphics.FromImage(page))
                {
                    g.Clear(Color.White);
                    var graphics = g;
                    // Every legend style must fit into the same rectangle, placed away from the
                    // page origin.
                    tv.PrintTrend(ref graphics, inside.X, inside.Y, inside.Width, inside.Height, false, style);
                }
                Assert.True(TestViewer.CountColor(page, Color.Red, inside) > 100);
                for (int x = 0; x < page.Width; x++)
                    for (int y = 0; y < page.Height; y++)
                        if (!Rectangle.Inflate(inside, 2, 2).Contains(x, y))
                            Assert.True(page.GetPixel(x, y).ToArgb() == Color.White.ToArgb(), style + " " + x + "," + y);
                // Only the page without a legend is measured for the ruler.
                if (style != enumPrintLegendStyles.plNoLegend)
                    continue;
                // the curve y = x runs from 0 to 9: the ruler stands at 4 of it
                int first = page.Width, last = 0, ruler = 0;
                for (int x = 0; x < page.Width; x++)
                {
                    var column = new Rectangle(x, 0, 1, page.Height);
                    if (TestViewer.CountColor(page, Color.Red, column) > 0) { first = Math.Min(first, x); last = x; }
                    // A column with more than 50 blue pixels is a ruler column, and the last such
                    // column is kept.
                    if (TestViewer.CountColor(page, Color.Blue, column) > 50) ruler = x;
                }
                // Value 4 lies 4/9 of the way along the curve's pixels. If the red runs from x 200
                // to 560, the ruler must stand at 200 + 360 * 4 / 9 = 360, within 3 pixels either
                // way.
                Assert.InRange(ruler, first + (last - first) * 4 / 9 - 3, first + (last - first) * 4 / 9 + 3);
            }
        }

        /// <summary>
        /// Returns the box around every pixel of exactly that colour. The right edge is simply the
        /// last x found, because x only grows, but the bottom needs Max because y restarts at each
        /// column.
        /// </summary>
        private static Rectangle Bounds(Bitmap bmp, Color color)
        {
            int l = bmp.Width, t = bmp.Height, r = -1, b = -1;
            for (int x = 0; x < bmp.Width; x++)
                for (int y = 0; y < bmp.Height; y++)
                    if (bmp.GetPixel(x, y).ToArgb() == color.ToArgb()) { l = Math.Min(l, x); t = Math.Min(t, y); r = x; b = Math.Max(b, y); }
            // With no match, the result runs from the full size down to -1, an inverted rectangle.
            return Rectangle.FromLTRB(l, t, r, b);
        }

        [Fact]
        public void RotatedChartHasAVerticalXScaleWithItsMinimumAtTheBottom()
        {
            var tv = TestViewer.Show(3, 2);
            tv.LoadLine();
            tv.GetYScale(1).Range.ActualMin = 0;
            tv.GetYScale(1).Range.ActualMax = 100;
            tv.GetCurve(1).YScale = tv.GetYScale(1);
            tv.GetCurve(1).LineStyle.Color = Color.Blue;
            // Curve 1 is a flat line at Y 50 across X 0 to 10, and curve 2 is a short line at Y 80
            // across X 0 to 2, both on the 0 to 100 scale.
            tv.GetCurve(1).Data.AddXData(new double[] { 0, 10 }, 2);
            tv.GetCurve(1).Data.AddYData(new double[] { 50, 50 }, new int[2], false, 2);
            tv.GetCurve(2).YScale = tv.GetYScale(1);
            tv.GetCurve(2).LineStyle.Color = Color.Lime;
            tv.GetCurve(2).Data.AddXData(new double[] { 0, 2 }, 2);
            tv.GetCurve(2).Data.AddYData(new double[] { 80, 80 }, new int[2], false, 2);
            tv.Rotated = true;
            var bmp = tv.Snapshot();
            Rectangle fifty = Bounds(bmp, Color.Blue), eighty = Bounds(bmp, Color.Lime);
            // The flat curve shows as a thin, tall line, so X runs vertically.
            Assert.True(fifty.Width <= 2 && fifty.Height > 200);        // X runs up the screen
            Assert.True(eighty.Left > fifty.Right);                    // Y grows to the right
            // The short curve's top lies below the middle of the long one, which puts the start of
            // X at the bottom.
            Assert.True(eighty.Top > fifty.Top + fifty.Height / 2);     // X from 0 to 2 is at the bottom

            tv.Orientation = 1;
            tv.TrendBackColor = Color.Yellow;
            // The window is given as 60, 100, 250, 200 with orientation 1.
            Assert.True(tv.SetTrendWindow(60, 100, 250, 200));
            bmp = tv.Snapshot();
            int left = 0, top = 0, width = 0, height = 0;
            tv.GetTrendWindow(ref left, ref top, ref width, ref height);
            // The same window reads back turned: left 100, top 400 - (60 + 250) = 90, width 200
            // and height 250.
            Assert.Equal(new Rectangle(100, 400 - 310, 200, 250), new Rectangle(left, top, width, height));
            Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(left + 5, top + 5).ToArgb());
            // The trend background fills the read-back window near both of its corners.
            Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(left + width - 5, top + height - 5).ToArgb());
        }

        [Fact]
        public void RangeAndTickTextEventsReachTheHost()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            int changed = 0;
            tv.YScActualRangeChanged += (s, a, b) => changed++;
            tv.GetYScale(0).Range.ActualMax = 20;
            // Changing the actual maximum raises the host's event exactly once, and the new value
            // is kept.
            Assert.Equal(1, changed);
            Assert.Equal(20, tv.GetYScale(0).Range.ActualMax);
            var texts = new List<string>();
            // The label arrives by ref, so the host can change it. The original text is recorded
            // before a prefix is added.
            tv.XScaleTickText += (object s, int pos, ref string text) => { texts.Add(text); text = "#" + text; };
            tv.Snapshot();
            // A tick labelled 5 is among the texts handed to the host while drawing.
            Assert.Contains("5", texts);
        }
    }
}
