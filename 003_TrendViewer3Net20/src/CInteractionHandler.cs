/*
 * Abstract base for mouse-driven interactions on a trend view. Derived handlers report whether
 * they are attached, handle moves within a bounding rectangle and detach on a key state. They may
 * also override the cursor-capture, drawing and cancel hooks, which by default do nothing.
 */
using System.Drawing;

using LANTAVIA.Libraries.TrendLib.MfcLib;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    abstract class CInteractionHandler
    {
        internal CInteractionHandler()
        {
            m_CurCursor = enumMouseCursor.mcUnknown;
        }

        abstract internal bool IsAttached();

        internal virtual uint GetDefReleaseKey()
        {
            return 0;
        }

        internal abstract bool Detach(uint keyState, Point point);
        internal abstract bool Move(uint keyState, Point point, CRectEx rect);

        internal virtual void SetCursorRegion(CRectEx region)
        { }

        internal virtual void CaptureCursorPreMove(ref Point point)
        { }

        internal virtual void CaptureCursorPostMove(ref Point point)
        { }

        virtual internal void Draw(CTrendGraphics pdc)
        { }
        internal virtual bool Cancel()
        { return false; }

        /// <summary>
        /// Each handler owns its own CMouseHandler, created with a release key of 0.
        /// </summary>
        protected internal CMouseHandler m_MouseHandler = new CMouseHandler();

        protected internal enumMouseCursor m_CurCursor = enumMouseCursor.mcUnknown;

        /// <summary>
        /// Stores the given cursor as the current one and returns it unchanged; overrides can
        /// return a different cursor.
        /// </summary>
        internal virtual enumMouseCursor GetCurCursor(enumMouseCursor curCursor)
        {
            m_CurCursor = curCursor;
            return m_CurCursor;
        }
    }
}
