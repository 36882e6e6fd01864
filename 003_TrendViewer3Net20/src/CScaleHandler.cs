/*
 * Base for mouse handlers that bind to a single trend scale. A handler counts as attached while
 * m_pScale is non-null, and Detach clears only that reference. While attached,
 * CaptureCursorPreMove pulls the pointer back into m_Rect, the scale rectangle that the scroll
 * handler's Attach stores.
 */
namespace TrendViewer3.Net20 {
    using System.Drawing;

    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.TrendLib.MfcLib;

    //============================================================================
    // CScaleHandler - Class definition
    //============================================================================
    internal abstract class CScaleHandler : CInteractionHandler {
        protected internal CTrendScale m_pScale;
        protected internal CRectEx m_Rect = new CRectEx();

        internal CScaleHandler() : base() {
            m_pScale = null;
        }

        internal void Dispose() {
        } //  Don't need to delete pointers

        internal bool Attach(Point point, ref CTrendScale pScale, bool useRelease) {
            // A false useRelease passes release key 0, and a true one passes the handler's own
            // GetDefReleaseKey.
            return Attach(point, ref pScale, (uint)(useRelease ? GetDefReleaseKey() : 0));
        }

        internal override void CaptureCursorPreMove(ref Point point) {
            //  block not our actions
            if (m_pScale == null) {
                return;
            }

            //  capture point in scales rect
            if (m_Rect.PtInRect(point)) {
                return;
            }
            // A point outside the rectangle is replaced by Capture's result, so later moves are
            // computed as if the pointer had stayed on the scale.
            point = m_Rect.Capture(point);
        }

        internal override bool IsAttached() {
            return m_pScale != null;
        }

        internal abstract bool Attach(Point point, ref CTrendScale pScale, uint releaseKey);
        protected internal void Detach() { //  do NOT release m_pScale, m_Cur on MouseUp
            m_pScale = null;
        }

    } // CScaleHandler
} // namespace
