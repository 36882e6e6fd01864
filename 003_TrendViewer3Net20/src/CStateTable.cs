using System.Collections.Generic;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// This class works with <see cref="CStateEntry" /> objects
    /// </summary>
    internal class CStateTable
    {
        /// <summary>
        /// Stores the <see cref="CStateEntry" /> objects in a list
        /// </summary>
        private List<CStateEntry> m_Table;
        
		/// <summary>
		/// Gets  objects by status
		/// </summary>
		/// <param name="state">The state</param>
		private CStateEntry GetObject(CVariantValue<int> state)
		{
			for (int i = 0; i < m_Table.Count; i++)
			{
				CStateEntry entry = m_Table[i];
				if (entry.GetState() == state)
				{
					return entry;
				}
			}
			return null;
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="CStateTable"/> class.
		/// </summary>
		internal CStateTable()
		{
			m_Table = new List<CStateEntry>(10);
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="CStateTable"/> class.
		/// </summary>
		/// <param name="size">The size.</param>
		internal CStateTable(int size)
		{
			m_Table = new List<CStateEntry>(size);
		}
		/// <summary>
		/// Releases unmanaged and - optionally - managed resources
		/// </summary>
		internal void Dispose()
		{
			m_Table.Clear();
		}
		/// <summary>
		/// Clears this instance.
		/// </summary>
		internal void Clear()
		{
			m_Table.Clear();
		}
		/// <summary>
		/// Gets the  count.
		/// </summary>
		internal int GetCount()
		{
			return m_Table.Count;
		}
		/// <summary>
		/// Sets the  count.
		/// </summary>
		/// <param name="newValue">The new value.</param>
		internal void SetCount(int newValue)
		{
			int count = m_Table.Count;
			if (newValue < 0)
			{
				return;
			}
			if (newValue < count)
			{
				for (int i = count; i > newValue; i--)
				{
					CStateEntry entry = this.m_Table[i - 1];
					if (entry != null)
					{
						m_Table.Remove(entry);
					}
				}
			}
			else
			{
				for (int i = 0; i < (newValue - count); i++)
				{
					AddEntry();
				}
			}
		}
		/// <summary>
		/// Gets the state style.
		/// </summary>
		/// <param name="state">The state.</param>
		internal CLineStyle GetStateStyle(CVariantValue<int> state)
		{
			return GetStateStyle(state, false);
		}
        /// <summary>
        /// Gets the state style.
        /// </summary>
        /// <param name="state">The state.</param>
        /// <param name="newEntry">if set to <c>true</c> [new entry].</param>
        internal CLineStyle GetStateStyle(CVariantValue<int> state, bool newEntry)
		{
			CStateEntry entry = this.GetObject(state);
			if (entry != null)
			{
				return entry.GetLineStyle();
			}
			if (newEntry)
			{
				entry = new CStateEntry();
				entry.SetState(state);
				m_Table.Add(entry);
				return entry.GetLineStyle();
			}
			return null;
		}
        /// <summary>
        /// Sets the state style.
        /// </summary>
        /// <param name="state">The state.</param>
        /// <param name="pStyle">The style.</param>
        internal void SetStateStyle(CVariantValue<int> state, CLineStyle pStyle)
		{
			CStateEntry entry = null;
			if ((entry = this.GetObject(state)) != null)
			{
				entry.SetLineStyle(pStyle);
			}
		}
        /// <summary>
        /// Determines whether the curvecolor is used only.
        /// </summary>
        /// <param name="state">The state.</param>
        internal bool GetOnlyCurveColor(CVariantValue<int> state)
		{
			CStateEntry entry = GetObject(state);
			if (entry != null)
			{
				return entry.GetOnlyCurveColor();
			}
			return false;
		}
        /// <summary>
        /// Sets the Curvecolor only mode
        /// </summary>
        /// <param name="state">The state.</param>
        /// <param name="newValue">if set to <c>true</c> [new value].</param>
        internal void SetOnlyCurveColor(CVariantValue<int> state, bool newValue)
		{
			CStateEntry entry = null;
			if ((entry = this.GetObject(state)) != null)
			{
				entry.SetOnlyCurveColor(newValue);
			}
		}
        /// <summary>
        /// Adds a new entry.
        /// </summary>
        internal void AddEntry()
		{
			CStateEntry entry = new CStateEntry();
			entry.SetState(new CVariantValue<int>(-1));
			m_Table.Add(entry);
		}
        /// <summary>
        /// Removes the state.
        /// </summary>
        /// <param name="state">The state.</param>
        internal bool RemoveState(CVariantValue<int> state)
		{
			if (this.GetCount() == 0)
			{
				return false;
			}
			CStateEntry e = this.GetObject(state);
			if (e != null)
			{
				m_Table.Remove(e);
				return true;
			}
			return false;
		}
        /// <summary>
        /// Gets the state.
        /// </summary>
        /// <param name="idx">The idx.</param>
        internal CStateEntry GetState(int idx)
		{
			if (idx<0 | idx >m_Table.Count - 1)
		        {
		          return null;
		        }
			int i=0;
			for (;i<idx;i++){

			}
			CStateEntry state = m_Table[i];
		        return state;
		}
        /// <summary>
        /// Sets the state.
        /// </summary>
        /// <param name="idx">The idx.</param>
        /// <param name="pState">State of the p.</param>
        internal void SetState(int idx, CStateEntry pState)
        {
            if (idx < 0 | idx > m_Table.Count - 1)
            {
                return;
            }
            m_Table[idx] = pState;
        }
    }
}
