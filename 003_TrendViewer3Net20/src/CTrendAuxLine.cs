/*
 * Draws evenly spaced horizontal guide lines across a trend area, placed by percentages of the
 * area's height. m_Start gives the first line's height above the bottom, m_Step the spacing, and
 * m_Count the most lines to draw. The line style is registered with this object at construction,
 * starts as a dashed ButtonFace line, and its pen is used for every line.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    internal class CTrendAuxLine : CTrendObiator
    {
        private short m_Start = 25;
        private short m_Step = 25;
        private short m_Count = 3;
        private CLineStyle m_LineStyle = new CLineStyle();

        internal CTrendAuxLine()
            : base(enumObiatorClasses.AUX_LINE)
        {
            m_Start = 25;
            m_Step = 25;
            m_Count = 3;
            m_LineStyle.Register(this);
            m_LineStyle.SetLine(System.Drawing.Drawing2D.DashStyle.Dash,0,System.Drawing.SystemColors.ButtonFace);
        }

        internal void Dispose()
        {
        }

		internal short GetStart() { return m_Start; }
		internal void SetStart(short start) { m_Start = start; }
        internal short GetStep() { return m_Step; }
        internal void SetStep(short step) { m_Step = step; }
        internal short GetCount() { return m_Count; }
        internal void SetCount(short count) { m_Count = count; }
        internal CLineStyle GetLineStyle() { return m_LineStyle; }

        internal void SetLine(System.Drawing.Drawing2D.DashStyle lineStyle, short lineWidth, Color lineColor) 
        {
            m_LineStyle.SetLine(lineStyle, lineWidth, lineColor);
        }

        /// <summary>
        /// A zero start returns 1 so that the division is never by zero.
        /// </summary>
        short PercStart()
        {
            // The division is integer arithmetic before rounding, so a start of 30 gives 3, not
            // 3.33.
            if (m_Start != 0)
                return (short)Math.Round((double)(100/m_Start),MidpointRounding.AwayFromZero);
            else
                return 1;                
        }

        short PercStep()
        {
            if (m_Step != 0)
                return (short)Math.Round((double)(100 / m_Step),MidpointRounding.AwayFromZero);
            else
                return 1;
        }

        internal void Draw(CTrendGraphics pdc, CRectEx rect)
        {
            // Nothing is drawn for a zero count or for a step outside 1 to 99.
            if (m_Count == 0 || m_Step <= 0 || m_Step >= 100)
                return;
            // PercStep is 100 divided by the step in integer arithmetic (25 gives 4, 30 gives 3);
            // it both caps the line count and sets the spacing.
            short cnt = (short)Math.Min(m_Count, PercStep());
            double ProzStartY = (rect.Height - 2d) / 100d;
            // Example: height 102, start 25, step 25, count 3 gives ProzStartY 1.0 and ProzStepY
            // 25, so lines fall at Bottom-26, Bottom-51 and Bottom-76.
            double ProzStepY = (rect.Height - 2d) / (double)(PercStep());
            Point Start = new Point();
            Point Ende = new Point();
            Start.X = rect.Left + 1;
            Ende.X = rect.Right-1;    
            
            if (m_Start == 0)
                Start.Y = rect.Bottom - 1;
            else
                Start.Y = rect.Bottom - 1 - (int)Math.Round(m_Start * ProzStartY);

            Ende.Y = Start.Y;

            // Stepping keeps an unrounded double and rounds each time, so rounding errors do not
            // pile up; drawing stops once a line would reach the top edge.
            double dValueY = Start.Y;
            for(int i=0; i < cnt && Start.Y > rect.Top; i++)
            {
                pdc.DrawLine(m_LineStyle.GetPen(), Start, Ende);
                dValueY -= ProzStepY;
                Start.Y = (int)Math.Round(dValueY);
                Ende.Y = Start.Y;
            }
        }
		

        internal int DataExchange(CSubject pSubject, CEventData eventId)
        {
            return 0;
        }
    }
}
