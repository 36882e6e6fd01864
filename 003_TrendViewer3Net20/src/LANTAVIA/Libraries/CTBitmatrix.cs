/*
 * Records which cells of a 64 by 64 grid are occupied: one CBitmask of rows per column, plus
 * m_Cols marking the columns that Set has written. Set writes both, ResetCol clears both, and
 * ResetRow touches only the column masks. Row queries OR all column masks together, so a row set
 * in several columns counts once.
 */
namespace LANTAVIA.Libraries
{
    /// <summary>C# Class for CTBitmatrix: occupancy of cells [column][row], a row mask for each column</summary>
    internal class CTBitmatrix<TA, TB> where TA : struct where TB : struct
    {
        #region Protected attributes
        protected internal const int MAX_COLS = 64;
        protected CBitmask m_Cols = new CBitmask();
        /// <summary>
        /// The constructor fills every slot, so no column mask is null; row and column indices must
        /// lie from 0 to 63.
        /// </summary>
        protected CBitmask[] m_pColRows = new CBitmask[MAX_COLS];
        #endregion

        #region Construction
        internal CTBitmatrix()
        {
            for (int i = 0; i < MAX_COLS; i++)
                m_pColRows[i] = new CBitmask();
        }
        #endregion

        #region Public methods
        internal bool IsSet(short row, short col)
        {
            return m_pColRows[col].IsSet(row);
        }

        internal void Set(short row, short col)
        {
            m_Cols.Set(col);
            m_pColRows[col].Set(row);
        }

        /// <summary>
        /// m_Cols is left as it is, so a column keeps counting in GetColCount() after its rows are
        /// cleared here.
        /// </summary>
        internal void ResetRow(short row)
        {
            for (int i = 0; i < MAX_COLS; i++)
                m_pColRows[i].Reset(row);
        }

        internal void ResetCol(short col)
        {
            m_Cols.Reset(col);
            m_pColRows[col].Clear();
        }

        internal int GetRowCount()
        {
            // Row 2 set in columns 0 and 5 counts as one row here, while GetColCount(2) gives two.
            return AllRows().Count();
        }

        internal int GetRowCount(int col)
        {
            return m_pColRows[col].Count();
        }

        internal int GetColCount()
        {
            return m_Cols.Count();
        }

        internal int GetColCount(short row)
        {
            int count = 0;
            for (int i = 0; i < MAX_COLS; i++)
                if (m_pColRows[i].IsSet(row))
                    count++;
            return count;
        }

        internal int GetFirstCol()
        {
            return FirstSet(m_Cols);
        }

        internal int GetFirstRow()
        {
            return FirstSet(AllRows());
        }
        #endregion

        #region Private methods
        private CBitmask AllRows()
        {
            ulong rows = 0;
            for (int i = 0; i < MAX_COLS; i++)
                rows |= (ulong)m_pColRows[i];
            return new CBitmask(rows);
        }

        private static int FirstSet(CBitmask mask)
        {
            for (int i = 0; i < mask.Length; i++)
                if (mask.IsSet(i))
                    return i;
            // -1 means the mask has no bit set.
            return -1;
        }
        #endregion
    }
}
