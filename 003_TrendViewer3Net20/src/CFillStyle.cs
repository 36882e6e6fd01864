/*
 * Holds the colour, hatch pattern and solid flag of an area fill, and hands out a GDI+ brush built
 * from them. GetBrush creates the brush on first use and caches it. Each setter stores the new
 * value, disposes the cached brush so the next GetBrush rebuilds it from current values, and then
 * calls Refresh. A solid fill ignores the hatch style, and a hatch fill paints the colour over a
 * transparent background.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TrendViewer3.Net20
{
    public class CFillStyle: CTrendSubObiator
    {
        internal CFillStyle()
        {
            m_Style = System.Drawing.Drawing2D.HatchStyle.Horizontal;
            m_Color = Color.FromArgb(0, 0, 0);
            
            m_pBrush = null;
        }
        /// <summary>
        /// The constructor taking an owner starts with the system button-face colour instead of
        /// black. Both constructors set the hatch style to Horizontal, replacing the field
        /// initializer's Cross. m_bSolid stays true, so the hatch only takes effect after
        /// SetSolid(false).
        /// </summary>
        internal CFillStyle(CTrendObiator pObiator)
            : base (pObiator)
        {
            m_Style = System.Drawing.Drawing2D.HatchStyle.Horizontal;
            m_Color = System.Drawing.SystemColors.ButtonFace;
            
            m_pBrush = null;
        }
        internal void Dispose()
        {
            m_pBrush = null;
        }

        internal Color GetColorRef()
        {
            return m_Color;
        }

        internal void SetColorRef(Color color)
        {
            m_Color = color;
            DeleteBrush();
            Refresh();
        }

        public HatchStyle GetHatchStyle()
        {
            return m_Style;
        }
        public void SetHatchStyle(HatchStyle style)
        {
            m_Style = style;
            DeleteBrush();
            Refresh();
        }

        public Color GetColor()
        {
            return m_Color;
        }
        public void SetColor(Color newValue)
        {
            m_Color = newValue;
            DeleteBrush();
            Refresh();
        }

        public bool GetSolid()
        {
            return m_bSolid;
        }
        public void SetSolid(bool bValue)
        {
            m_bSolid = bValue;
            DeleteBrush();
            Refresh();
        }
        
        /// <summary>
        /// Returns the cached brush, building it on the first call or after a setter has cleared
        /// it. Callers share this one instance and must not dispose it, because the cache would
        /// then hand out a disposed brush.
        /// </summary>
        internal System.Drawing.Brush GetBrush()
        {
            if (m_pBrush == null)
                m_pBrush = CreateBrush();
            return m_pBrush;
        }

        private Brush CreateBrush()
        {
            if (m_bSolid)
            {
                return new SolidBrush(m_Color);
            }
            
            // The transparent background means only the hatch lines are painted, and whatever lies
            // underneath shows between them.
            return new HatchBrush(m_Style, m_Color, Color.Transparent);
        }

        private void DeleteBrush() 
        {
            if (m_pBrush != null)
            {
                m_pBrush.Dispose();
                m_pBrush = null;
            }
        }
        private Color m_Color = Color.FromArgb(0, 0, 0);
        private bool m_bSolid = true;
        private HatchStyle m_Style = HatchStyle.Cross;
        private Brush m_pBrush;
    }
}
