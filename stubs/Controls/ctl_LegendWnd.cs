// STAND-IN for LegendWnd.ctl_LegendWnd, an outside legend-window control that can't be had
// here. Its Dispatch is the TrendViewer it serves; its second child control is a grid that lists
// each enabled curve with its values at the ruler, refreshed when the ruler moves.
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using TrendViewer3.Net20;

namespace LegendWnd
{
    public class ctl_LegendWnd : UserControl
    {
        private readonly Label m_Title = new Label();
        private readonly C1FlexGrid m_Grid = new C1FlexGrid();
        private TrendViewer m_Trend;

        public ctl_LegendWnd()
        {
            m_Title.SetBounds(0, 0, Width, 20);
            m_Title.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            m_Title.Text = "Ruler";
            m_Grid.SetBounds(0, 20, Width, Height - 20);
            m_Grid.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Bottom;
            m_Grid.Cols.Count = 5;
            Controls.Add(m_Title);
            Controls.Add(m_Grid);
        }

        /// <summary>The TrendViewer whose curves are listed.</summary>
        public object Dispatch
        {
            get { return m_Trend; }
            set
            {
                if (m_Trend != null)
                {
                    m_Trend.RulerPosChanged -= OnRulerChanged;
                    m_Trend.CurveChanged -= OnRulerChanged;
                }
                m_Trend = value as TrendViewer;
                if (m_Trend != null)
                {
                    m_Trend.RulerPosChanged += OnRulerChanged;
                    m_Trend.CurveChanged += OnRulerChanged;
                }
                UpdateValues();
            }
        }

        private void OnRulerChanged(object sender)
        {
            UpdateValues();
        }

        // header row, then one row a curve: text, x and y at the ruler, curve index
        private void UpdateValues()
        {
            m_Grid.SetRowCount(1);
            m_Grid.SetCell(0, 1, "Curve");
            m_Grid.SetCell(0, 2, "X");
            m_Grid.SetCell(0, 3, "Y");
            m_Grid.SetCell(0, 4, "Index");
            if (m_Trend == null)
                return;
            CTVRuler ruler = m_Trend.Ruler;
            int row = 1;
            for (short i = 0; i < m_Trend.Curves; i++)
            {
                CTVCurve curve = m_Trend.GetCurve(i);
                if (curve == null || !curve.Enabled)
                    continue;
                bool inRange = false;
                double x = ruler.GetScValue(curve.XScale, ref inRange, 0);
                double y = 0;
                bool hasY = ruler.GetCurveValue(curve, ref y, 0);
                m_Grid.SetCell(row, 1, curve.Text);
                m_Grid.SetCell(row, 2, inRange ? x.ToString("G6", CultureInfo.CurrentCulture) : string.Empty);
                m_Grid.SetCell(row, 3, hasY ? y.ToString("G6", CultureInfo.CurrentCulture) : string.Empty);
                m_Grid.SetCell(row, 4, i.ToString(CultureInfo.InvariantCulture));
                row++;
            }
        }
    }
}
