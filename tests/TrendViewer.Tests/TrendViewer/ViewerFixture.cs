/*
 * Hosts a trend viewer subclass on a real 600x400 form and feeds mouse events straight into its
 * protected handlers, so tests drive it without real input. Show builds and shows the viewer, and
 * CloseAll disposes every open form afterwards. LoadLine sets up scales and data, and Screen turns
 * data coordinates into pixels so clicks can be aimed. Reflection reads private fields to reach
 * the inner view and its button list.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TrendViewer3.Net20;

namespace TrendViewer.Tests.TrendViewer
{
    // A TrendViewer on a shown form; mouse events go in as the form would send them.
    internal class TestViewer : TrendViewer3.Net20.TrendViewer
    {
        public Form Host;
        public int Invalidations;

        public static TestViewer Show(int curves = 1, int yScales = 1)
        {
            var tv = new TestViewer { Size = new Size(600, 400) };
            tv.Host = new Form { ClientSize = new Size(600, 400) };
            tv.Host.Controls.Add(tv);
            tv.Curves = curves;
            tv.YScales = yScales;
            tv.Host.Show();
            // The handler is attached after Show, so the counter starts at zero once the form is
            // up.
            tv.Invalidated += (s, e) => tv.Invalidations++;
            return tv;
        }

        public static void CloseAll()
        {
            // The forms are copied to a list first, because disposing a form removes it from
            // OpenForms while it is being enumerated.
            foreach (Form form in new System.Collections.Generic.List<Form>(Application.OpenForms.Cast<Form>()))
                form.Dispose();
        }

        public Bitmap Snapshot()
        {
            var bmp = new Bitmap(Width, Height);
            DrawToBitmap(bmp, new Rectangle(0, 0, Width, Height));
            return bmp;
        }

        public void Down(int x, int y, MouseButtons b = MouseButtons.Left) { OnMouseDown(new MouseEventArgs(b, 1, x, y, 0)); }
        public void Move(int x, int y, MouseButtons b = MouseButtons.Left) { OnMouseMove(new MouseEventArgs(b, 0, x, y, 0)); }
        public void Up(int x, int y, MouseButtons b = MouseButtons.Left) { OnMouseUp(new MouseEventArgs(b, 1, x, y, 0)); }

        public void Drag(Point from, Point to)
        {
            Down(from.X, from.Y);
            // One midpoint move is sent between press and release, e.g. (0,0) to (10,21) gives
            // (5,10) with integer division.
            Move((from.X + to.X) / 2, (from.Y + to.Y) / 2);
            Move(to.X, to.Y);
            Up(to.X, to.Y);
        }

        // ten points y = x on curve 0, X and Y scale ranges 0..10
        public void LoadLine()
        {
            GetXScale(0).Type = enumScaleTypes.tsDecimal;
            GetXScale(0).Range.ActualMin = 0;
            GetXScale(0).Range.ActualMax = 10;
            GetYScale(0).Range.ActualMin = 0;
            GetYScale(0).Range.ActualMax = 10;
            var x = new double[10];
            var y = new double[10];
            for (int i = 0; i < 10; i++) { x[i] = i; y[i] = i; }
            GetCurve(0).Data.AddXData(x, 10);
            GetCurve(0).Data.AddYData(y, new int[10], false, 10);
            // Renders the control once; the bitmap itself is not used.
            Snapshot();
        }

        public Point Screen(double x, double y)
        {
            int sx = 0, sy = 0, other = 0;
            // CalculatePoint fills both coordinates, so the unused axis of each scale goes into
            // the throwaway `other`.
            GetXScale(0).CalculatePoint(x, ref sx, ref other);
            GetYScale(0).CalculatePoint(y, ref other, ref sy);
            return new Point(sx, sy);
        }

        internal CTrendView View
        {
            // GetField returns null if the private field does not exist, so this getter then
            // throws.
            get { return (CTrendView)typeof(TrendViewer3.Net20.TrendViewer).GetField("m_TrendView", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(this); }
        }

        internal CButtonList Buttons
        {
            get { return (CButtonList)typeof(CTrendView).GetField("m_ButtonList", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(View); }
        }

        public static Point Center(CTrendButton button)
        {
            var r = button.GetRegion().GetRect();
            return new Point(r.Left + r.Width / 2, r.Top + r.Height / 2);
        }

        public static int CountColor(Bitmap bmp, Color color, Rectangle area)
        {
            int count = 0;
            // The area is clipped to the bitmap, so a fully outside area gives 0. Comparing ToArgb
            // values matches named and plain colours with the same ARGB value.
            for (int x = Math.Max(0, area.Left); x < Math.Min(bmp.Width, area.Right); x++)
                for (int y = Math.Max(0, area.Top); y < Math.Min(bmp.Height, area.Bottom); y++)
                    if (bmp.GetPixel(x, y).ToArgb() == color.ToArgb()) count++;
            return count;
        }
    }
}
