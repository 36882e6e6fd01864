/*
 * Stores the display and behaviour settings of one scale. This covers grid spacing, format
 * strings, colours, margin factors, label alignment, the mouse point and the tooltip window
 * attached to the scale. Boolean options are bits in the m_State bitmask, indexed by eScState;
 * each has a Get/Set pair that only reads or writes its bit. The remaining settings are plain
 * fields returned and replaced as given, with no checks on range. SetToolTipWindow stores a
 * tooltip window together with its type, so GetToolTipType describes the window that
 * GetToolTipWindow returns.
 */
using System;
using System.Drawing;


using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
    public class CScaleData
    {
        /// <summary>
        /// Bit positions within m_State; each value is used by one Get/Set pair below.
        /// </summary>
        internal enum eScState
        {
            spDirty = 0,
            spEnabled = 1,
            spVisible = 2,
            spInteractive = 3,
            spMirrored = 4,
            spAbsoluteTime = 5,
            spRangeMoveOnly = 6,
            spModulo360Degrees = 7,
            spFollowMode = 8,
            spAutoFollowMode = 9,
            spDataRangeEnabled = 10,
            spXYScaleEnabled = 11,
            spFollowModeButton = 12,
            spHorizontalText = 13,
            spAutoVisible = 14,
            spAutoGrid = 15,
            spOvBarEnabled = 16,
            spLegendEnabled = 17,
            spDockingScale = 18,
            spCurveButton = 19,
            spBinary = 20,
            spAutoCapture = 21
        }

        /// <summary>
        /// Kind of content the stored tooltip window shows. ttInvalid is the only negative value.
        /// </summary>
        internal enum eToolTipType
        {
            ttInvalid = -1,
            ttScaleData = 0,
            ttLegend = 1,
            ttOverview = 2
        }

        /// <summary>
        /// Values for m_HTextAlign, which is stored as a plain int; SetHorizontalTextAlign does not
        /// check the value against this enum.
        /// </summary>
        internal enum hTextAlign
        {
            hGrid = 0,
            hText = 1
        }

        //normal private
        CBitmask m_State = new CBitmask();

        private enumTextAlign m_TextAlign;
        /// <summary>
        /// Starts at 0, the value of hTextAlign.hGrid.
        /// </summary>
        private int m_HTextAlign;
        private int m_Priority;

        //difficult private
        private CTooltip m_pToolTipWindow;

        /// <summary>
        /// Not set by the constructor, so until SetToolTipWindow is called it holds the enum's zero
        /// value, ttScaleData, rather than ttInvalid.
        /// </summary>
        private eToolTipType m_TooltipType;

        double m_MainGrid;
        int m_SecGrid;
        int m_DivGrid;

        String m_GridTextFormat;
        String m_ToolTipFormat;
        String m_EdgeTextFormat;
        String m_Text = "";

        /// <summary>
        /// Kept as a separate bool rather than a bit in m_State.
        /// </summary>
        bool m_LegendDateVisible;

        Color m_ForeColor;
        Color m_BackColor;

        Color m_OvBarBackColor;
        Color m_OvBarRangeColor;

        /// <summary>
        /// Stored only through SetMousePoint; until then it is the default Point, (0, 0).
        /// </summary>
        Point m_MousePoint;

        /// <summary>
        /// Holds only a top and a bottom value; the margin accessors map all four sides onto these
        /// two.
        /// </summary>
        CRectSingle m_MarginFactor;

        /// <summary>
        /// Fore and back colours both start black, the overview bar background white and its range
        /// colour grey (192, 192, 192). The main grid starts at 10.0, and the secondary and
        /// division grids at 1.
        /// </summary>
        internal CScaleData()
        {
            m_MainGrid = 10.0;
            m_SecGrid = 1;
            m_DivGrid = 1;
            m_ForeColor = Color.FromArgb(0, 0, 0);
            m_BackColor = Color.FromArgb(0, 0, 0);
            m_OvBarBackColor = Color.FromArgb(255, 255, 255);
            m_pToolTipWindow = null;
            m_OvBarRangeColor = Color.FromArgb(192, 192, 192);
            m_TextAlign = enumTextAlign.taCenter;
            m_LegendDateVisible = true;
            m_GridTextFormat = "";
            m_ToolTipFormat = "";
            m_EdgeTextFormat = "";
            m_Priority = 0;
            m_MarginFactor = new CRectSingle((float)0.0, (float)0.0);
            m_HTextAlign = 0;
            // The constructor sets only these six flags. Enabled, visible, mirrored, follow mode
            // and the other bits are left untouched.
            SetInteractive(true);
            SetAutoGrid(true);
            SetOvBarEnabled(true);
            SetAbsoluteTime(true);
            SetScaleLegendEnabled(true);
            SetAutoCapture(true);
        }

        internal void ResetState()
        {
        }

        internal bool GetEnabled()
        {
            return m_State.IsSet((int)eScState.spEnabled);
        }
        internal void SetEnabled(bool enable)
        {
            m_State.Set((int)eScState.spEnabled, enable);
        }

        internal bool GetVisible()
        {
            return m_State.IsSet((int)eScState.spVisible);
        }
        internal void SetVisible(bool visible)
        {
            m_State.Set((int)eScState.spVisible, visible);
        }

        //input scale
        internal bool GetMirrored()
        {
            return m_State.IsSet((int)eScState.spMirrored);
        }
        internal void SetMirrored(bool value)
        {
            m_State.Set((int)eScState.spMirrored, value);
        }
        internal bool GetInteractive()
        {
            return m_State.IsSet((int)eScState.spInteractive);
        }
        internal void SetInteractive(bool newValue)
        {
            m_State.Set((int)eScState.spInteractive, newValue);
        }
        internal bool GetAbsoluteTime()
        {
            return m_State.IsSet((int)eScState.spAbsoluteTime);
        }
        internal void SetAbsoluteTime(bool newValue)
        {
            m_State.Set((int)eScState.spAbsoluteTime, newValue);
        }

        internal bool GetRangeMoveOnly()
        {
            return m_State.IsSet((int)eScState.spRangeMoveOnly);
        }
        internal void SetRangeMoveOnly(bool newValue)
        {
            m_State.Set((int)eScState.spRangeMoveOnly, newValue);
        }

        internal bool GetModulo360Degrees()
        {
            return m_State.IsSet((int)eScState.spModulo360Degrees);
        }
        internal void SetModulo360Degrees(bool newValue)
        {
            m_State.Set((int)eScState.spModulo360Degrees, newValue);
        }

        internal bool GetFollowMode()
        {
            // Follow mode, automatic follow mode and the follow-mode button are three separate
            // bits; setting one does not change the others.
            return m_State.IsSet((int)eScState.spFollowMode);
        }
        internal void SetFollowMode(bool visible)
        {
            m_State.Set((int)eScState.spFollowMode, visible);
        }

        internal bool GetAutoFollowMode()
        {
            return m_State.IsSet((int)eScState.spAutoFollowMode);
        }
        internal void SetAutoFollowMode(bool visible)
        {
            m_State.Set((int)eScState.spAutoFollowMode, visible);
        }

        internal bool GetFollowModeButton()
        {
            return m_State.IsSet((int)eScState.spFollowModeButton);
        }
        internal void SetFollowModeButton(bool visible)
        {
            m_State.Set((int)eScState.spFollowModeButton, visible);
        }

        internal bool GetDataRangeEnabled()
        {
            return m_State.IsSet((int)eScState.spDataRangeEnabled);
        }
        internal void SetDataRangeEnabled(bool newValue)
        {
            m_State.Set((int)eScState.spDataRangeEnabled, newValue);
        }

        internal bool GetXYScaleEnabled()
        {
            return m_State.IsSet((int)eScState.spXYScaleEnabled);
        }
        internal void SetXYScaleEnabled(bool newValue)
        {
            m_State.Set((int)eScState.spXYScaleEnabled, newValue);
        }

        //grids
        internal double GetMainGrid()
        {
            return m_MainGrid;
        }
        internal void SetMainGrid(double grid)
        {
            m_MainGrid = grid;
        }

        internal int GetSecGrid()
        {
            return m_SecGrid;
        }
        internal void SetSecGrid(int grid)
        {
            m_SecGrid = grid;
        }

        internal int GetDivGrid()
        {
            return m_DivGrid;
        }
        internal void SetDivGrid(int grid)
        {
            m_DivGrid = grid;
        }

        internal String GetGridTextFormat()
        {
            return m_GridTextFormat;
        }
        internal void SetGridTextFormat(String format)
        {
            m_GridTextFormat = format;
        }

        internal String GetToolTipFormat()
        {
            return m_ToolTipFormat;
        }
        internal void SetToolTipFormat(String format)
        {
            m_ToolTipFormat = format;
        }

        internal String GetEdgeTextFormat()
        {
            return m_EdgeTextFormat;
        }
        internal void SetEdgeTextFormat(String format)
        {
            m_EdgeTextFormat = format;
        }

        //labeltexts

        internal String GetText()
        {
            return m_Text;
        }
        internal void SetText(String newValue)
        {
            m_Text = newValue;
        }

        internal enumTextAlign GetTextAlign()
        {
            return m_TextAlign;
        }
        internal void SetTextAlign(enumTextAlign value)
        {
            m_TextAlign = value;
        }

        internal bool GetLegendDateVisible()
        {
            return m_LegendDateVisible;
        }
        internal void SetLegendDateVisible(bool value)
        {
            m_LegendDateVisible = value;
        }

        //screen
        internal int GetPriority()
        {
            return m_Priority;
        }
        internal void SetPriority(int priority)
        {
            m_Priority = priority;
        }

        /// <summary>
        /// Builds a new CRectSingle from the stored top and bottom values, so the caller gets its
        /// own object.
        /// </summary>
        internal CRectSingle GetMarginFactor()
        {
            return new CRectSingle(m_MarginFactor.GetTop(), m_MarginFactor.GetBottom());
        }
        internal void SetMarginFactor(CRectSingle factor)
        {
            m_MarginFactor = factor;
        }

        /// <summary>
        /// Indexes 0 and 1 both read the top value, and 2 and 3 both read the bottom value. Any
        /// other index returns 0.0.
        /// </summary>
        internal double GetMarginFactor(int index)
        {
            switch (index)
            {
                case 0:
                    return m_MarginFactor.GetTop();
                case 1:
                    return m_MarginFactor.GetTop();
                case 2:
                    return m_MarginFactor.GetBottom();
                case 3:
                    return m_MarginFactor.GetBottom();
                default:
                    return 0.0;
            }
        }
        /// <summary>
        /// Takes enumMargins, not an int. Left and top both write the top value; right and bottom
        /// both write the bottom value. Any other value changes nothing.
        /// </summary>
        internal void SetMarginFactor(enumMargins index, double factor)
        {
            switch (index)
            {
                case enumMargins.rmLeft:
                    m_MarginFactor.SetTop(factor);
                    break;
                case enumMargins.rmTop:
                    m_MarginFactor.SetTop(factor);
                    break;
                case enumMargins.rmRight:
                    m_MarginFactor.SetBottom(factor);
                    break;
                case enumMargins.rmBottom:
                    m_MarginFactor.SetBottom(factor);
                    break;
            }
        }

        internal Color GetForeColor()
        {
            return m_ForeColor;
        }
        internal void SetForeColor(Color newValue)
        {
            m_ForeColor = newValue;
        }

        internal Color GetBackColor()
        {
            return m_BackColor;
        }
        internal void SetBackColor(Color newValue)
        {
            m_BackColor = newValue;
        }

        internal Color GetOvBarBackColor()
        {
            return m_OvBarBackColor;
        }
        internal void SetOvBarBackColor(Color newValue)
        {
            m_OvBarBackColor = newValue;
        }

        internal Color GetOvBarRangeColor()
        {
            return m_OvBarRangeColor;
        }
        internal void SetOvBarRangeColor(Color newValue)
        {
            m_OvBarRangeColor = newValue;
        }

        internal bool GetHorizontalText()
        {
            return m_State.IsSet((int)eScState.spHorizontalText);
        }
        internal void SetHorizontalText(bool enable)
        {
            m_State.Set((int)eScState.spHorizontalText, enable);
        }

        internal int GetHorizontalTextAlign()
        {
            return m_HTextAlign;
        }
        internal void SetHorizontalTextAlign(int value)
        {
            m_HTextAlign = value;
        }

        internal bool GetAutoVisible()
        {
            return m_State.IsSet((int)eScState.spAutoVisible);
        }
        internal void SetAutoVisible(bool enable)
        {
            m_State.Set((int)eScState.spAutoVisible, enable);
        }

        internal bool GetAutoGrid()
        {
            return m_State.IsSet((int)eScState.spAutoGrid);
        }
        internal void SetAutoGrid(bool enable)
        {
            m_State.Set((int)eScState.spAutoGrid, enable);
        }

        internal bool GetOvBarEnabled()
        {
            return m_State.IsSet((int)eScState.spOvBarEnabled);
        }
        internal void SetOvBarEnabled(bool newValue)
        {
            m_State.Set((int)eScState.spOvBarEnabled, newValue);
        }

        internal bool GetScaleLegendEnabled()
        {
            return m_State.IsSet((int)eScState.spLegendEnabled);
        }
        internal void SetScaleLegendEnabled(bool newValue)
        {
            m_State.Set((int)eScState.spLegendEnabled, newValue);
        }

        internal bool GetDockingScale()
        {
            return m_State.IsSet((int)eScState.spDockingScale);
        }
        internal void SetDockingScale(bool newValue)
        {
            m_State.Set((int)eScState.spDockingScale, newValue);
        }

        internal bool GetCurveButton()
        {
            return m_State.IsSet((int)eScState.spCurveButton);
        }
        internal void SetCurveButton(bool style)
        {
            m_State.Set((int)eScState.spCurveButton, style);
        }

        internal Point GetMousePoint()
        {
            return m_MousePoint;
        }
        internal void SetMousePoint(Point newValue)
        {
            m_MousePoint = newValue;
        }

        /// <summary>
        /// Another independent bit in m_State, set and cleared only here.
        /// </summary>
        internal bool GetBinary()
        {
            return m_State.IsSet((int)eScState.spBinary);
        }
        internal void SetBinary(bool newValue)
        {
            m_State.Set((int)eScState.spBinary, newValue);
        }

        internal bool GetAutoCapture()
        {
            return m_State.IsSet((int)eScState.spAutoCapture);
        }
        internal void SetAutoCapture(bool newValue)
        {
            m_State.Set((int)eScState.spAutoCapture, newValue);
        }

        internal CTooltip GetToolTipWindow()
        {
            return m_pToolTipWindow;
        }
        /// <summary>
        /// The window and its type are replaced together. Passing null clears the window but still
        /// records the given type.
        /// </summary>
        internal void SetToolTipWindow(CTooltip newValue, eToolTipType type)
        {
            m_pToolTipWindow = newValue;
            m_TooltipType = type;
        }

        internal eToolTipType GetToolTipType()
        {
            return m_TooltipType;
        }
    }
}
