/*
 * Describes a line by dash style, width, colour and custom dash pattern, and builds a cached GDI+
 * Pen from them on demand. GetPen creates the pen only when none is cached. SetStyle, SetWidth,
 * SetColor, SetDashPattern and SetColorRef dispose the cached pen so the next GetPen picks up the
 * new values, and all of them except SetColorRef then call Refresh. SetLine assigns the three
 * basic values without clearing the cached pen, so a pen that was already built keeps its old
 * values until a setter clears it.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TrendViewer3.Net20
{
    public class CLineStyle : CTrendSubObiator
    {
        internal CLineStyle()
        {
            m_Style = System.Drawing.Drawing2D.DashStyle.Solid;
            m_Width = 1;
            m_Color = Color.FromArgb(0, 0, 0); ;
            m_pPen = null;
        }
        internal CLineStyle(CTrendObiator pObiator)
            : base(pObiator)
        {
            m_Style = System.Drawing.Drawing2D.DashStyle.Solid;
            m_Width = 1;
            m_Color = Color.FromArgb(0, 0, 0); ;
            m_pPen = null;
        }
        internal void Dispose()
        {
            if (m_pPen != null)
                m_pPen.Dispose();
            m_pPen = null;
        }

        internal void SetLine(System.Drawing.Drawing2D.DashStyle lineStyle, short lineWidth, Color lineColor)
        {
            m_Style = lineStyle;
            m_Width = lineWidth;
            m_Color = lineColor;
        }

        internal Color GetColorRef()
        {
            return m_Color;
        }

        internal void SetColorRef(Color color)
        {
            m_Color = color;
            DeletePen();
        }

        internal Pen GetPen()
        {
            if (m_pPen == null)
                CreatePen();
            return m_pPen;
        }

        /// <summary>
        /// Chooses the pen constructor by style. Solid and Custom use the colour directly, and
        /// Custom also copies m_DashPattern; every other style goes through a SolidBrush. Each pen
        /// then receives the style, a dash offset of 5 and round dash caps.
        /// </summary>
        private void CreatePen()
        {
            if (m_Style == System.Drawing.Drawing2D.DashStyle.Solid)
            {
                m_pPen = new Pen(m_Color, (float)m_Width);
            }
            else if (m_Style == System.Drawing.Drawing2D.DashStyle.Custom)
            {
                m_pPen = new Pen(m_Color, (float)m_Width);
                m_pPen.DashPattern = m_DashPattern;
            }
            else
            {
                SolidBrush brush = new SolidBrush(m_Color);
                m_pPen = new Pen(brush, (float)m_Width);
            }

            m_pPen.DashStyle = m_Style;
            m_pPen.DashOffset = 5;
            m_pPen.DashCap = DashCap.Round;
        }

        private void DeletePen()
        {
            if (m_pPen != null)
            {
                m_pPen.Dispose();
                m_pPen = null;
            }
        }

        public DashStyle GetStyle()
        {
            return m_Style;
        }
        public void SetStyle(DashStyle style)
        {
            m_Style = style;
            DeletePen();
            Refresh();
        }

        public short GetWidth()
        {
            return m_Width;
        }

        /// <summary>
        /// Widths of zero or below are stored as 0; for example, SetWidth(-3) keeps width 0.
        /// </summary>
        public void SetWidth(short width)
        {
            if(width <= 0)
                width = 0;

            m_Width = width;
            DeletePen();
            Refresh();
        }

        public Color GetColor()
        {
            return m_Color;
        }
        public void SetColor(Color newValue)
        {
            m_Color = newValue;
            DeletePen();
            Refresh();
        }

        public float[] GetDashPattern()
        {
            return m_DashPattern;
        }
        /// <summary>
        /// Rejects the whole array and keeps the old pattern when the array is empty or any element
        /// is zero or negative. For example, {4, 0, 2} is ignored while {3, 1} is accepted. A null
        /// array throws on the Length check. An accepted array is stored by reference, not copied.
        /// </summary>
        public void SetDashPattern(float[] newValue)
        {
            // GDI+ does not support zero length pattern
            // GDI+ does not support zero or negative length gap
            if (newValue.Length < 1)
               return;

            for (int idx = 0; idx < newValue.Length; idx++)
            {
                if (newValue[idx] <= 0)
                    return;
            }

            m_DashPattern = newValue;
            if ((m_pPen != null) && (m_Style == System.Drawing.Drawing2D.DashStyle.Custom))
            {
                m_pPen.DashPattern = m_DashPattern;
            }

            DeletePen();
            Refresh();
        }

        DashStyle m_Style;
        Pen m_pPen;
        Color m_Color = System.Drawing.Color.FromArgb(0, 0, 0);
        /// <summary>
        /// Default pattern for DashStyle.Custom. GDI+ reads the dash and gap lengths as multiples
        /// of the pen width.
        /// </summary>
        float[] m_DashPattern = new float[] { 4, 2, 1, 3 };
        short m_Width = 1;
    }
}
