/*
 * Wraps a single System.Drawing.Font, which starts as 10-point Arial. Changing the height, name or
 * weight disposes the current Font and creates a new one. A Font obtained earlier from GetFont,
 * GetLogFont or GetLogFontPtr must therefore not be used after such a setter runs. The width,
 * escapement, orientation and weight getters return a constant 1.
 */
using System;
using System.Drawing;

namespace TrendViewer3.Net20
{
    class CTextStyle: CTrendSubObiator
    {
        internal CTextStyle()
        {
            CreateFont();
        }
        internal CTextStyle(CTrendObiator pObiator)
            : base (pObiator)
        {
            CreateFont();
        }

        /// <summary>
        /// Truncates the font size to an int, so 10.5 gives 10. Fonts built here use points as
        /// their unit.
        /// </summary>
        internal int GetHeight()
        {
            return (int)m_pFont.Size;
        }

        /// <summary>
        /// Keeps the name and style but replaces the size, turning values of 0 or below into 1.
        /// Nothing happens while no font exists.
        /// </summary>
        internal void SetHeight(int value)
        {
            if(m_pFont != null)
            {
                FontStyle style = m_pFont.Style;
                string name = m_pFont.Name;
                m_pFont.Dispose(); // dispose current font
                if(value <= 0)
                    value = 1;
                m_pFont = new Font(name, (float)value, style);
            }
        }

        internal int GetWidth()
        {
            return 1;
        }

        internal void SetWidth(int value)
        {
            // not applicapable
        }

        internal int GetEscapement()
        {
            return 1;
        }

        internal void SetEscapement(int value)
        {
            // not applicapable
        }

        internal int GetOrientation()
        {
            return 1;
        }

        internal void SetOrientation(int value)
        {
            // not applicapable
        }

        internal int GetWeight()
        {
            return 1;
        }

        internal void SetWeight(int value)
        {
            if (m_pFont == null)
                return;
            string name = m_pFont.Name;
            float size = m_pFont.Size;
            FontStyle style = m_pFont.Style;
            DeleteFont();
            m_pFont = new Font(name, size, style);
        }

        internal bool GetItalic()
        {
            return m_pFont.Italic;
        }

        internal void SetItalic(bool value)
        {
        }

        internal bool GetUnderline()
        {
            return m_pFont.Underline;
        }

        internal void SetUnderline(bool value)
        {
        }

        internal string GetName()
        {
            return m_pFont.Name;
        }

        /// <summary>
        /// The new font is built from the name alone, so the size resets to 10 and any style is
        /// dropped.
        /// </summary>
        internal void SetName(string value)
        {
            if (m_pFont != null)
                m_pFont.Dispose();
            m_pFont = new System.Drawing.Font(value, 10);
        }

        private void CreateFont()
        {
            m_pFont = new System.Drawing.Font("Arial", 10);

            InitDefault(ref m_pFont);
        }

        private static void InitDefault(ref System.Drawing.Font pFont)
        {
        }

        internal Font GetLogFont()
        {
            return m_pFont;
        }

        /// <summary>
        /// Takes ownership of newValue: the previous font is disposed, and the passed Font is kept
        /// by reference until the next replacement disposes it.
        /// </summary>
        internal void SetLogFont(System.Drawing.Font newValue)
        {
            String req = String.Format("Font ext {0}", newValue.Size);
            if (m_pFont != null)
                m_pFont.Dispose();
            m_pFont = newValue;
        }

        internal System.Drawing.Font GetLogFontPtr()
        {
            return m_pFont;
        }

        private void DeleteFont()
        {
            if (m_pFont != null)
                m_pFont.Dispose();
        }

        internal System.Drawing.Font GetFont()
        {
            return m_pFont;
        }

        System.Drawing.Font m_pFont;
    }
}
