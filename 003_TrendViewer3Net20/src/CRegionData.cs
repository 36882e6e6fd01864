/*
 * Holds the layout and font settings for a trend view region, and the state that tunes them while
 * it runs. On/off options are bits in the m_State bitmask, indexed by eRnState. The CalculateFont
 * flag sits in a separate bitmask, m_RtState. Numeric settings, the legend position and the margin
 * factors are plain fields behind Get/Set pairs. ReduceScaleWidthFactor and
 * NormalizeScaleWidthFactor work as a pair: the first saves the original width factor and lowers
 * it in steps of 0.2. The second raises it back in steps of 0.2 until the saved value is reached.
 */
using System;
using System.Drawing;

using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    public class CRegionData
    {
        /// <summary>
        /// Side indexes that match the cases of GetMarginFactor(int) and SetMarginFactor(int,
        /// double): 0 left, 1 top, 2 right, 3 bottom.
        /// </summary>
        internal enum eMargin
        {
            rmLeft = 0,
            rmTop = 1,
            rmRight = 2,
            rmBottom = 3
        }

        /// <summary>
        /// Bit positions inside m_State; each flag is read and written only through its own Get/Set
        /// pair below.
        /// </summary>
        private enum eRnState
        {
            rnScFixedFont = 0,
            rnScOverviewbar = 1,
            rnScLegend = 2,
            rnScFollowMode = 3,
            rnRotaded = 4
        }

        /// <summary>
        /// Bit position inside m_RtState, which is kept apart from the layout flags in m_State.
        /// </summary>
        private enum eRtState
        {
            rtCalculateFont = 0
        }

        /// <summary>
        /// Returned by GetFontSize instead of m_FontSize whenever the fixed-font flag is set.
        /// </summary>
        int m_FixedFontSize;
        int m_FontSize;

        double m_FontScaleFactor;

        double m_ScaleWidthFactor;
        /// <summary>
        /// Width factor saved before the first of a run of ReduceScaleWidthFactor calls; 0.0 means
        /// nothing is saved.
        /// </summary>
        double m_OldScaleWidthFactor;

        CRectDbl m_MarginFactor;
        enumCurveButtons m_CurveButtons;

        CBitmask m_State = new CBitmask();
        CBitmask m_RtState = new CBitmask();

        Point m_PrintOffset = Point.Empty;

        enumPrintLegendStyles m_LegendPos = enumPrintLegendStyles.plNoLegend;
        Size m_LegendCellSize = new Size();

        /// <summary>
        /// Of the layout flags, the constructor sets only the overview bar and legend bits. It
        /// leaves fixed font, follow mode and rotation untouched, and also turns on the
        /// CalculateFont flag.
        /// </summary>
        internal CRegionData()
        {
            m_FixedFontSize = 12;
            m_FontSize = 12;
            m_FontScaleFactor = 1.0;

            m_ScaleWidthFactor = 1.0;
            // Default margin factors, given in left, top, right, bottom order.
            m_MarginFactor = new CRectDbl(2.0, 1.5, 2.0, 1.0);
            m_CurveButtons = enumCurveButtons.cbNone;

            m_PrintOffset = new Point(0, 0);

            m_LegendPos = enumPrintLegendStyles.plNoLegend;
            m_LegendCellSize = new Size(0, 0);

            m_OldScaleWidthFactor = 0.0;

            m_State.Set((byte)eRnState.rnScOverviewbar);
            m_State.Set((byte)eRnState.rnScLegend);

            m_RtState.Set((byte)eRtState.rtCalculateFont);
        }

        internal bool GetFixedFont()
        {
            return m_State.IsSet((int)eRnState.rnScFixedFont);
        }
        internal void SetFixedFont(bool enable)
        {
            m_State.Set((int)eRnState.rnScFixedFont, enable);
        }

        internal bool GetOverviewBars()
        {
            return m_State.IsSet((int)eRnState.rnScOverviewbar);
        }
        internal void SetOverviewBars(bool enable)
        {
            m_State.Set((int)eRnState.rnScOverviewbar, enable);
        }

        internal bool GetScaleLegends()
        {
            return m_State.IsSet((int)eRnState.rnScLegend);
        }
        internal void SetScaleLegends(bool enable)
        {
            m_State.Set((int)eRnState.rnScLegend, enable);
        }
        internal bool GetRotated()
        {
            return m_State.IsSet((int)eRnState.rnRotaded);
        }
        internal void SetRotated(bool enable)
        {
            m_State.Set((int)eRnState.rnRotaded, enable);
        }

        internal int GetFixedFontSize()
        {
            return m_FixedFontSize;
        }
        internal void SetFixedFontSize(int size)
        {
            m_FixedFontSize = size;
        }

        /// <summary>
        /// Picks one of two stored sizes: m_FixedFontSize when the fixed-font flag is set,
        /// otherwise m_FontSize. SetFontSize therefore has no visible effect while fixed font is
        /// on.
        /// </summary>
        internal int GetFontSize()
        {
            if (GetFixedFont() == true)
            {
                return m_FixedFontSize;
            }
            else
            {
                return m_FontSize;
            }
        }
        internal void SetFontSize(int size)
        {
            m_FontSize = size;
        }

        internal double GetFontScaleFactor()
        {
            return m_FontScaleFactor;
        }
        internal void SetFontScaleFactor(double factor)
        {
            m_FontScaleFactor = factor;
        }

        internal double GetScaleWidthFactor()
        {
            return m_ScaleWidthFactor;
        }
        internal void SetScaleWidthFactor(double factor)
        {
            m_ScaleWidthFactor = factor;
        }

        /// <summary>
        /// Builds a new CRectDbl from the four stored sides, so the caller gets its own object
        /// rather than the stored one.
        /// </summary>
        internal CRectDbl GetMarginFactor()
        {
            CRectDbl rect = new CRectDbl(m_MarginFactor.GetLeft(), m_MarginFactor.GetTop(),
            m_MarginFactor.GetRight(), m_MarginFactor.GetBottom());
            return rect;
        }
        internal void SetMarginFactor(CRectDbl factor)
        {
            m_MarginFactor = factor;
        }

        /// <summary>
        /// Index 0 to 3 selects left, top, right or bottom. Any other index returns 0.0.
        /// </summary>
        internal double GetMarginFactor(int index)
        {
            double retValue = 0.0;

            switch (index)
            {
                case 0:
                    retValue = m_MarginFactor.GetLeft();
                    break;
                case 1:
                    retValue = m_MarginFactor.GetTop();
                    break;
                case 2:
                    retValue = m_MarginFactor.GetRight();
                    break;
                case 3:
                    retValue = m_MarginFactor.GetBottom();
                    break;
                default:
                    return retValue;
            }
            return retValue;
        }
        /// <summary>
        /// An index outside 0 to 3 is ignored, and no side changes.
        /// </summary>
        internal void SetMarginFactor(int index, double factor)
        {
            switch (index)
            {
                case 0:
                    m_MarginFactor.SetLeft(factor);
                    break;
                case 1:
                    m_MarginFactor.SetTop(factor);
                    break;
                case 2:
                    m_MarginFactor.SetRight(factor);
                    break;
                case 3:
                    m_MarginFactor.SetBottom(factor);
                    break;
            }
        }

        internal enumCurveButtons GetCurveButtons()
        {
            return m_CurveButtons;
        }
        internal void SetCurveButtons(enumCurveButtons style)
        {
            m_CurveButtons = style;
        }

        internal bool GetFollowModeButtons()
        {
            return m_State.IsSet((int)eRnState.rnScFollowMode);
        }
        internal void SetFollowModeButtons(bool enable)
        {
            m_State.Set((int)eRnState.rnScFollowMode, enable);
        }

        internal Point GetPrintOffset()
        {
            return m_PrintOffset;
        }
        internal void SetPrintOffset(Point offSet)
        {
            m_PrintOffset = offSet;
        }

        internal bool GetCalculateFont()
        {
            return m_RtState.IsSet((int)eRtState.rtCalculateFont);
        }
        internal void SetCalculateFont(bool enable)
        {
            m_RtState.Set((int)eRtState.rtCalculateFont, enable);
        }

        /// <summary>
        /// Returns false once the factor has reached the 0.2 floor, telling the caller that further
        /// reduction will not help. Example: starting from 1.0, the first call saves 1.0, sets 0.8
        /// and returns true.
        /// </summary>
        internal bool ReduceScaleWidthFactor()
        {
            // store prev. factor
            if (m_OldScaleWidthFactor == 0.0)
            {
                m_OldScaleWidthFactor = m_ScaleWidthFactor;
            }

            // Clamped so the factor never drops below 0.2.
            m_ScaleWidthFactor = Math.Max(0.2, m_ScaleWidthFactor - 0.2);

            if (m_ScaleWidthFactor > 0.2)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Does nothing when no factor was saved by ReduceScaleWidthFactor.
        /// </summary>
        internal void NormalizeScaleWidthFactor()
        {
            if (m_OldScaleWidthFactor == 0.0)
            {
                return;
            }

            // Steps back up by 0.2 but never past the saved value. Example: saved 1.0, current 0.6
            // gives 0.8 and then 1.0.
            m_ScaleWidthFactor = Math.Min(m_OldScaleWidthFactor, m_ScaleWidthFactor + 0.2);

            // Math.Min returns the saved value itself once the step reaches it, so this equality
            // holds exactly. Clearing the saved value lets the next reduction save afresh.
            if (m_OldScaleWidthFactor == m_ScaleWidthFactor)
            {
                m_OldScaleWidthFactor = 0.0;
            }
        }

        internal bool IsLeft()
        {
            return m_LegendPos == enumPrintLegendStyles.plLeft;
        }
        internal bool IsTop()
        {
            return m_LegendPos == enumPrintLegendStyles.plTop;
        }
        internal bool IsRight()
        {
            return m_LegendPos == enumPrintLegendStyles.plRight;
        }
        internal bool IsBottom()
        {
            return m_LegendPos == enumPrintLegendStyles.plBottom;
        }
        /// <summary>
        /// True for exactly the four sides, because SetLegendPos turns every other value into
        /// plNoLegend.
        /// </summary>
        internal bool IsVisible()
        {
            return m_LegendPos != enumPrintLegendStyles.plNoLegend;
        }

        internal enumPrintLegendStyles GetLegendPos()
        {
            return m_LegendPos;
        }
        /// <summary>
        /// Any value other than the four sides, including unknown enum values, is stored as
        /// plNoLegend.
        /// </summary>
        internal void SetLegendPos(enumPrintLegendStyles legendPos)
        {
            switch (legendPos)
            {
                case enumPrintLegendStyles.plLeft:
                case enumPrintLegendStyles.plRight:
                case enumPrintLegendStyles.plTop:
                case enumPrintLegendStyles.plBottom:
                    m_LegendPos = legendPos;
                    break;
                default:
                    m_LegendPos = enumPrintLegendStyles.plNoLegend;
                    break;
            }
        }

        internal Size GetLegendCellSize()
        {
            return m_LegendCellSize;
        }
        internal void SetLegendCellSize(Size cellSize)
        {
            m_LegendCellSize = cellSize;
        }
    }
}
