/*
 * Holds view-wide trend viewer settings: on/off options as bits of one CBitmask indexed by
 * eTvState, a two-bit zoom value in the same mask, colors, strip-chart style, text style,
 * background bitmap, text alignment and graphic mode. Most members are plain getter/setter pairs.
 * The constructor and ResetState set different defaults, and ResetState also disposes the
 * background bitmap.
 */
using System.Drawing;
using static TrendViewer3.Net20.TrendViewer;

namespace TrendViewer3.Net20
{
    public class CTrendGlobalData
    {
        /// <summary>
        /// Each value is a bit position in m_State; tvsZoom2 is the position handed to the two-bit
        /// zoom reads and writes.
        /// </summary>
        internal enum eTvState
        {
            tvsReleaseKey       ,
            tvsReleaseKeyNote   ,
            tvsInteractive      ,
            tvsZoom1            ,
            tvsZoom2            ,
            tvsDockingScales    ,
            tvsScaleSizeButton  ,
            tvsHorizontalScText ,   
            tvsAutoScVisible    ,
            tvsScaleButton      ,
            tvsAutoScGrid       ,
            tvsDataWindows      

        }

        private CTextStyle                  m_TextStyle         = new CTextStyle();
        private LANTAVIA.Libraries.CBitmask      m_State             = new LANTAVIA.Libraries.CBitmask();
        private Color                       m_BackColor         = SystemColors.ButtonFace;
        private Color                       m_OvBarBackColor    = Color.FromArgb(255,255,255);
        private Color                       m_OvBarRangeColor   = SystemColors.ButtonFace;   

        private enumStripChartsStyle        m_StripChartsStyle;

        /// <summary>
        /// Static and shared by all instances; indexed by the numeric strip-chart style in
        /// GetStripChartsGroupMask.
        /// </summary>
        private static byte[]               m_StripChartsGroupMask = { 0, 4, 8, 12 };
        private Bitmap                      m_Background;          
        private int                         m_HTextAlign;
        private tvGraphicMode               m_GraphicMode;

        /// <summary>
        /// Unlike ResetState, the constructor also turns on data windows and the scale size button
        /// and sets graphic mode to gD3D.
        /// </summary>
        internal CTrendGlobalData() 
        {
            m_StripChartsStyle = enumStripChartsStyle.scNoStripCharts;
            m_BackColor        = SystemColors.ButtonFace;  
            m_OvBarBackColor   = Color.FromArgb(255,255,255);  
            m_OvBarRangeColor  = SystemColors.ButtonFace;
            m_HTextAlign       = 0;
            SetInteractive(true);
            SetDataWindows(true);    
            SetScaleSizeButton(true);
            m_GraphicMode      = tvGraphicMode.gD3D;  
        }
        internal void Dispose() { }

        /// <summary>
        /// Clears every state bit, so zoom reads as value 0 and only the interactive bit is set
        /// again by InitState; data windows and the scale size button end up off. Overview-bar
        /// colors, text style, text alignment and graphic mode keep their values.
        /// </summary>
        internal void ResetState()
        {
            m_State.Clear();
            InitState();
            m_StripChartsStyle = enumStripChartsStyle.scNoStripCharts;
            m_BackColor        = SystemColors.ButtonFace;  
            // The bitmap disposed here is the one last passed to SetBackground, so a caller must
            // not use that bitmap after a reset.
            if(m_Background != null)
            {
                m_Background.Dispose();
                m_Background = null;
            }
        }
        private void InitState()
        {
            SetInteractive(true);
        } 

        internal LANTAVIA.Libraries.CBitmask GetStripChartsGroupMask()
        { 
             // Only numeric styles 0 to 3 index the table; e.g. style value 2 yields a mask built
             // from 8, and any other value gives a default-constructed CBitmask.
             if((int) m_StripChartsStyle >=0 && (short) (int) m_StripChartsStyle < 4 )
             { 
                 LANTAVIA.Libraries.CBitmask newBitmask = new LANTAVIA.Libraries.CBitmask((ulong)m_StripChartsGroupMask[(int) (short) (int) m_StripChartsStyle]);
                 return newBitmask;
             } 
             return new LANTAVIA.Libraries.CBitmask(); 
        }

        internal bool GetReleaseKey()
        {
            return m_State.IsSet((int)eTvState.tvsReleaseKey);
        } 

        internal void SetReleaseKey(bool newValue)
        {
            m_State.Set((int)eTvState.tvsReleaseKey, newValue);
        }

        internal bool GetInteractive()
        {
            return m_State.IsSet((int)eTvState.tvsInteractive);
        }

        internal void SetInteractive(bool newValue)
        {
            m_State.Set((int)eTvState.tvsInteractive, newValue);
        }

        internal bool GetDockingScales()
        {
            return m_State.IsSet((int)eTvState.tvsDockingScales);
        }

        internal void SetDockingScales(bool newValue)
        {
            m_State.Set((int)eTvState.tvsDockingScales, newValue);
        }

        internal bool GetScaleSizeButton()
        {
            return m_State.IsSet((int)eTvState.tvsScaleSizeButton);
        }

