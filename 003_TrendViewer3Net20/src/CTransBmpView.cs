/*
 * Loads a bitmap from a manifest resource of the executing assembly and draws it at a given
 * position, with white made transparent. Width and Height report 0 until a bitmap has been loaded.
 */
using System.Drawing;
using System.IO;
using System.Reflection;

namespace TrendViewer3.Net20
{
    class CTransBmpView
    {
        internal CTransBmpView()
        { }
        internal int Width 
        { 
            get
            {
                if (m_Bitmap != null)
                    return m_Bitmap.Width;
                else
                    return 0;
            }
        }
        internal int Height 
        { 
            get
            {
                if (m_Bitmap != null)
                    return m_Bitmap.Height; 
                else
                    return 0;
            }
        }
        internal void ReplaceTransBitmap(string aStrBitmap)
        {
            if(m_Bitmap != null)
                m_Bitmap.Dispose();
            LoadBitmap(aStrBitmap);
        }
        /// <summary>
        /// Call only after a bitmap has loaded, because m_Bitmap is used without a null check.
        /// MakeTransparent changes the stored bitmap itself, and the image is drawn at its own
        /// size.
        /// </summary>
        internal void Draw(Graphics pdc, int nX, int nY, Color transColor)
        {
            m_Bitmap.MakeTransparent(Color.White);
            pdc.DrawImage(m_Bitmap, nX, nY, m_Bitmap.Width, m_Bitmap.Height);
        }
        /// <summary>
        /// aStrBitmap is a manifest resource name; when no stream is found, or the name is empty,
        /// nothing is loaded.
        /// </summary>
        internal void LoadBitmap(string aStrBitmap)
        {
            Stream m = null;
            m = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(aStrBitmap);
            if (m == null || aStrBitmap == string.Empty)
                return;

            if (aStrBitmap != string.Empty)
                m_Bitmap = new Bitmap(m);
        }

        Bitmap m_Bitmap;
    }
}
