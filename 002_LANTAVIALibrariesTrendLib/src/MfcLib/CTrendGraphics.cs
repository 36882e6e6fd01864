/*
 * Defines an abstract drawing surface for trend rendering and one implementation, CGDIGraphics,
 * that forwards every call to a System.Drawing.Graphics supplied at construction or later through
 * SetDC. The point buffer lives in the base class: AllocPoints creates a CGDIPoint, callers fill
 * it by index, and DrawLines draws it. The virtual members of the base class return null or false
 * or do nothing unless overridden, and the GDI implementation leaves Init and Render at those
 * defaults and returns 0 from Text.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

// MFC
namespace LANTAVIA.Libraries.TrendLib.MfcLib
{
    public abstract class CTrendGraphics
    {
        /// <summary>
        /// Shared point buffer; null until AllocPoints or the Points setter fills it.
        /// </summary>
        protected CCurvePoint2D m_Points;

        public abstract Matrix Transform { get; set; }
        public abstract System.Drawing.Region Clip { get; set; }
        public abstract System.Drawing.Drawing2D.CompositingQuality CompositingQuality { get; set; }
        public abstract System.Drawing.Drawing2D.InterpolationMode InterpolationMode { get; set; }
        public abstract System.Drawing.Drawing2D.PixelOffsetMode PixelOffsetMode { get; set; }
        public abstract System.Drawing.Drawing2D.SmoothingMode SmoothingMode { get; set; }

        public abstract CCurvePoint2D Points { get; set; }

        public abstract void AllocPoints(long count);

        public abstract int Text();

        public abstract void DrawString(String s, Font font, Brush brush, RectangleF layoutRectangle, StringFormat format);
        public abstract void DrawString(String s, Font font, Brush brush, PointF point);
        public abstract void DrawString(String s, Font font, Brush brush, PointF point, StringFormat format);

        public abstract SizeF MeasureString(String text, Font font);

        public abstract void DrawLine(Pen pen, Point pt1, Point pt2);
        public abstract void DrawLine(Pen pen, int x1, int y1, int x2, int y2);
        public abstract void DrawLines(Pen pen, System.Drawing.Point[] points);
        public abstract void DrawLines(Pen pen, CCurvePoint2D points);
        public abstract void DrawPolygon(Pen pen, System.Drawing.Point[] points);
        public abstract void DrawCurve(Pen pen, System.Drawing.Point[] points, int offset, int numberOfSegments, float tension);
        public abstract void DrawPath(Pen pen, System.Drawing.Drawing2D.GraphicsPath path);
        public abstract void FillPolygon(Brush brush, System.Drawing.Point[] points);
        public abstract void FillRectangle(Brush brush, Rectangle rect);
        public abstract void FillRectangle(Brush brush, int x, int y, int width, int height);
        public abstract void DrawRectangle(Pen pen, int x, int y, int width, int height);
        public abstract void DrawRectangle(Pen pen, Rectangle rect);

        public abstract void DrawImageUnscaledAndClipped(Image image, Rectangle rect);
        public abstract void DrawImage(Image image, Rectangle destRect, Rectangle srcRect, GraphicsUnit srcUnit);
        public abstract void DrawImage(Image image, int x, int y, float width, float height);
        public abstract void DrawIcon(Icon icon, Rectangle targetRect);

        public abstract void RotateTransform(float angle);
        public abstract void TranslateTransform(float dx, float dy);

        public abstract IntPtr GetHdc();

        public void Dispose()
        {
        }

        /// <summary>
        /// Does nothing when no buffer has been allocated, and the reference is kept afterwards.
        /// </summary>
        public void DisposePoints()
        {
            if (m_Points != null)
            {
                m_Points.Dispose();
            }
        }

        /// <summary>
        /// Default for surfaces without a Graphics object: null here, and SetDC ignores its
        /// argument.
        /// </summary>
        public virtual System.Drawing.Graphics GetDC()
        {
            return null;
        }

        public virtual void SetDC(System.Drawing.Graphics pDc)
        {
		}

        public virtual System.Drawing.Drawing2D.GraphicsState Save()
        {
            return null;
        }

		public virtual void Restore(System.Drawing.Drawing2D.GraphicsState gstate)
		{
		}

        /// <summary>
        /// Returns false here, so callers get false from any surface that does not override it;
        /// CGDIGraphics keeps this default.
        /// </summary>
        public virtual bool Init(UserControl userCtrl)
		{
			return false;
		}

        public virtual void Render()
		{
		}

	} // CTrendGraphics


	public class CGDIGraphics : CTrendGraphics
	{
        /// <summary>
        /// The Graphics object that every drawing call forwards to; this class never disposes it,
        /// so whoever created it keeps ownership.
        /// </summary>
        protected System.Drawing.Graphics m_MemDC;

        public CGDIGraphics(System.Drawing.Graphics cDC)
		{
            m_MemDC = cDC;
		}

		public void Dispose()
		{
		}

        /// <summary>
        /// Helpers for creating the Graphics passed to the constructor, over an image or over a
        /// window handle; the caller disposes the result.
        /// </summary>
        public static System.Drawing.Graphics FromImage(Image image)
        {
            return Graphics.FromImage(image);
        }

        public static System.Drawing.Graphics FromHwnd(IntPtr hwnd)
        {
            return Graphics.FromHwnd(hwnd);
        }

        public override Graphics GetDC()
        {
            return m_MemDC;
        }

		/// <summary>
		/// Swapping the target lets one wrapper draw onto different surfaces while the point buffer
		/// stays in place.
		/// </summary>
		public override void SetDC(System.Drawing.Graphics pDc)
		{
			m_MemDC = pDc;
		}

        /// <summary>
        /// The returned state must be given back to Restore on the same Graphics, and restoring it
        /// also drops any states saved after it.
        /// </summary>
        public override System.Drawing.Drawing2D.GraphicsState Save()
        {
            return m_MemDC.Save();
        }

		public override void Restore(System.Drawing.Drawing2D.GraphicsState gstate)
		{
			m_MemDC.Restore(gstate);
		}

        public override System.Drawing.Drawing2D.Matrix Transform
        {
            // Graphics.Transform returns a copy, so changing the returned matrix has no effect
            // until it is assigned back through the setter.
            get { return m_MemDC.Transform; }
            set { m_MemDC.Transform = value;  }
        }

        public override System.Drawing.Region Clip
        {
            // Likewise, Clip returns a copy of the clipping region.
            get { return m_MemDC.Clip; }
            set { m_MemDC.Clip = value; }
        }

        public override System.Drawing.Drawing2D.CompositingQuality CompositingQuality
        {
            get { return m_MemDC.CompositingQuality; }
            set { m_MemDC.CompositingQuality = value; }
        }

        public override System.Drawing.Drawing2D.InterpolationMode InterpolationMode
        {
            get { return m_MemDC.InterpolationMode; }
            set { m_MemDC.InterpolationMode = value; }
        }

        public override System.Drawing.Drawing2D.PixelOffsetMode PixelOffsetMode
        {
            get { return m_MemDC.PixelOffsetMode; }
            set { m_MemDC.PixelOffsetMode = value; }
        }

        public override System.Drawing.Drawing2D.SmoothingMode SmoothingMode
        {
            get { return m_MemDC.SmoothingMode; }
            set { m_MemDC.SmoothingMode = value; }
        }

        public override CCurvePoint2D Points
        {
            get { return m_Points; }
            set { m_Points = value; }
        }

        public override void AllocPoints(long count)
        {
            // Replaces any earlier buffer without disposing it; every slot starts at (0,0).
            m_Points = new CGDIPoint(count);
        }

        public override int Text()
        {
            return 0;
        }

        public override void DrawString(String s, Font font, Brush brush, RectangleF layoutRectangle, StringFormat format)
        {
            m_MemDC.DrawString(s, font, brush, layoutRectangle, format);
        }

        public override void DrawString(String s, Font font, Brush brush, PointF point, StringFormat format)
        {
            m_MemDC.DrawString(s, font, brush, point, format);
        }

        public override void DrawString(String s, Font font, Brush brush, PointF point)
        {
            m_MemDC.DrawString(s, font, brush, point);
        }

        public override SizeF MeasureString(String text, Font font)
        {
            return m_MemDC.MeasureString(text, font);
        }

        public override void DrawLine(Pen pen, int x1, int y1, int x2, int y2)
        {
            m_MemDC.DrawLine(pen, x1, y1, x2, y2);
        }

        public override void DrawLine(Pen pen, Point pt1, Point pt2)
        {
            m_MemDC.DrawLine(pen, pt1, pt2);
        }

        public override void DrawLines(Pen pen, CCurvePoint2D points)
        {
            // Passes the whole buffer array as it is, so every allocated slot becomes a vertex,
            // and slots never set stay at (0,0).
            m_MemDC.DrawLines(pen, points.GDIPoints);
        }

        public override void DrawLines(Pen pen, System.Drawing.Point[] points)
        {
            // An empty or single-point array forms no line segment, so the call is skipped.
            if (points.Length <= 1)
            {
                return;
            }

            m_MemDC.DrawLines(pen, points);
        }
        
        public override void DrawPolygon(Pen pen, System.Drawing.Point[] points)
        {
            // Same early return for polygons.
            if (points.Length <= 1)
            {
                return;
            }

            m_MemDC.DrawPolygon(pen, points);
        }

        public override void DrawCurve(Pen pen, System.Drawing.Point[] points, int offset, int numberOfSegments, float tension)
        {
            // offset picks the starting point and numberOfSegments how many segments follow it;
            // tension 0 gives straight segments, and larger values bend the cardinal spline more.
            m_MemDC.DrawCurve(pen, points, offset, numberOfSegments, tension);
        }

        public override void DrawPath(Pen pen, System.Drawing.Drawing2D.GraphicsPath path)
        {
            m_MemDC.DrawPath(pen, path);
        }

        public override void FillPolygon(Brush brush, System.Drawing.Point[] points)
        {
            // Zero or one point is skipped, as in DrawPolygon.
            if (points.Length <= 1)
            {
                return;
            }

            m_MemDC.FillPolygon(brush, points);
        }

        public override void FillRectangle(Brush brush, Rectangle rect)
        {
            m_MemDC.FillRectangle(brush, rect);
        }

        public override void FillRectangle(Brush brush, int x, int y, int width, int height)
        {
            m_MemDC.FillRectangle(brush, x, y, width, height);
        }

        public override void DrawRectangle(Pen pen, int x, int y, int width, int height)
        {
            m_MemDC.DrawRectangle(pen, x, y, width, height);
        }

        public override void DrawRectangle(Pen pen, Rectangle rect)
        {
            m_MemDC.DrawRectangle(pen, rect);
        }

        public override void DrawImageUnscaledAndClipped(Image image, Rectangle rect)
        {
            // Draws the image at its own size at the rectangle's position and cuts off whatever
            // falls outside the rectangle.
            m_MemDC.DrawImageUnscaledAndClipped(image, rect);
        }

        public override void DrawImage(Image image, Rectangle destRect, Rectangle srcRect, GraphicsUnit srcUnit)
        {
            // srcRect picks the part of the image, measured in srcUnit, that is scaled into
            // destRect.
            m_MemDC.DrawImage(image, destRect, srcRect, srcUnit);
        }

        public override void DrawImage(Image image, int x, int y, float width, float height)
        {
            m_MemDC.DrawImage(image, x, y, width, height);
        }

        public override void DrawIcon(Icon icon, Rectangle targetRect)
        {
            m_MemDC.DrawIcon(icon, targetRect);
        }

        public override void RotateTransform(float angle)
        {
            // The angle is in degrees and is prepended to the current transform, as Graphics does
            // by default.
            m_MemDC.RotateTransform(angle);
        }

        public override void TranslateTransform(float dx, float dy)
        {
            m_MemDC.TranslateTransform(dx, dy);
        }

        public override IntPtr GetHdc()
        {
            // While the device context is held, the Graphics rejects further drawing until
            // ReleaseHdc is called on it; GetDC gives access to that Graphics.
            return m_MemDC.GetHdc();
        }

	} // CGDIGraphics

} // MfcLib
