// STAND-IN for C1.Win.C1FlexGrid.Classic.C1FlexGridClassic (the VSFlexGrid-style grid of
// ComponentOne), an outside commercial control that can't be had here: the classic members
// VBTrendViewerTest calls, over the stand-in grid of C1FlexGrid.cs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid.Classic
{
    public enum RedrawSettings
    {
        Disabled,
        Buffered
    }

    public class CellMatrix
    {
        private readonly C1FlexGridClassic m_Owner;

        internal CellMatrix(C1FlexGridClassic owner)
        {
            m_Owner = owner;
        }

        public string this[int row, int col]
        {
            get { return m_Owner.GetText(row, col); }
            set { m_Owner.SetText(row, col, value); }
        }
    }

    public class ValueMatrixAccess
    {
        private readonly C1FlexGridClassic m_Owner;

        internal ValueMatrixAccess(C1FlexGridClassic owner)
        {
            m_Owner = owner;
        }

        /// <summary>The cell's text as a number; text that is not one gives 0.</summary>
        public double this[int row, int col]
        {
            get
            {
                double value;
                string text = m_Owner.GetText(row, col).Trim();
                if (double.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, out value)
                    || double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, out value))
                    return value;
                return 0;
            }
        }
    }

    public class RowDataAccess
    {
        private readonly DataGridView m_Grid;

        internal RowDataAccess(DataGridView grid)
        {
            m_Grid = grid;
        }

        /// <summary>The data a program keeps with a row.</summary>
        public object this[int row]
        {
            get { return m_Grid.Rows[row].Tag; }
            set { m_Grid.Rows[row].Tag = value; }
        }
    }

    public class ColWidthAccess
    {
        private readonly DataGridView m_Grid;

        internal ColWidthAccess(DataGridView grid)
        {
            m_Grid = grid;
        }

        public int this[int col]
        {
            get { return m_Grid.Columns[col].Width; }
            set { m_Grid.Columns[col].Width = value; }
        }
    }

    public class CellStyleCollection
    {
        private readonly Dictionary<string, CellStyle> m_Styles = new Dictionary<string, CellStyle>();

        public CellStyle this[string name]
        {
            get
            {
                CellStyle style;
                if (!m_Styles.TryGetValue(name, out style))
                {
                    style = new CellStyle();
                    m_Styles[name] = style;
                }
                return style;
            }
        }
    }

    public class C1FlexGridClassic : C1FlexGrid
    {
        private string m_ColumnInfo = string.Empty;

        public C1FlexGridClassic()
        {
            TextMatrix = new CellMatrix(this);
            ValueMatrix = new ValueMatrixAccess(this);
            ColWidth = new ColWidthAccess(Grid);
            RowData = new RowDataAccess(Grid);
            Styles = new CellStyleCollection();
            Rows = 1;
        }

        public CellMatrix TextMatrix { get; private set; }
        public ValueMatrixAccess ValueMatrix { get; private set; }
        public ColWidthAccess ColWidth { get; private set; }
        public RowDataAccess RowData { get; private set; }
        public CellStyleCollection Styles { get; private set; }

        /// <summary>"count,fixed,..." as the designer writes it: the number of columns comes first.</summary>
        public string ColumnInfo
        {
            get { return m_ColumnInfo; }
            set
            {
                m_ColumnInfo = value ?? string.Empty;
                int count;
                if (int.TryParse(m_ColumnInfo.Split(',')[0], out count) && count > 0)
                    Cols.Count = count;
            }
        }

        public int Rows
        {
            get { return Grid.Rows.Count; }
            set { SetRowCount(value); }
        }

        public int RowSel
        {
            get { return Current.r1; }
            set { SelectCell(value, Math.Max(Current.c1, 0)); }
        }

        public int ColSel
        {
            get { return Current.c1; }
            set { SelectCell(Math.Max(Current.r1, 0), value); }
        }

        public RedrawSettings Redraw
        {
            get { return m_Redraw; }
            set
            {
                m_Redraw = value;
                // SuspendLayout only holds back layout, so the DataGridView keeps painting while
                // redraw is disabled; the library's grid does not repaint until redraw is turned
                // back on.
                if (value == RedrawSettings.Disabled)
                    Grid.SuspendLayout();
                else
                {
                    Grid.ResumeLayout();
                    Grid.Invalidate();
                }
            }
        }
        private RedrawSettings m_Redraw = RedrawSettings.Buffered;

        /// <summary>Adds a row; the text holds the cells of the row separated by tabs.</summary>
        public void AddItem(string item)
        {
            AddItem(item, Grid.Rows.Count);
        }

        /// <summary>Adds a row at the given index.</summary>
        public void AddItem(string item, int row)
        {
            if (row >= Grid.Rows.Count)
                row = Grid.Rows.Add();
            else
                Grid.Rows.Insert(row, 1);
            string[] cells = item.Split('\t');
            for (int col = 0; col < cells.Length && col < Grid.Columns.Count; col++)
                Grid[col, row].Value = cells[col];
        }

        /// <summary>
        /// Only Format and a non-empty BackColor reach the cell here, while the library's cell
        /// styles carry more elements, such as font and alignment, and apply them all.
        /// </summary>
        public void SetCellStyle(int row, int col, CellStyle style)
        {
            Grid[col, row].Style.Format = style.Format;
            if (!style.BackColor.IsEmpty)
                Grid[col, row].Style.BackColor = style.BackColor;
        }

        internal string GetText(int row, int col)
        {
            object value = Grid[col, row].Value;
            return (value == null) ? string.Empty : value.ToString();
        }

        internal void SetText(int row, int col, string text)
        {
            Grid[col, row].Value = text;
        }

        private void SelectCell(int row, int col)
        {
            if (row >= 0 && row < Grid.Rows.Count && col >= 0 && col < Grid.Columns.Count && Grid.Columns[col].Visible)
                Grid.CurrentCell = Grid[col, row];
        }
    }
}
