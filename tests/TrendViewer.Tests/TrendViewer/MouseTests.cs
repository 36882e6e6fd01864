/*
 * Drives a shown TrendViewer with the mouse: each test loads a line, then presses, moves and
 * releases buttons at points it gives in data coordinates through Screen. It checks scale ranges,
 * curve data, where scales, ruler and crosshair end up, buttons, tooltips, cursors and the events
 * raised. TestViewer.Show opens the control, and Dispose closes all viewers, so each test starts
 * from a fresh one.
 */
using System.Drawing;
using System.Windows.Forms;
using TrendViewer3.Net20;
using Xunit;

namespace TrendViewer.Tests.TrendViewer
{
    // The control's interaction: mouse events sent to the control as the form would send them.
    public class MouseTests : System.IDisposable
    {
        public void Dispose()
        {
            TestViewer.CloseAll();
        }

        [Fact]
        public void DraggingAScaleScrollsAndStretchesItsRange()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            int changing = 0, changed = 0;
            tv.YScActualRangeChanging += (s, a, b) => changing++;
            tv.YScActualRangeChanged += (s, a, b) => changed++;
            // x 20 lies on the left Y scale rather than in the plot; the cursor test gets mcScaleL
            // at the same spot.
            var at = new Point(20, tv.Screen(5, 5).Y);
            var below = new Point(20, at.Y + 60);
            tv.Down(at.X, at.Y, MouseButtons.Middle);
            tv.Move(below.X, below.Y, MouseButtons.Middle);
            // A middle-button drag of 60 pixels down moves the range up past 1 and keeps its span
            // of 10; ActualRangeChanging fires at least once, ActualRangeChanged exactly once.
            tv.Up(below.X, below.Y, MouseButtons.Middle);
            var range = tv.GetYScale(0).Range;
            Assert.True(range.ActualMin > 1);
            Assert.Equal(10, range.ActualMax - range.ActualMin, 6);
            Assert.True(changing >= 1 && changed == 1);
            tv.Drag(new Point(20, tv.Screen(5, 5).Y), new Point(20, tv.Screen(5, 5).Y + 40));   // left button: the minimum only
            Assert.NotEqual(10, tv.GetYScale(0).Range.ActualMax - tv.GetYScale(0).Range.ActualMin, 3);
            var bottom = tv.Screen(5, tv.GetYScale(0).Range.ActualMin);
            // 20 pixels below the scale's lowest value at x 5 lands on the X scale.
            var onX = new Point(bottom.X, bottom.Y + 20);
            tv.Drag(onX, new Point(onX.X + 40, onX.Y));   // left button on the X scale: its minimum goes down, its maximum stays
            Assert.True(tv.GetXScale(0).Range.ActualMin < 0);
            Assert.Equal(10, tv.GetXScale(0).Range.ActualMax);
        }

        [Fact]
        public void ZoomNarrowsTheScalesToTheRectangle()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.Zoom = enumTrendZoom.tzZoom;
            // The rectangle from (2, 2) to (6, 6) becomes the new range of both scales, checked to
            // whole numbers.
            tv.Drag(tv.Screen(2, 2), tv.Screen(6, 6));
            Assert.Equal(2, tv.GetXScale(0).Range.ActualMin, 0);
            Assert.Equal(6, tv.GetXScale(0).Range.ActualMax, 0);
            Assert.Equal(2, tv.GetYScale(0).Range.ActualMin, 0);
            Assert.Equal(6, tv.GetYScale(0).Range.ActualMax, 0);

