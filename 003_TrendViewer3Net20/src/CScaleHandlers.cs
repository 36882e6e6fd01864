/*
 * Holds the mouse handlers of one scale gesture, one per affected scale, plus the mode in
 * m_Handler that decides how mouse events reach them. The two Attach overloads choose the mode
 * from key state and button, create handlers through AttachScale and append them. Move, the cursor
 * capture calls, Draw and GetCurCursor then forward to the list, several of them to the first
 * entry only. Cancel ends the gesture through DeleteHandler, which empties the list and resets the
 * mode that IsAttached checks; Detach does the same unless a single scroll still has a key down.
 */
namespace TrendViewer3.Net20 {
    using System.Drawing;
    using System.Collections.Generic;

    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.TrendLib.MfcLib;

    //============================================================================
    // CScaleHandlers - Class implementation
    //============================================================================
    internal class CScaleHandlers : List<CScaleHandler> {

        internal enum eTypes {
            shNoHandler = 0,
            shScrollSingle,
            shScrollAll,
            shZoom,
            shDrag,
            shSize
        }

        private eTypes m_Handler;

        internal CScaleHandlers() : base(33) {
            m_Handler = eTypes.shNoHandler;
        }

        internal void Dispose() {
        }

        private bool IsNoHandler() {
            return m_Handler == eTypes.shNoHandler;
        }

        private bool IsZoom() {
            return m_Handler == eTypes.shZoom;
        }

        private bool IsScrollSingle() {
            return m_Handler == eTypes.shScrollSingle;
        }

        private bool IsScrollAll() {
            return m_Handler == eTypes.shScrollAll;
        }

        private bool IsDrag() {
            return m_Handler == eTypes.shDrag;
        }

        /// <summary>
        /// The handler is added to the list before its Attach runs and stays there whatever Attach
        /// returns, so Count counts created handlers, not successful attaches. An unknown type
        /// creates nothing and returns false.
        /// </summary>
        private bool AttachScale(short type, Point point, ref CTrendScale pScale, CTrendScaleList scaleList, bool useRelease) {
            //  attach scale
            CScaleHandler pHandler = null;
            switch (type) {
                case (short)eTypes.shScrollSingle:
                case (short)eTypes.shScrollAll:
                    pHandler = new CScaleScrollHandler();
                    break;
                case (short)eTypes.shZoom:
                    pHandler = new CScaleZoomHandler();
                    break;
                case (short)eTypes.shDrag:
                    pHandler = new CScaleDragHandler(scaleList);
                    break;
                case (short)eTypes.shSize:
                    pHandler = new CScaleSizeHandler(scaleList);
                    break;
                default:
                    return false;
            }
            Add(pHandler);
            return pHandler.Attach(point, ref pScale, useRelease);
        }

        /// <summary>
        /// Single-scale attach: with useRelease set and the scroll release key not held, button 3
        /// selects shSize and any other button selects shDrag. In every other case the mode stays
        /// shScrollSingle.
        /// </summary>
        internal bool Attach(uint keyState, Point point, ref CTrendScale pScale, CTrendScaleList scaleList, short button, bool useRelease) {
            //  se default handlers
            m_Handler = eTypes.shScrollSingle;

            //  set handler via key state
            if (useRelease & !CScaleScrollHandler.IsReleaseKey(keyState)) {
                if (!CScaleScrollHandler.IsAttachKey(keyState)) {
                    return false;
                }
                if (button == 3) {
                    //  MBUTTONDBLCLK
                    m_Handler = eTypes.shSize;
                }
                else {
                    //  LBUTTONDBLCLK | RBUTTONDBLCLK 
                    m_Handler = eTypes.shDrag;
                }
            }

            return AttachScale((short)m_Handler, point, ref pScale, scaleList, useRelease);
        }

        private void DeleteHandler() {
            Clear();
            m_Handler = eTypes.shNoHandler;
        }

        /// <summary>
        /// All-scales attach: the mode is shZoom when forceZoom is set, or when useRelease is set,
        /// because CScaleZoomHandler.IsReleaseKey returns true for any key state. Otherwise the
        /// mode is shScrollAll.
        /// </summary>
        internal bool Attach(uint keyState, Point point, CTrendScaleList scaleList, bool useRelease, bool forceZoom) {
            //  set default handler
            m_Handler = eTypes.shScrollAll;

            //  set handler via key state
            if ((useRelease & CScaleZoomHandler.IsReleaseKey(keyState)) | forceZoom) {
                if (!CScaleZoomHandler.IsAttachKey(keyState)) {
                    // A refused zoom drops the mode only when no handlers from an earlier attach
                    // are left in the list.
                    if (Count == 0) {
                        m_Handler = eTypes.shNoHandler;
                    }
                    return false;
                }
                m_Handler = eTypes.shZoom;
            }

            bool anyAttached = false;
            for (int i = 0; i < scaleList.GetCount(); i++) {
                CTrendScale pScale = scaleList.GetScale(i);
                // The non-short-circuit | makes AttachScale run for every scale even after one has
                // returned true, so each scale gets its own handler.
                anyAttached = anyAttached | AttachScale((short)m_Handler, point, ref pScale, scaleList, useRelease);
            }
            // An empty scale list adds no handler, and the mode falls back to shNoHandler so
            // IsAttached reports false.
            if (Count == 0) {
                m_Handler = eTypes.shNoHandler;
            }
            return anyAttached;
        }