        internal void SetScaleSizeButton(bool newValue)
        {
            m_State.Set((int)eTvState.tvsScaleSizeButton, newValue);
        }

        internal bool GetScaleButton()
        {
            return m_State.IsSet((int)eTvState.tvsScaleButton);
        }

        internal void SetScaleButton(bool newValue)
        {
            m_State.Set((int)eTvState.tvsScaleButton, newValue);
        }

        internal enumTrendZoom GetZoom()
        {
            LANTAVIA.Libraries.CBitmask w = m_State.GetRangeBits((int)eTvState.tvsZoom2, 2);
            // The two-bit value read at tvsZoom2 maps 0, 1 and 2 to no zoom, zoom and lasso zoom;
            // 3 also falls back to no zoom.
            switch ((ulong)w)
            {
                case 0: return enumTrendZoom.tzNoZoom;
                case 1: return enumTrendZoom.tzZoom;
                case 2: return enumTrendZoom.tzLassoZoom;
                default: return enumTrendZoom.tzNoZoom;
            }
        }
       

        internal void SetZoom(enumTrendZoom newValue)
        {
            // Writes the enum's numeric value into the same two bits, so a round trip through
            // GetZoom holds only while enumTrendZoom's values match the 0/1/2 mapping there.
            LANTAVIA.Libraries.CBitmask bits = new LANTAVIA.Libraries.CBitmask((ulong)newValue);
            m_State.SetBits((int)eTvState.tvsZoom2, 2, bits);

        }

        internal enumStripChartsStyle GetStripChartsStyle()
        {
            return m_StripChartsStyle;
        }

        /// <summary>
        /// Stored unchecked; a value outside 0..3 makes GetStripChartsGroupMask fall back to a
        /// default CBitmask.
        /// </summary>
        internal void SetStripChartsStyle(enumStripChartsStyle newValue)
        {
            m_StripChartsStyle = newValue;
        }

        internal bool IsBackground()
        {
            return (m_Background != null);
        }

        internal Bitmap GetBackground()
        {
            return m_Background;
        }

        /// <summary>
        /// Stores the caller's bitmap without disposing any previous one; IsBackground reports true
        /// from then until ResetState or a null argument.
        /// </summary>
        internal void SetBackground(Bitmap picture)
        {
            m_Background = picture;
        }

        /// <summary>
        /// Delegates to m_TextStyle, so font size and log font live in one shared text style
        /// object.
        /// </summary>
        internal int GetFontSize()
        {
            return m_TextStyle.GetHeight();
        }

        internal void SetFontSize(int fontSize)
        {
            m_TextStyle.SetHeight(fontSize);
        }

        internal Font GetLogFont()
        {
            return m_TextStyle.GetLogFont();
        }

        internal void SetLogFont(Font newValue)
        {
            m_TextStyle.SetLogFont(newValue);
        }

        internal Color GetBackColor()
        {
            return m_BackColor;
        }

        internal void SetBackColor(Color color)
        {
            m_BackColor = color;
        }

        internal Color GetOvBarBackColor()
        {
            return m_OvBarBackColor;
        }

        internal void SetOvBarBackColor(Color color)
        {
            this.m_OvBarBackColor = color;
        }

        internal Color GetOvBarRangeColor()
        {
            return m_OvBarRangeColor;
        }

        internal void SetOvBarRangeColor(Color color)
        {
            m_OvBarRangeColor = color;
        }

        internal bool GetHorizontalScText()
        {
            return m_State.IsSet((int)eTvState.tvsHorizontalScText);
        }

        internal void SetHorizontalScText(bool newValue)
        {
            m_State.Set((int)eTvState.tvsHorizontalScText, newValue);
        }

        internal int GetHorizontalScTextAlign()
        {
            return m_HTextAlign;
        }

        /// <summary>
        /// Any int is accepted; no range is checked here.
        /// </summary>
        internal void SetHorizontalScTextAlign(int newValue)
        {
            m_HTextAlign = newValue;
        }

        internal bool GetAutoScVisible()
        {
            return m_State.IsSet((int)eTvState.tvsAutoScVisible);
        }

        internal void SetAutoScVisible(bool newValue)
        {
            m_State.Set((int)eTvState.tvsAutoScVisible, newValue);
        }

        internal bool GetAutoScGrid()
        {
            return m_State.IsSet((int)eTvState.tvsAutoScGrid);
        }

        internal void SetAutoScGrid(bool newValue)
        {
            m_State.Set((int)eTvState.tvsAutoScGrid, newValue);
        }

        internal bool GetDataWindows()
        {
            return m_State.IsSet((int)eTvState.tvsDataWindows);
        }

        internal void SetDataWindows(bool newValue)
        {
            m_State.Set((int)eTvState.tvsDataWindows, newValue);
        }

        /// <summary>
        /// Defaults to gD3D from the constructor; ResetState leaves it unchanged.
        /// </summary>
        internal tvGraphicMode GetGraphicMode()
        {
            return m_GraphicMode;
        }

        internal void SetGraphicMode(tvGraphicMode newValue)
        {
            m_GraphicMode = newValue;
        }
    }
}
