/*
 * Groups the text style, TT style and format list used for a trend element. Font calls are
 * forwarded to the CTextStyle each instance creates for itself. The format list is only
 * referenced: SetFormatList stores the caller's list, and DeleteFormatList asks that list to clear
 * itself.
 */
using System.Drawing;

namespace TrendViewer3.Net20
{
    class CTrendStyle: CTrendSubObiator
    {
        internal CTrendStyle()
        {
            // Both constructors set the TT style to tsModulo, replacing the field initializer's
            // tsInvalid.
            m_pFormatList = null;
            m_TTStyle = eTypes.tsModulo;
        }
        internal CTrendStyle(CTrendObiator pObiator)
            : base (pObiator)
        {
            m_pFormatList = null;
            m_TTStyle = eTypes.tsModulo;
        }

        internal CTextStyle GetTextStyle()
        {
            return m_TextStyle;
        }

        internal void SetEscapement(int value)
        {
            m_TextStyle.SetEscapement(value);
        }

        internal int GetFontSize()
        {
            return m_TextStyle.GetHeight();
        }

        internal void SetFontSize(int value)
        {
            m_TextStyle.SetHeight(value);
        }

        internal void SetOrientation(int value)
        {
            m_TextStyle.SetOrientation(value);
        }

        internal System.Drawing.Font GetLogFont()
        {
            return m_TextStyle.GetLogFont();
        }

        internal void SetLogFont(System.Drawing.Font newValue)
        {
            m_TextStyle.SetLogFont(newValue);
        }

        internal enum eTypes
        {
            tsInvalid = -1,
            tsModulo = 0,
            tsClassic = 1
        }

        internal eTypes GetTTStyle()
        {
            return m_TTStyle;
        }

        internal void SetTTStyle(eTypes value)
        {
            m_TTStyle = value;
        }

        internal CFormatList GetFormatList()
        {
            return m_pFormatList;
        }

        internal void SetFormatList(CFormatList pList)
        {
            m_pFormatList = pList;
        }

        /// <summary>
        /// Runs only the list's own DeleteList; m_pFormatList keeps the reference, so GetFormatList
        /// returns the same object afterwards.
        /// </summary>
        internal void DeleteFormatList()
        {
            if (m_pFormatList != null)
                m_pFormatList.DeleteList();
        }

        internal System.Drawing.Font GetLogFontPtr()
        {
            return m_TextStyle.GetLogFontPtr();
        }

        CTextStyle m_TextStyle = new CTextStyle();
        eTypes m_TTStyle = eTypes.tsInvalid;
        CFormatList m_pFormatList;
    }
}