        /// <summary>
        /// Attachment is judged by the mode, not by Count, so it stays true even if every handler's
        /// Attach returned false.
        /// </summary>
        internal bool IsAttached() {
            //  hmm, sometimes strange mouse sequence leads to scrolling without ANY mouse key released
            return !(m_Handler == eTypes.shNoHandler);
        }

        internal void SetCursorRegion(CRectEx region) {
            m_Region = region;
        }

        private CRectEx m_Region = new CRectEx();
        /// <summary>
        /// With two or more handlers, as in scroll-all or zoom over several scales, the point is
        /// clamped into the region from SetCursorRegion instead of into a single scale's rectangle.
        /// </summary>
        internal void CaptureCursorPreMove(ref Point point) {
            //  capture cursor in current axis rect only for scrolling them all
            if (Count > 1) {
                //  capture point in scales rect
                if (m_Region.PtInRect(point)) {
                    return;
                }
                point = m_Region.Capture(point);
                return;
            }
            //  no special pointing for size/zoom/drag
            if (!IsScrollSingle()) {
                return;
            }

            //  call capture cursor only for single scroller
            CScaleHandler pHandler = this[0];
            if (pHandler != null) {
                pHandler.CaptureCursorPreMove(ref point);
            }
        }

        internal void CaptureCursorPostMove(ref Point point) {
            //NOTE: inverse zoom mode won't be mutally excluded in SCALES, but may be excluded in axis;
            //  so, any size mouse-scale-process will be just ignored via some scale
            if (Count == 0) {
                return;
            }
            CScaleHandler pHandler = this[0];
            if (pHandler != null) {
                pHandler.CaptureCursorPostMove(ref point);
            }
        }

        internal void Draw(CTrendGraphics pdc) {
            if (IsNoHandler() | IsScrollSingle()) {
                return;
            }
            // Only the first handler draws. For zoom this is enough, because CScaleZoomHandler
            // keeps its corner points in static fields shared by all instances, so every zoom
            // handler would draw the same rectangle.
            CScaleHandler pHandler = this[0];
            pHandler.Draw(pdc);
        }

        internal bool Cancel() {
            if (!(IsZoom() | IsDrag())) {
                return false;
            }

            for (int i = 0; i < Count; i++) {
                CScaleHandler pHandler = this[i];
                pHandler.Cancel();
            }

            DeleteHandler();
            return true;
        }

        internal enumMouseCursor GetCurCursor(enumMouseCursor cursor) {
            enumMouseCursor pCursor = enumMouseCursor.mcTrans;  //  NOTE: all allocated handlers have SAME cursor
            // A single scroll keeps the handler's own scale cursor. Scroll-all maps the L, R and B
            // scale cursors to the matching trend cursors, and any other cursor passes through
            // unchanged. With no handlers the result is mcTrans.
            if (Count > 0 && this[0] != null) {
                pCursor = this[0].GetCurCursor(cursor);
                if (IsScrollSingle()) {
                    return pCursor;
                }

                //  m_Handler is scroll all
                if (IsScrollAll()) {
                    //  axis are in scroll mode, reset to trend scroll
                    if (pCursor == enumMouseCursor.mcScaleL) {
                        pCursor = enumMouseCursor.mcTrendL;
                    }
                    else if (pCursor == enumMouseCursor.mcScaleR) {
                        pCursor = enumMouseCursor.mcTrendR;
                    }
                    else if (pCursor == enumMouseCursor.mcScaleB) {
                        pCursor = enumMouseCursor.mcTrendB;
                    }
                }
            }
            return pCursor;
        }

        internal bool Detach(uint keyState, Point point) {
            if (!IsAttached()) {
                return false;
            }

            bool atSelec = false;
            CScaleHandler pHandler = null;
            // Each handler is detached with |, so none is skipped, and the result is true if any
            // of them returned true.
            for (int i = 0; i < Count; i++) {
                pHandler = this[i];
                atSelec = atSelec | pHandler.Detach(keyState, point);
            }

            //  NOTE: first SIZER and DRAG remain until RButton already down
            if (!IsScrollSingle() | !CMouseHandler.IsMouseKey(keyState)) {
                // The handlers are kept only in single-scroll mode while CMouseHandler.IsMouseKey
                // still sees a key in keyState. Every other case empties the list and resets the
                // mode.
                DeleteHandler();
            }

            return atSelec;
        }

        /// <summary>
        /// A move is forwarded only while a mouse key is held. Every handler gets it, and the
        /// result is true whatever the handlers return.
        /// </summary>
        internal bool Move(uint keyState, Point point, CRectEx rect) {
            if (Count == 0) {
                return false;
            }
            if (!CMouseHandler.IsMouseKey(keyState)) {
                return false;
            }

            for (int i = 0; i < Count; i++) {
                CScaleHandler pHandler = this[i];
                pHandler.Move(keyState, point, rect);
            }
            return true;
        }
    }
}
