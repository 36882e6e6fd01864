/*
 * Ordered list of CTrendObiator objects tied to one class id. Add ignores objects whose class id
 * differs and can also skip duplicates. Move relocates an object to a new index by shifting the
 * entries between its old and new place one step, so the count never changes.
 */
using TrendViewer3.Net20;
using System;
using System.Collections.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CTrendObiatorList</summary>
    internal class CTrendObiatorList
    {
        #region Constructors/Destructor
        protected internal CTrendObiatorList()
        {
            m_ClassId = 0;
            // The protected constructor uses class id 0 and an initial capacity of zero.
            m_ObjectList = new List<CTrendObiator>(0);
        }

        internal CTrendObiatorList(int classId)
        {
            m_ClassId = classId;
            m_ObjectList = new List<CTrendObiator>(DEFLIST_SIZE);
        }

        internal CTrendObiatorList(int classId, int size)
        {
            m_ClassId = classId;
            m_ObjectList = new List<CTrendObiator>(size);
        }

        internal CTrendObiatorList(int classId, bool deleteAll)
        {
            m_ClassId = classId;
            m_ObjectList = new List<CTrendObiator>(DEFLIST_SIZE);
        }
        #endregion

        #region Internal Methods
        internal bool Move(int pos, ref CTrendObiator pObject)
        {
            return Move(pos, ref pObject, -1);
        }

        internal bool Move(int pos, ref CTrendObiator pObject, int curPos)
        {
	        // curPos is only a hint: if it is -1, or the object at that index is not pObject, the
	        // index is looked up with IndexOf.
	        if ((curPos == -1) || ((object) pObject != m_ObjectList[curPos]))
                curPos = m_ObjectList.IndexOf(pObject);

            // An object not in the list yields false and leaves the list unchanged.
            if (curPos == -1)
                return false;
	        if (curPos == pos)
                return true;

            // Example: in [A,B,C,D], moving A from 0 to 2 writes B to slot 0 and C to slot 1, then
            // A to slot 2, giving [B,C,A,D].
            if (curPos < pos)
            {
                for (int i = curPos; i < pos; i++)
                {
                    Replace(i, m_ObjectList[i + 1]);
                }
            }
            else
            {
                // Moving toward the front shifts each entry between pos and curPos one place
                // toward the back before pObject is written.
                for (int i = curPos; i > pos; i--)
                {
                    Replace(i, m_ObjectList[i - 1]);
                }
            }

            // pos must be a valid index. Replace removes and then inserts at the same slot, so the
            // count stays the same.
            Replace(pos, pObject);
	        return true;
        }

        
        internal int GetCount()
        {
            return m_ObjectList.Count;
        }

        internal int Find(CTrendObiator pObject)
        {
            return m_ObjectList.IndexOf(pObject);
        }

        internal void Add(CTrendObiator pObject, bool bNoDuplicate)
        {
            // An object whose class id differs from the list's is dropped without notice.
            if (GetClassId() != pObject.GetClassId())
                return;

	        // Duplicates are detected with IndexOf, that is by Equals, and only when bNoDuplicate
	        // is true.
	        if (bNoDuplicate && m_ObjectList.IndexOf(pObject) >= 0)
                return;

            m_ObjectList.Add(pObject);
        }

        internal void Replace(int pos, CTrendObiator pObject)
        {
            // The removal comes first, so pos must already exist in the list.
            m_ObjectList.RemoveAt(pos);
            m_ObjectList.Insert(pos, pObject);
        }

        internal void Remove(CTrendObiator pObject)
        {
            m_ObjectList.Remove(pObject);
        }

        internal void RemoveAll()
        {
            m_ObjectList.Clear();
        }
        #endregion

        #region Private Methods
        protected internal bool CheckClassId(CTrendObiator pObject)
        {
	        return (GetClassId() == pObject.GetClassId());
        }

        protected internal int GetClassId()
        {
            return m_ClassId;
        }

        #endregion

        #region List
        /// <summary>
        /// Initial capacity for the classId constructors that take no size.
        /// </summary>
        internal const int DEFLIST_SIZE = 33;
        private int m_ClassId;
        protected internal List<CTrendObiator> m_ObjectList;
        #endregion
    }
}
