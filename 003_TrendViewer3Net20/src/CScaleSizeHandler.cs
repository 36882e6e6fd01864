/*
 * Lets the user resize a trend scale by dragging. Attach records the pressed scale, its scale
 * rectangle and an echo outline, and looks up the scale in the next row as a growth limit. Each
 * Move shifts the echo's far edge by the pointer's travel and stores the echo-to-scale ratio,
 * which Draw shows as a dotted outline. Detach on release multiplies the scale size by that ratio
 * and rearranges the list, while Cancel ends the drag without resizing. A non-null m_pScale marks
 * a drag in progress, so Move, Draw and Detach do nothing until Attach has run.
 */
using System;
using System.Drawing;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20 {
    class CScaleSizeHandler : CScaleHandler {

        #region Attributes

            /// <summary>
            /// Ratio of echo extent to scale rect height from the last Move; 0.0 means nothing was
            /// measured and Detach keeps the size.
            /// </summary>
            private double m_Resize;
            /// <summary>
            /// Last accepted pointer position, in rotated coordinates for rotated regions; Move
            /// measures each step's delta from it.
            /// </summary>
            private Point m_Point = new Point();
            private Point m_OffPoint = new Point();
            private CRectEx m_EchoRect = new CRectEx();
            private CRectEx m_DestRect = new CRectEx();
            /// <summary>
            /// Scale one row further in the same position, or null; its scale rect bottom caps how
            /// far the echo may grow.
            /// </summary>
            private CTrendScale m_pDestScale;

            private CTrendScaleList m_pScaleList;
        #endregion

        #region Construction ...
            internal CScaleSizeHandler(CTrendScaleList pScaleList) {
                m_pScaleList = pScaleList;
                m_Resize = 0.0;
            }

            internal void Dispose() {
            }

        #endregion

        #region Events related

            /// <summary>
            /// Überblendung der Skala in den Konstruktionsmodus
            /// einleiten
            /// </summary>
            private void Detach() {
                m_pScale.SetDragDrop(false);
                m_pScaleList.ArrangeScales();
                base.Detach();
            }

        internal override bool Cancel() {
            Detach();
            return true;
        }

        /// <summary>
        /// Skala zuordnen
        /// </summary>
        internal override bool Attach(Point point, ref CTrendScale pScale, uint releaseKey) {
                // Rejects a second drag while one is active, and scales that are not interactive.
                if (m_pScale != null | !pScale.GetInteractive()) {
                    return false;
                }

                m_pScale = pScale;
                m_Point = point;
                m_Resize = 0.0;

                m_MouseHandler.SetRelease(releaseKey);

                CScaleRegion Region = pScale.GetRegion();

                m_OffPoint.X = Region.X - point.X;
                m_OffPoint.Y = Region.Y - point.Y;

                m_Rect = Region;
                m_Rect = Region.GetScaleRect();
                m_EchoRect = Region.GetDragEcho();

                // The echo keeps the scale rect's extent across the drag axis: Left/Right for
                // rotated regions, Top/Bottom otherwise. The stored point is rotated to match
                // Move's coordinates.
                if (Region.GetRotated()) {
                    m_EchoRect.Left = m_Rect.Top;
                    m_EchoRect.Right = m_Rect.Bottom;
                    m_Point = Region.RotatePoint(point);
                } else {
                    m_EchoRect.Top = m_Rect.Top;
                    m_EchoRect.Bottom = m_Rect.Bottom;
                }
                m_pDestScale = GetDestinationScale(ref pScale);
                if (m_pDestScale != null) {
                    CScaleRegion DestRegion = m_pDestScale.GetRegion();
                    m_DestRect = DestRegion.GetScaleRect();
                }
                return true;
            }

        internal CTrendScale GetDestinationScale(ref CTrendScale srcScale) {

                CScalePosition position = srcScale.GetPosition();

                short inCol = position.GetPosInCol();

                // When bit value 2 is set in the in-column position there is no destination;
                // otherwise the scale at the same position one row further is searched.
                if ((inCol & 2) > 0) {
                    return null;
                }
                position.SetRow((short)(position.GetRow() + 1));
                return m_pScaleList.FindScale(position);
            }

        internal CTrendScale GetScale(ref CScalePosition position) {
            return null;
        }

        /// <summary>
        /// Skala abkoppeln
        /// </summary>
        internal override bool Detach(UInt32 keyState, Point point) {
            // Ends the drag only once no mouse key remains in keyState.
            if (CMouseHandler.IsMouseKey(keyState)) {
                return false;
            }

            if (m_pScale == null) {
                return false;
            }

            m_pScale.SetDragDrop(false);

            CScalePosition position = m_pScale.GetPosition();

            double size = m_pScale.GetSize();

            // Example: size 50 with m_Resize 1.2 becomes 60; with 0.0 (no Move ran) the size stays
            // 50.
            if (m_Resize != 0.0) {
                size *= m_Resize;
            } 

            m_pScaleList.ChangeScaleSize(ref m_pScale, size, false, false, null, false);
            m_pScaleList.ArrangeScales();
            m_pScale.ScalePosChanged();

            Detach();
            base.Detach();

            return true;
        }

        /// <summary>
        /// Skala im Konstruktionsmodus verschieben
        /// </summary>
        internal override bool Move(UInt32 keyState, Point point, CRectEx rect) {
            CScaleRegion Region;
            Point deltaPoint;

            if (m_pScale == null) {
                return false;
            }

            Region = m_pScale.GetRegion();

            deltaPoint = point;

            if (Region.GetRotated()) {
                deltaPoint = Region.RotatePoint(point);
                // delta is the pointer travel since the last accepted point; moving toward larger
                // X makes it negative and so grows Right.
                int delta = m_Point.X - deltaPoint.X;
                if (m_pDestScale != null && (m_EchoRect.Right - delta) > m_DestRect.Bottom) {
                        return false;
                }

                // Accepted only while the echo keeps a positive extent; otherwise neither the edge
                // nor m_Point moves, and further drag is measured from the old point.
                if ((m_EchoRect.Right - delta) > m_EchoRect.Left) {
                    m_EchoRect.Right -= delta;
                    m_Point = deltaPoint;
                }

                CRectEx scaleRect = Region.GetScaleRect();

                if (scaleRect.Height != 0) {
                    m_Resize = m_EchoRect.Width / (double)scaleRect.Height;
                }

            } else {
                // Example: Top 100, Bottom 200, scale height 100, m_Point.Y 150 and pointer at 170
                // give delta -20, Bottom 220 and m_Resize 1.2.
                int delta = m_Point.Y - deltaPoint.Y;
                // Refuses the move, leaving echo and ratio unchanged, if the new bottom would pass
                // the destination scale's rect bottom.
                if (m_pDestScale != null && (m_EchoRect.Bottom - delta) > m_DestRect.Bottom) {
                        return false;
                }

                if ((m_EchoRect.Bottom - delta) > m_EchoRect.Top) {
                    m_EchoRect.Bottom -= delta;
                    m_Point = deltaPoint;
                }
                CRectEx scaleRect = Region.GetScaleRect();

                if (scaleRect.Height != 0) {
                    m_Resize = m_EchoRect.Height / (double)scaleRect.Height;
                }
            }
            return true;
        }

        internal override void Draw(CTrendGraphics pdc) {
            CRectEx TempRect = new CRectEx();

            if (m_pScale == null) {
                return;
            }

            Pen pen = new Pen(Color.FromArgb(128, 128, 128));
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;

            pdc.DrawRectangle(pen, m_EchoRect.CloneAsRectangle());
        }
        #endregion
    }
}
