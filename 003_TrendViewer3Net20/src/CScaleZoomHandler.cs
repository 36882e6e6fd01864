/*
 * Zoom gesture on one scale, built on the scroll handler. Attach records the press pixel and
 * value, Move tracks the pointer, and Draw outlines the rectangle between the two points. Detach
 * sets the scale's current range from the press and release values. The two points are static, so
 * all instances share them.
 */
namespace TrendViewer3.Net20 {
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;

    using LANTAVIA.Libraries.TrendLib.MfcLib;
    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.Core.Generic;

    //============================================================================
    // CScaleZoomHandler - Class definition
    //============================================================================
    internal class CScaleZoomHandler : CScaleScrollHandler {
        private const uint cReleaseKey = 0;
        /// <summary>
        /// This static field is shared by all instances: it holds the press point set in Attach,
        /// and m_CurPoint holds the latest point from Move.
        /// </summary>
        private static Point m_Point = new Point();
        private static Point m_CurPoint = new Point();

        internal CScaleZoomHandler() : base() {
        }

        internal void Dispose() {
        }  //  Don't need to delete pointers

        internal static bool IsAttachKey(uint keyState) {
            return true;  //  Empty click attach
        }
        internal static bool IsReleaseKey(uint keyState) {
            return true;  //  Empty click release
        }

        internal override void Draw(CTrendGraphics pdc) {
            Pen blackDot = new Pen(Color.Black);
            blackDot.DashStyle = DashStyle.Dot;
            Pen whyteDot = new Pen(Color.White);
            whyteDot.DashStyle = DashStyle.Solid;

            // The two corners are normalized for either drag direction: press (50,80) and current
            // (20,30) give X 20, Y 30, width 30 and height 50.
            Rectangle rect =
              new Rectangle() {
                X = Math.Min(m_Point.X, m_CurPoint.X),
                Y = Math.Min(m_Point.Y, m_CurPoint.Y),
                Width = Math.Max(m_Point.X, m_CurPoint.X) - Math.Min(m_Point.X, m_CurPoint.X),
                Height = Math.Max(m_Point.Y, m_CurPoint.Y) - Math.Min(m_Point.Y, m_CurPoint.Y)
              };

            // The solid white outline is drawn first, so the gaps in the dotted black one show
            // white and the frame stays visible on dark and light plots.
            pdc.DrawRectangle(whyteDot, rect);
            pdc.DrawRectangle(blackDot, rect);
            blackDot.Dispose();
            whyteDot.Dispose();
        }

        /// <summary>
        /// The result of base.Attach is ignored, so m_Point is set even when the base refused, for
        /// example when the handler is already attached or the scale is not interactive. This
        /// method always returns false.
        /// </summary>
        internal override bool Attach(Point point, ref CTrendScale pScale, uint releaseKey) {
            //  prevent NULL pointers & inactive scale
            base.Attach(point, ref pScale, releaseKey);

            //  move plotter
            m_Point = point;
            return false;
        }

        internal override bool Detach(uint keyState, Point point) {
            //  not attached to this scale
            if (m_pScale == null) {
                return false;
            }

            //  prevents binary zoom
            if (m_pScale.GetBinary()) {
                // A binary scale ends the gesture here with true, and its range is left unchanged.
                return true;
            }

            //  detach point is ALWAYS MIN, since ZOOM works from cross formed by attach and detach point
            CVariantValue<double> value = m_pProjection.PixelToValue(point);
            // The new range is built from the release value and the press value m_Value. The scale
            // is then told about it with m_CurRange, the range that was backed up at Attach.
            CVariantValueRange range = m_pScale.GetCurRange();
            range.SetSafeMinMax(value, m_Value);
            m_pScale.SetCurRange(range);

            //  NOTE - ScCurRangeChanged cleans our pointers
            if (m_pScale != null) {
                m_pScale.ScCurRangeChanged(m_CurRange);
            }
            return true;
        }

        internal override bool Move(uint keyState, Point point, CRectEx rect) {
            //  save current point
            m_CurPoint = point;
            return true;
        }
    } // CScaleZoomHandler
} // namespace
