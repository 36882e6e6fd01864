// STAND-IN for the grid of the namespace C1.Win.C1FlexGrid (ComponentOne FlexGrid), an outside
// commercial control that can't be had here. It is a working editable grid on the WinForms
// DataGridView with only the members VBTrendViewerTest and the legend window call.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// Only one corner is kept here; the library's CellRange also carries r2 and c2 for the far
    /// corner of a range.
    /// </summary>
    public struct CellRange
    {
        public int r1;
        public int c1;

        public CellRange(int row, int col)
        {
            r1 = row;
            c1 = col;
        }
    }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col)
        {
            Row = row;
            Col = col;
        }

        public int Row { get; private set; }
        public int Col { get; private set; }
        public bool Cancel { get; set; }
    }

    public class RangeEventArgs : EventArgs
    {
        public RangeEventArgs(CellRange oldRange, CellRange newRange)
        {
            OldRange = oldRange;
            NewRange = newRange;
        }

        public CellRange OldRange { get; private set; }
        public CellRange NewRange { get; private set; }
        public bool Cancel { get; set; }
    }

    public class OwnerDrawCellEventArgs : EventArgs
    {
        public OwnerDrawCellEventArgs(Graphics graphics, int row, int col, Rectangle bounds)
        {
            Graphics = graphics;
            Row = row;
            Col = col;
            Bounds = bounds;
        }

        public Graphics Graphics { get; private set; }
        public int Row { get; private set; }
        public int Col { get; private set; }
        public Rectangle Bounds { get; private set; }
    }

    public class CellStyle
    {
        public string Format { get; set; }
        public Color BackColor { get; set; }
    }

    public class Column
    {
        private readonly DataGridViewColumn m_Column;

        internal Column(DataGridViewColumn column)
        {
            m_Column = column;
        }

        public bool Visible
        {
            get { return m_Column.Visible; }
            set { m_Column.Visible = value; }
        }

        public int Width
        {
            get { return m_Column.Width; }
            set { m_Column.Width = value; }
        }
    }

    public class ColumnCollection
    {
        private readonly DataGridView m_Grid;

        internal ColumnCollection(DataGridView grid)
        {
            m_Grid = grid;
        }

        public Column this[int index]
        {
            get { return new Column(m_Grid.Columns[index]); }
        }

        public int Count
        {
            get { return m_Grid.Columns.Count; }
            set
            {
                while (m_Grid.Columns.Count < value)
                    m_Grid.Columns.Add("c" + m_Grid.Columns.Count, "");
                while (m_Grid.Columns.Count > value)
                    m_Grid.Columns.RemoveAt(m_Grid.Columns.Count - 1);
            }
        }
    }

    /// <summary>The grid: a DataGridView whose row 0 is the header row, addressed by row and column.</summary>
    public class C1FlexGrid : UserControl, ISupportInitialize
    {
        protected readonly DataGridView m_Grid = new DataGridView();
        private CellRange m_Current = new CellRange(-1, -1);

        public event RowColEventArgsHandler BeforeEdit;
        public event RowColEventArgsHandler CellButtonClick;
        public event RangeEventArgsHandler BeforeRowColChange;
        public event OwnerDrawCellEventHandler OwnerDrawCell;
        public event EventHandler EnterCell;

        public C1FlexGrid()
        {
            m_Grid.Dock = DockStyle.Fill;
            m_Grid.AllowUserToAddRows = false;
            m_Grid.AllowUserToDeleteRows = false;
            m_Grid.AllowUserToResizeRows = false;
            m_Grid.RowHeadersVisible = false;
            m_Grid.ColumnHeadersVisible = false;
            m_Grid.SelectionMode = DataGridViewSelectionMode.CellSelect;
            m_Grid.MultiSelect = false;
            m_Grid.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            Cols = new ColumnCollection(m_Grid);
            Cols.Count = 2;
            Controls.Add(m_Grid);
            m_Grid.CellClick += (s, e) => OnClick(EventArgs.Empty);
            m_Grid.CellDoubleClick += (s, e) => OnDoubleClick(EventArgs.Empty);
            m_Grid.KeyDown += (s, e) => OnKeyDown(e);
            m_Grid.CurrentCellChanged += GridCurrentCellChanged;
            m_Grid.CellBeginEdit += GridCellBeginEdit;
            m_Grid.CellPainting += GridCellPainting;
        }

        public ColumnCollection Cols { get; private set; }

        /// <summary>
        /// These five properties are only stored here and change no drawing, while the library's
        /// grid uses them for the grid lines of fixed cells and for its outline tree.
        /// </summary>
        public Color GridColorFixed { get; set; }
        public Image NodeClosedPicture { get; set; }
        public Image NodeOpenPicture { get; set; }
        public int OutlineCol { get; set; }
        public Color TreeColor { get; set; }

        /// <summary>Editor of the cell about to be edited, set in BeforeEdit: "" a text box,
        /// "a|b|c" a list of choices, "..." a cell button; null leaves the cell read-only.</summary>
        public string ComboList { get; set; }

        public void BeginInit() { }

        public void EndInit() { }

        internal void SetCell(int row, int col, string text)
        {
            while (m_Grid.Rows.Count <= row)
                m_Grid.Rows.Add();
            m_Grid[col, row].Value = text;
        }

        internal void SetRowCount(int rows)
        {
            while (m_Grid.Rows.Count > rows)
                m_Grid.Rows.RemoveAt(m_Grid.Rows.Count - 1);
            while (m_Grid.Rows.Count < rows)
                m_Grid.Rows.Add();
        }

        protected DataGridView Grid
        {
            get { return m_Grid; }
        }

        protected CellRange Current
        {
            get { return m_Current; }
        }

        private void GridCurrentCellChanged(object sender, EventArgs e)
        {
            var cell = m_Grid.CurrentCell;
            var next = (cell == null) ? new CellRange(-1, -1) : new CellRange(cell.RowIndex, cell.ColumnIndex);
            var args = new RangeEventArgs(m_Current, next);
            if (BeforeRowColChange != null)
                BeforeRowColChange(this, args);
            // A Cancel that a BeforeRowColChange handler sets is never read here, so the move
            // always goes through; in the library's grid, Cancel keeps the old cell.
            m_Current = next;
            if (EnterCell != null)
                EnterCell(this, EventArgs.Empty);
        }

        private void GridCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            ComboList = string.Empty;
            var args = new RowColEventArgs(e.RowIndex, e.ColumnIndex);
            if (BeforeEdit != null)
                BeforeEdit(this, args);
            if (args.Cancel || ComboList == null || e.RowIndex == 0)
            {
                e.Cancel = true;
            }
            else if (ComboList == "...")
            {
                e.Cancel = true;
                if (CellButtonClick != null)
                    CellButtonClick(this, new RowColEventArgs(e.RowIndex, e.ColumnIndex));
            }
            else if (ComboList.Length > 0)
            {
                e.Cancel = true;
                ShowChoices(e.RowIndex, e.ColumnIndex, ComboList.Split('|'));
            }
        }

        // a list of choices drops down under the cell; the chosen one becomes the cell's text
        private void ShowChoices(int row, int col, string[] choices)
        {
            var menu = new ContextMenuStrip();
            foreach (string choice in choices)
            {
                string text = choice;
                menu.Items.Add(text, null, (s, a) => m_Grid[col, row].Value = text);
            }
            Rectangle r = m_Grid.GetCellDisplayRectangle(col, row, false);
            menu.Show(m_Grid, new Point(r.Left, r.Bottom));
        }

        private void GridCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (OwnerDrawCell == null || e.RowIndex < 0 || e.ColumnIndex < 0)
                return;
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All);
            OwnerDrawCell(this, new OwnerDrawCellEventArgs(e.Graphics, e.RowIndex, e.ColumnIndex, e.CellBounds));
            e.Handled = true;
        }
    }

    public delegate void RowColEventArgsHandler(object sender, RowColEventArgs e);
    public delegate void RangeEventArgsHandler(object sender, RangeEventArgs e);
    public delegate void OwnerDrawCellEventHandler(object sender, OwnerDrawCellEventArgs e);
}
