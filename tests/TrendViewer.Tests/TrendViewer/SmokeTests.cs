using System.Drawing;
using System.Windows.Forms;
using Xunit;

namespace TrendViewer.Tests.TrendViewer
{
    public class SmokeTests
    {
        [Fact]
        public void ControlDraws()
        {
            using (var form = new Form())
            {
                var tv = new TrendViewer3.Net20.TrendViewer();
                tv.Size = new Size(400, 300);
                form.Controls.Add(tv);
                form.Show();
                var bmp = new Bitmap(400, 300);
                tv.DrawToBitmap(bmp, new Rectangle(0, 0, 400, 300));
                bmp.Save("/tmp/tv.png");
            }
        }
    }
}
