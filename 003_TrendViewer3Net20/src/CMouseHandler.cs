/*
 * Interprets Win32-style mouse key-state bit masks for the interaction handlers. Each instance
 * stores a release-key mask that is ORed into every button test. IsLButton and its siblings
 * therefore succeed only when the button bit and all release-key bits are set. SetButtonFlags and
 * ResetButtonFlags translate a WinForms MouseButtons value into these bits in a flag word owned by
 * the caller.
 */
using System.Windows.Forms;

namespace TrendViewer3.Net20
{
    class CMouseHandler
    {
        // Bit masks for the mouse and virtual-key states
        public const int MK_LBUTTON = 0x0001;
        public const int MK_RBUTTON = 0x0002;
        public const int MK_SHIFT = 0x0004;
        public const int MK_CONTROL = 0x0008;
        public const int MK_MBUTTON = 0x0010;
        public const int MK_XBUTTON1 = 0x0020;
        public const int MK_XBUTTON2 = 0x0040;

        internal CMouseHandler()
        {
            m_ReleaseKey = 0;
        }

        internal CMouseHandler(uint releaseKey)
        {
            m_ReleaseKey = releaseKey;
        }

        /// <summary>
        /// Counts only the left, right and middle buttons, not the X buttons or modifiers. For
        /// example, 0x0004 (Shift alone) gives false and 0x0006 gives true.
        /// </summary>
        internal static bool IsMouseKey(uint keyState)
        {
            return ((keyState & (MK_LBUTTON | MK_RBUTTON | MK_MBUTTON)) != 0L);
        }

        internal void SetRelease(uint releaseKey)
        {
            m_ReleaseKey = releaseKey;
        }

        /// <summary>
        /// True when every bit of the release key is present in keyState. With the default release
        /// key of 0, this is always true.
        /// </summary>
        internal virtual bool IsReleased(uint keyState)
        {
            return ((keyState & m_ReleaseKey) == m_ReleaseKey);
        }

        /// <summary>
        /// All bits of keyMask must be set, not just one. With mask 0x0009 (left plus control),
        /// keyState 0x0001 fails and 0x0009 passes.
        /// </summary>
        internal virtual bool IsButton(uint keyState, uint keyMask)
        {
            return ((keyState & keyMask) == keyMask);
        }

        internal virtual bool IsLButton(uint keyState)
        {
            return IsButton(keyState, (uint)MK_LBUTTON | m_ReleaseKey);
        }

        internal virtual bool IsRButton(uint keyState)
        {
            return IsButton(keyState, (uint)MK_RBUTTON | m_ReleaseKey);
        }

        internal virtual bool IsMButton(uint keyState)
        {
            return IsButton(keyState, (uint)MK_MBUTTON | m_ReleaseKey);
        }

        /// <summary>
        /// Needs the left and right buttons held together, plus any release-key bits.
        /// </summary>
        internal virtual bool IsLRButton(uint keyState)
        {
            return IsButton(keyState, (uint)(MK_LBUTTON | MK_RBUTTON) | m_ReleaseKey);
        }

        internal virtual bool IsX1Button(uint keyState)
        {
            return IsButton(keyState, (uint)MK_XBUTTON1 | m_ReleaseKey);
        }

        internal virtual bool IsX2Button(uint keyState)
        {
            return IsButton(keyState, (uint)MK_XBUTTON2 | m_ReleaseKey);
        }

        internal virtual bool IsZButton(uint keyState)
        {
            return IsButton(keyState, (uint)MK_LBUTTON | m_ReleaseKey);
        }

        /// <summary>
        /// Compares nButtons with each single value, so only a single-button value sets a bit. A
        /// combination such as Left|Right matches no check and leaves buttonFlags unchanged.
        /// Existing bits survive because the result is ORed in.
        /// </summary>
        public void SetButtonFlags(ref uint buttonFlags, MouseButtons nButtons)
        {
            uint nFlags = 0;

            if (nButtons == MouseButtons.Left)
                nFlags |= MK_LBUTTON;
            if (nButtons == MouseButtons.Middle)
                nFlags |= MK_MBUTTON;
            if (nButtons == MouseButtons.Right)
                nFlags |= MK_RBUTTON;
            if (nButtons == MouseButtons.XButton1)
                nFlags |= MK_XBUTTON1;
            if (nButtons == MouseButtons.XButton2)
                nFlags |= MK_XBUTTON2;

            buttonFlags |= nFlags;
        }

        /// <summary>
        /// XOR flips the button bit, so the bit should be set when this is called. For a button not
        /// in nFlags, the call would set the bit instead of clearing it.
        /// </summary>
        public void ResetButtonFlags(ref uint nFlags, MouseButtons nButtons)
        {
            if (nButtons == MouseButtons.Left)
                nFlags ^= MK_LBUTTON;
            if (nButtons == MouseButtons.Middle)
                nFlags ^= MK_MBUTTON;
            if (nButtons == MouseButtons.Right)
                nFlags ^= MK_RBUTTON;
            if (nButtons == MouseButtons.XButton1)
                nFlags ^= MK_XBUTTON1;
            if (nButtons == MouseButtons.XButton2)
                nFlags ^= MK_XBUTTON2;
        }

        uint m_ReleaseKey;
    }
}