            // released past the plot's bottom-right corner: the pointer is held at the corner
            tv.LoadLine();
            Point corner = tv.Screen(10, 0);
            tv.Down(tv.Screen(2, 8).X, tv.Screen(2, 8).Y);
            tv.Move(corner.X + 30, corner.Y + 30);
            // The pointer was sent 30 pixels past the corner, yet Cursor.Position stays within 2
            // pixels of it while the button is down.
            Point held = tv.PointToClient(Cursor.Position);
            Assert.InRange(held.X, corner.X - 2, corner.X + 2);
            Assert.InRange(held.Y, corner.Y - 2, corner.Y + 2);
            tv.Up(corner.X + 30, corner.Y + 30);
            // Released outside, the zoom still reaches the corner, so x ends at 10 and y starts at
            // 0.
            Assert.Equal(10, tv.GetXScale(0).Range.ActualMax, 0);
            Assert.Equal(0, tv.GetYScale(0).Range.ActualMin, 0);
        }

        [Fact]
        public void SizeButtonResizesStackedScales()
        {
            var tv = TestViewer.Show(1, 2);
            tv.LoadLine();
            tv.GetYScale(1).Position.SetPosition(enumScaleGroup.sgLeft, 0, 1, 50);
            tv.GetYScale(0).Position.SetPosition(enumScaleGroup.sgLeft, 0, 0, 50);
            tv.Snapshot();
            int posChanged = 0;
            tv.YScalePosChanged += s => posChanged++;
            int before = tv.GetYScale(0).GetObject().GetRegion().Height;
            var button = TestViewer.Center(tv.Buttons.GetSizeButtonList().GetButton(0));
            // Dragging the first size button 60 pixels down must grow scale 0 by more than 40
            // pixels and raise YScalePosChanged.
            tv.Drag(button, new Point(button.X, button.Y + 60));
            tv.Snapshot();
            Assert.True(tv.GetYScale(0).GetObject().GetRegion().Height > before + 40);
            Assert.True(posChanged >= 1);
        }

        [Fact]
        public void ScaleDragsToTheOtherSide()
        {
            var tv = TestViewer.Show(1, 2);
            tv.LoadLine();
            tv.View.SetDockingScales(true);   // professional only: set behind the licence check
            tv.Snapshot();
            int posChanged = 0;
            tv.YScalePosChanged += s => posChanged++;
            var button = TestViewer.Center(tv.Buttons.GetScaleButtonList().GetButton(1));
            var target = tv.Screen(9.8, 5);
            tv.Down(button.X, button.Y);
            // A move that stops 30 pixels short of the target comes before the final one, and the
            // button is released near the plot's right edge at x 9.8.
            tv.Move(target.X - 30, target.Y);
            tv.Move(target.X, target.Y);
            tv.Up(target.X, target.Y);
            Assert.Equal(CScalePosition.eScaleGroup.sgRight, tv.GetYScale(1).Position.Group);
            Assert.True(posChanged >= 1);
        }

        [Fact]
        public void CurvesAndPointsAreDragged()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            double oldY = 0, newY = 0;
            tv.CurveMoved += (c, ox, oy, nx, ny, p) => { oldY = oy; newY = ny; };
            tv.GetCurve(0).Moveable = 1;
            Assert.Equal(0, tv.GetCurve(0).Moveable);          // refused at the demo level
            tv.GetCurve(0).GetObject().SetMoveable((short)CCurveData.eCurveMove.mcAll);   // behind the licence check
            tv.Drag(tv.Screen(4.5, 4.5), tv.Screen(4.5, 6.5));
            double[] y = null; int[] f = null;
            tv.GetCurve(0).Data.GetYData(0, ref y, ref f, false, 10, false);
            // Moving the whole curve from y 4.5 to 6.5 shifts every point by 2: y[4] goes from 4
            // to 6 and y[9] from 9 to 11, and CurveMoved reports the old and new y.
            Assert.Equal(6, y[4], 0);
            Assert.Equal(11, y[9], 0);
            Assert.Equal(4.5, oldY, 1);
            Assert.Equal(6.5, newY, 1);

            tv.GetCurve(0).GetObject().SetMoveable((short)CCurveData.eCurveMove.mcPoints);
            // With only points moveable, point 3, now at 5, is dragged 3 down to 2, while its
            // neighbour y[4] stays at 6.
            tv.Drag(tv.Screen(3, y[3]), tv.Screen(3, y[3] - 3));
            tv.GetCurve(0).Data.GetYData(0, ref y, ref f, false, 10, false);
            Assert.Equal(2, y[3], 0);
            Assert.Equal(6, y[4], 0);
        }

        [Fact]
        public void AuxLineIsDragged()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            var curve = tv.GetCurve(0);
            curve.SetAuxVisible(enumCurveAuxLine.crvAuxLineFirst, true);
            curve.SetAuxValue(enumCurveAuxLine.crvAuxLineFirst, 8);
            curve.SetAuxValue(enumCurveAuxLine.crvAuxLineSecond, 9.5);   // the lines are kept in order
            tv.Snapshot();
            int auxChanged = 0;
            tv.CurveAuxChanged += c => auxChanged++;
            // At x 2 the drag starts on the first aux line at 8 and lowers it to 7.
            tv.Drag(tv.Screen(2, 8), tv.Screen(2, 7));
            Assert.Equal(7, curve.GetAuxValue(enumCurveAuxLine.crvAuxLineFirst), 0);
            Assert.True(auxChanged >= 1);
        }

        [Fact]
        public void RulerAndCrosshairFollowTheMouse()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            int rulerMoved = 0, crossMoved = 0;
            tv.RulerPosChanged += r => rulerMoved++;
            tv.CrosshairPosChanged += c => crossMoved++;
            tv.Ruler.ViewType = enumRulerStyle.rsVerticalRuler;
            tv.Ruler.Visible = true;
            tv.Ruler.SetPosition(tv.Screen(3, 0).X, tv.Screen(3, 5).Y);
            tv.Snapshot();
            // The vertical ruler, placed at x 3, is dragged along to x 6.
            tv.Drag(tv.Screen(3, 5), tv.Screen(6, 5));
            bool inRange = false;
            Assert.Equal(6, tv.Ruler.GetScValue(tv.GetXScale(0), ref inRange, 0), 0);
            Assert.True(rulerMoved >= 1);

            tv.Ruler.Visible = false;
            tv.Crosshair.Enabled = true;
            // With the ruler hidden and the crosshair on, the drag's end point (7, 4) becomes the
            // crosshair's value on each scale.
            tv.Drag(tv.Screen(2, 2), tv.Screen(7, 4));
            Assert.Equal(7, tv.Crosshair.GetScValue(tv.GetXScale(0), ref inRange), 0);
            Assert.Equal(4, tv.Crosshair.GetScValue(tv.GetYScale(0), ref inRange), 0);
            Assert.True(crossMoved >= 1);
        }

        [Fact]
        public void ButtonsToggleCurveAndFollowMode()
        {
            var tv = TestViewer.Show(2, 1);
            tv.LoadLine();
            tv.GetXScale(0).FollowModeButton = true;
            tv.CurveButtons = enumCurveButtons.cbTop;
            tv.Snapshot();
            int curveChanged = 0;
            tv.CurveChanged += c => curveChanged++;
            var curveButton = TestViewer.Center(tv.Buttons.GetCurveButtonList().GetButton(1));
            tv.Move(curveButton.X, curveButton.Y, MouseButtons.None);
            // A move with no button pressed is enough to set the hover state.
            Assert.True(tv.Buttons.GetCurveButtonList().GetButton(1).GetHover());
            tv.Down(curveButton.X, curveButton.Y);
            tv.Up(curveButton.X, curveButton.Y);
            Assert.False(tv.GetCurve(1).Visible);
            // A click on curve 1's button hides the visible curve and raises CurveChanged once.
            Assert.Equal(1, curveChanged);

            var fmButton = TestViewer.Center(tv.Buttons.GetFMButtonList().GetButton(0));
            bool followMode = tv.GetXScale(0).FollowMode;
            tv.Down(fmButton.X, fmButton.Y);
            tv.Up(fmButton.X, fmButton.Y);
            Assert.NotEqual(followMode, tv.GetXScale(0).FollowMode);

            // a shown curve that is disabled loses its button at the next drawing
            tv.GetCurve(1).Visible = true;
            tv.Snapshot();
            tv.GetCurve(1).Enabled = false;
            tv.Snapshot();
            Assert.True(tv.Buttons.GetCurveButtonList().GetButton(1).GetRegion().GetRect().IsEmpty);
            tv.GetCurve(1).Enabled = true;
            tv.GetCurve(1).Visible = false;

            // "none": no curve button is drawn or hit
            tv.CurveButtons = enumCurveButtons.cbNone;
            var bmp = tv.Snapshot();
            // No black pixel lies in the 9 by 9 square around where the button stood, and a click
            // there leaves curve 1 hidden.
            Assert.Equal(0, TestViewer.CountColor(bmp, Color.Black, new Rectangle(curveButton.X - 4, curveButton.Y - 4, 9, 9)));
            tv.Down(curveButton.X, curveButton.Y);
            tv.Up(curveButton.X, curveButton.Y);
            Assert.False(tv.GetCurve(1).Visible);
        }

        [Fact]
        public void TooltipsShowTheValuesUnderTheMouse()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.GetYScale(0).Text = "Pressure";
            tv.GetCurve(0).GetObject().SetMoveable((short)CCurveData.eCurveMove.mcAll);   // curves are hit only when moveable
            // The tooltip is a private field of CTrendView, so it is read through reflection.
            var tip = (LANTAVIA.Libraries.TrendLib.CTooltip)typeof(CTrendView).GetField("m_Tooltip", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(tv.View);
            // Six pixels left of the plot at y 5 is the Y scale, whose tooltip holds the data
            // maximum 9; over the curve at (5, 5) the tip shows the scale's text, and at (8, 2),
            // off the line, it is turned off.
            tv.Move(tv.Screen(0, 0).X - 6, tv.Screen(5, 5).Y, MouseButtons.None);
            tv.Snapshot();
            Assert.Contains("Data max\t :9", tip.GetToolTip(tv));
            tv.Move(tv.Screen(5, 5).X, tv.Screen(5, 5).Y, MouseButtons.None);
            tv.Snapshot();
            Assert.Equal("Pressure", tip.GetToolTip(tv));
            Assert.True(tip.Active);
            tv.Move(tv.Screen(8, 2).X, tv.Screen(8, 2).Y, MouseButtons.None);
            Assert.False(tip.Active);
        }

        [Fact]
        public void CursorFollowsTheRegionAndCanBeReplaced()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            // At x 20, over the left scale, the cursor is mcScaleL; at (8, 2), inside the plot
            // away from the line, it is the default.
            tv.Move(20, tv.Screen(5, 5).Y, MouseButtons.None);
            Assert.Equal(enumMouseCursor.mcScaleL, tv.View.OnSetCursor());
            tv.Move(tv.Screen(8, 2).X, tv.Screen(8, 2).Y, MouseButtons.None);
            Assert.Equal(enumMouseCursor.mcDefault, tv.View.OnSetCursor());
            // while dragging, the cursor tells the button and the place
            tv.Down(20, tv.Screen(5, 5).Y, MouseButtons.Right);
            tv.Move(20, tv.Screen(5, 6).Y, MouseButtons.Right);
            Assert.Equal(enumMouseCursor.mcScaleR, tv.View.OnSetCursor());
            tv.Up(20, tv.Screen(5, 6).Y, MouseButtons.Right);
            tv.Down(tv.Screen(5, 5).X, tv.Screen(5, 5).Y, MouseButtons.Middle);
            tv.Move(tv.Screen(6, 5).X, tv.Screen(6, 5).Y, MouseButtons.Middle);
            Assert.Equal(enumMouseCursor.mcTrendB, tv.View.OnSetCursor());
            tv.Up(tv.Screen(6, 5).X, tv.Screen(6, 5).Y, MouseButtons.Middle);
            var own = Cursors.Hand;
            Assert.True(tv.SetTrendCursor(enumMouseCursor.mcScaleL, own));
            // SetTrendCursor accepts a known cursor kind and refuses a number outside the enum;
            // afterwards the left scale shows the replacement.
            Assert.False(tv.SetTrendCursor((enumMouseCursor)99, own));
            tv.Move(20, tv.Screen(5, 5).Y, MouseButtons.None);
            Assert.Same(own, tv.Cursor);
        }

        [Fact]
        public void NothingMovesWhenNotInteractive()
        {
            var tv = TestViewer.Show();
            tv.LoadLine();
            tv.Interactive = false;
            tv.ReleaseKey = true;
            Assert.False(tv.ReleaseKey);        // refused at the demo level
            tv.Zoom = enumTrendZoom.tzZoom;
            tv.Drag(tv.Screen(2, 2), tv.Screen(6, 6));
            // With Interactive off, the zoom drag changes nothing, and x stays at 0 to 10.
            Assert.Equal(0, tv.GetXScale(0).Range.ActualMin);
            Assert.Equal(10, tv.GetXScale(0).Range.ActualMax);
        }
    }
}
