/*
 * COM-visible wrapper that exposes an internal CFillStyle as the HatchStyle, Color and Solid
 * properties. It keeps the reference passed to Attach. While a fill style is attached, each getter
 * and setter forwards to it. With none attached, getters return fixed defaults (Horizontal, black,
 * false) and setters are dropped silently.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;

namespace TrendViewer3.Net20
{
    [ComVisible(true)]
    public class CTVFillStyle
    {
        /// <summary>
        /// The private constructor leaves the wrapper unattached, so only the fallback values are
        /// reported until Attach runs.
        /// </summary>
        private CTVFillStyle()
        {
            m_pFillStyle = null;
        }

        internal CTVFillStyle(ref CFillStyle fillStyle)
        {
            Attach(ref fillStyle);
        }

        internal void Dispose()
        { }

        /// <summary>
        /// Stores only the reference, so changes made through this wrapper act on the same
        /// CFillStyle the caller holds.
        /// </summary>
        internal void Attach(ref CFillStyle pFillStyle)
        {
            m_pFillStyle = pFillStyle;
        }

        internal CFillStyle GetObject()
        {
            return m_pFillStyle;
        }

        public HatchStyle HatchStyle
        {
            get
            {
                if (m_pFillStyle != null)
                    return m_pFillStyle.GetHatchStyle();
                else
                    return HatchStyle.Horizontal;
            }
            set
            {
                if (m_pFillStyle != null)
                    m_pFillStyle.SetHatchStyle(value);
            }
        }

        public Color Color
        {
            get
            {
                if (m_pFillStyle != null)
                    return m_pFillStyle.GetColor();
                else
                    return Color.FromArgb(0, 0, 0);
            }
            set
            {
                if (m_pFillStyle != null)
                    m_pFillStyle.SetColor(value);
            }
        }

        public bool Solid
        {
            get
            {
                if (m_pFillStyle != null)
                    return m_pFillStyle.GetSolid();
                else
                    return false;
            }
            set
            {
                if (m_pFillStyle != null)
                    m_pFillStyle.SetSolid(value);
            }
        }

        CFillStyle m_pFillStyle;

    }
}
