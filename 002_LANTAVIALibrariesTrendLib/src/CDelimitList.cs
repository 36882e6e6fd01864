/*
 * Keeps an ordered list of string items split by one delimiter character, a tab by default. New
 * items wait in m_AddItems as delimiter-terminated text. Concat merges them into the m_List array,
 * and Count, IsEmpty, GetAt, Find and ToString run it first, so reads see pending additions. Add
 * and SetAt refuse any item that contains the delimiter.
 */
using System;

namespace LANTAVIA.Libraries.TrendLib
{
	public class CDelimitList
	{
		protected string[] m_List;
		protected char m_Delimiter = (char)9; // tab
		/// <summary>
		/// Holds pending items, each one followed by the delimiter.
		/// </summary>
		protected string m_AddItems = string.Empty;

		public CDelimitList() { }
		public CDelimitList(string list)
		{
			m_List = Split(list);
		}
		public CDelimitList(string[] list)
		{
			m_List = list;
		}
		public CDelimitList(char delimiter)
		{
			m_Delimiter = delimiter;
		}
		public CDelimitList(string list, char delimiter)
		{
			m_Delimiter = delimiter;
			m_List = Split(list);
		}
		public CDelimitList(string[] list, char delimiter)
		{
			m_Delimiter = delimiter;
			m_List = list;
		}
		/// <summary>
		/// Drops a single trailing delimiter before splitting, so with a comma "a,b," gives two
		/// items. Null or empty text gives a null list rather than one empty item.
		/// </summary>
		private string[] Split(string list)
		{
			if (list == null || list == string.Empty) return null;

			if (list.EndsWith(m_Delimiter.ToString()))
				return list.Substring(0, list.Length - 1).Split(m_Delimiter);

			return list.Split(m_Delimiter);
		}
		private bool IsValid(string szItem)
		{
			return (szItem.IndexOf(m_Delimiter.ToString()) == -1);
		}
		private void Concat()
		{
			if (m_AddItems == string.Empty) return;

			string[] addlist = Split(m_AddItems);

			int nList = (m_List == null) ? 0 : m_List.Length;
			string[] newlist = new string[nList + addlist.Length];
			if (nList > 0) m_List.CopyTo(newlist, 0);
			addlist.CopyTo(newlist, nList);

			m_AddItems = string.Empty;
			m_List = newlist;
			newlist = null;
		}
		/// <summary>
		/// Looks in the pending buffer for the item wrapped in delimiters, putting one delimiter in
		/// front so that the first pending item also matches, and then scans the merged list.
		/// </summary>
		private bool FindDuplicate(string szItem)
		{
			if (m_AddItems != string.Empty)
			{
				string added = m_Delimiter + szItem;
				if (m_AddItems.EndsWith(added)) return true;
				added = added + m_Delimiter;
				if ((m_Delimiter + m_AddItems).IndexOf(added, 0) != -1) return true;
			}

			if (m_List == null) return false;

			for (int pos = 0; pos < this.Count; pos++)
				if (m_List[pos] == szItem) return true;

			return false;
		}

		public void Clear()
		{
			m_List = null;
			m_AddItems = string.Empty;
		}

		public bool IsEmpty
		{
			get
			{
				this.Concat();
				return (m_List == null || m_List.Length == 0);
			}
		}

		public int Count
		{
			get
			{
				this.Concat();
				if (m_List != null) return m_List.Length;
				return 0;
			}
		}

		/// <summary>
		/// Searches from pos onward and returns the first matching index, or -1 when there is no
		/// match; pos must not be negative.
		/// </summary>
		public int Find(string szItem, int pos)
		{
			this.Concat();

			if (this.IsEmpty) return -1;

			for (int i = pos; i < this.Count; i++)
				if (m_List[i] == szItem) return i;

			return -1;
		}

		public int Find(string szItem) { return Find(szItem, 0); }

		/// <summary>
		/// True only when every item of the other list is found here, and false when either list is
		/// empty.
		/// </summary>
		public bool FindAllOf(CDelimitList list)
		{
			if (this.IsEmpty || list.IsEmpty) return false;

			for (int i = 0; i < list.Count; i++)
				if (this.Find(list.m_List[i]) == -1) return false;

			return true;
		}
		/// <summary>
		/// Returns this list's position of the first item, taken in the other list's order, that is
		/// found here.
		/// </summary>
		public int FindOneOf(CDelimitList list)
		{
			if (this.IsEmpty || list.IsEmpty) return -1;

			for (int i = 0; i < list.Count; i++)
			{
				int pos = this.Find(list.m_List[i]);
				if (pos != -1) return pos;
			}

			return -1;
		}

		/// <summary>
		/// When duplicates are not allowed, an item that is already present or pending is refused
		/// and false is returned.
		/// </summary>
		public bool Add(string szItem, bool duplicate)
		{
			if (!IsValid(szItem)) return false;
			if (!duplicate && FindDuplicate(szItem)) return false;

			m_AddItems = m_AddItems + szItem + m_Delimiter;

			return true;
		}
		public bool Add(string szItem) { return Add(szItem, false); }
		public void Add(CDelimitList list, bool duplicate)
		{
			for (int i = 0; i < list.Count; i++)
				Add(list.GetAt(i), duplicate);
		}
		public void Add(CDelimitList list) { Add(list, false); }

		/// <summary>
		/// Removes only the first match by joining the items before and after it and splitting the
		/// result again. Deleting b from a,b,c leaves a and c, and removing the last item leaves a
		/// null list.
		/// </summary>
		public void Delete(string szItem)
		{
			if (!IsValid(szItem)) return;

			int i = Find(szItem);
			if (i == -1) return;

			string s1 = string.Join(m_Delimiter.ToString(), m_List, 0, i);
			string s2 = string.Join(m_Delimiter.ToString(), m_List, i + 1, this.Count - (i + 1));
			string s0 = s1;
			if (s2 != string.Empty)
			{
				if (s1 != string.Empty) s0 += m_Delimiter;
				s0 += s2;
			}
			if (s0 == string.Empty)
			{
				m_List = null;
				return;
			}

			m_List = s0.Split(m_Delimiter);
		}

		/// <summary>
		/// Hands out the internal array itself, so changes made through it change the list.
		/// </summary>
		public static explicit operator object[] (CDelimitList list)
		{
			if (list.IsEmpty) return new string[0];
			return list.m_List;
		}
		public static explicit operator string(CDelimitList list)
		{
			return list.ToString();
		}

		public override string ToString()
		{
			Concat();
			if (this.IsEmpty) return string.Empty;
			return string.Join(m_Delimiter.ToString(), m_List);
		}

		public virtual string List
		{
			get { return ToString(); }
			set
			{
				m_AddItems = string.Empty;
				m_List = Split(value);
			}
		}
		public virtual string GetAt(int pos)
		{
			this.Concat();
			if (pos >= 0 && pos < this.Count) return m_List[pos];
			return string.Empty;
		}
		public virtual string GetAtTrim(int pos)
		{
			return this.GetAt(pos).Trim();
		}
		public virtual bool SetAt(int pos, string szItem)
		{
			if (!IsValid(szItem)) return false;
			if (pos < 0 || pos >= this.Count) return false;
			m_List[pos] = szItem;
			return true;
		}

		/// <summary>
		/// Joins the items with the old delimiter and splits them with the new one, so an item that
		/// contains the new character becomes several items.
		/// </summary>
		public virtual char Delimiter
		{
			get { return m_Delimiter; }
			set
			{
				Concat();
				string szList = this.ToString();
				m_Delimiter = value;
				m_List = Split(szList);
			}
		}
	}
}
