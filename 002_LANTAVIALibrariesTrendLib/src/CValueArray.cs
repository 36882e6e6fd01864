/*
 * Stores a sequence of CVariantValue<T> objects in an ArrayList that works either as a growing
 * linear list or, when the grow size is 0, as a fixed-size ring whose oldest entry sits at
 * m_CyclePos once the ring is full. Callers use logical positions 0..m_Count-1, and CyclePos maps
 * them to storage. Single-value writes go through SetValueToArray and IncCount, bulk writes go
 * through CopyToArray, and HandleRange then keeps cached minimum and maximum positions current.
 * Reads through GetValue pass each value through an optional shared hysteresis object and then
 * apply gain and offset to a copy, so storage changes only when CalcCalibrate writes results back.
 * A flag that tracks ascending order lets FindGreater and FindLess bisect instead of scanning.
 * Create or Adjust has to run before values are stored, because the list does not exist until
 * then.
 */
using System;
using System.Collections;
using LANTAVIA.Libraries.Core.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    #region Class CValueArray

    public class CValueArray<T>
    {
        #region Definitions

        /// <summary>
        /// Grow size used by SetCycle() and StopCycle. Any non-zero grow switches the array to
        /// linear mode, because IsCycle tests m_Grow == 0.
        /// </summary>
        public static readonly int cDefGrowRate = 512;

        /// <summary>
        /// Predicate signature that FindCompare takes; the four static comp_ methods below match
        /// it.
        /// </summary>
        protected delegate bool CompareT(CVariantValue<T> value1, CVariantValue<T> value2);

        #endregion       

        #region Variables
        
        #region private

        /// <summary>
        /// Create returns early without reallocating while this already covers the requested count.
        /// Lock caps m_Count at it.
        /// </summary>
        private int m_Size;                // Anzahl aktuell allokierter Werte/Zeiger

        /// <summary>
        /// Zero means ring mode (see IsCycle). Otherwise Increase adds it once to m_Size and twice
        /// to the list capacity.
        /// </summary>
        private int m_Grow;                // Größe zum erhöhen der Werte/Zeiger

        /// <summary>
        /// Physical index of the oldest value once the ring is full; AddValue and CopyToArray move
        /// it only in ring mode.
        /// </summary>
        private int m_CyclePos;           // zyklische Position im Array (Ring-Array)

        /// <summary>
        /// While true, SetValue refuses positions past m_Count and updates min/max at once. UnLock
        /// lifts both so bulk writes can run, and Lock then fixes m_Count and rescans.
        /// </summary>
        private bool m_IsLocked = true;   // erlaubt direkte Positionierung

        /// <summary>
        /// -1 marks the cached position as unknown, and the next HandleRange then scans every
        /// value. Both cached positions are logical and are shifted by HandleRange when the ring
        /// turns.
        /// </summary>
        private int m_MinPos = -1;        // Minimumstelle

        private int m_MaxPos = -1;        // Maximumstelle

        /// <summary>
        /// True while stored values are known to be non-decreasing, so FindGreater and FindLess can
        /// bisect. Neighbour checks in SetValueToArray can only clear it; IsLinearArray rechecks
        /// can set it again.
        /// </summary>
        private bool m_bLinear = true;    // linearer Wertverlauf

        #endregion

        #region protected

        /// <summary>
        /// Offset and gain are applied to a copy on every GetValue while m_IsCalibrate is set.
        /// SetCalibrate copies into these objects instead of keeping the caller's instances.
        /// </summary>
        protected CVariantValue<T> m_Offset = new CVariantValue<T>(TypeCode.Empty);		// Versatz für Kalibration

        protected CVariantValue<T> m_Gain = new CVariantValue<T>(TypeCode.Empty);       // Skalierungsfaktor

        /// <summary>
        /// Scratch value reused by both GetValue overloads to pass a value through m_pHisterese as
        /// a double. Each such read overwrites it with the hysteresis result.
        /// </summary>
        protected CVariantValue<double> m_TempHistereseVal = new CVariantValue<double>(0.0); // temp. Wert für die Temporäre-CalcHistereseCalibration

        /// <summary>
        /// Holds CVariantValue&lt;T&gt; objects in physical order. It stays null until Create or
        /// Adjust calls Alloc, and CopyToArray and ReAlloc use it without a null check.
        /// </summary>
        protected System.Collections.ArrayList m_pArrayList;

        /// <summary>
        /// Set by the first value written into an empty array (AddValue, CopyToArray). Later
        /// single-value writes with another DataType get vaWrongType.
        /// </summary>
        protected TypeCode m_ListType;   // Wertetyp der Liste

        protected int m_Count;       // Anzahl der gültigen Werte

        /// <summary>
        /// Logical capacity. In ring mode it is the ring size. In linear mode it is a limit that
        /// AddValue and CopyToArray raise as values arrive.
        /// </summary>
        protected int m_Bound;       // maximale Anzahl der Einträge

        /// <summary>
        /// SetValue, FillValue, Create, Increase and Clear store into it. AddValue and
        /// SetValueToPos only return their error.
        /// </summary>
        protected CValueArrayEnum.eVaError m_LastError;// letzter aufgetretener Fehler

        /// <summary>
        /// Recomputed by SetCalibrate; cleared by ResetCalibrate after CalcCalibrate has written
        /// calibrated values into storage.
        /// </summary>
        protected bool m_IsCalibrate;     // true : ist kalibriert

        /// <summary>
        /// May be shared with other arrays: SetHisterese and CopyArray call AddRef on it, and
        /// DeleteHisterese calls Release before dropping it.
        /// </summary>
        protected CVariantValueHisterese m_pHisterese = null;	// Zeiger auf Hysterese
        /// <summary>
        /// GetValue applies hysteresis only when this flag is set and m_pHisterese is not null.
        /// CopyArray takes over the source's object only if this flag is already set.
        /// </summary>
        protected bool m_bIsHisterese;	// true : es existiert eine Hysterese

        #endregion

        #endregion

        # region Constructor

        /// <summary>
        /// Leaves m_Grow at 0, so a fresh array is in ring mode with bound 0 and no list. Create or
        /// Adjust must run before values can be stored.
        /// </summary>
        public CValueArray()
        {
            m_IsLocked = true;
            m_IsCalibrate = false;
            m_Size = 0;
            m_Grow = 0;
            m_Count = 0;
            m_CyclePos = 0;
            m_Bound = 0;
            m_MinPos = -1;
            m_MaxPos = -1;

            m_LastError = CValueArrayEnum.eVaError.vaNoError;
            m_pHisterese = null;
            m_bIsHisterese = false;
        }

        #endregion

        #region Private Methodes

        /// <summary>
        /// These four wrap the CVariantValue&lt;T&gt; comparison operators so they can be passed to
        /// FindCompare as CompareT.
        /// </summary>
        private static bool comp_greater(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return (value1 > value2);
        }

        private static bool comp_greaterequal(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return (value1 >= value2);
        }

        private static bool comp_less(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return (value1 < value2);
        }

        private static bool comp_lessequal(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return (value1 <= value2);
        }

        private void Destroy()
        {
            if (m_pArrayList != null)
            {
                m_pArrayList.Clear();
            }
        }

        /// <summary>
        /// Physical index of the newest value. Example: bound 5, m_CyclePos 3, m_Count 5 gives
        /// (3+5-1)%5 = 2. With no values it returns m_CyclePos.
        /// </summary>
        private int LastPos()
        {
            if (m_Count != 0)
                return ((m_CyclePos + m_Count - 1) % m_Bound);
            return m_CyclePos;
        }

        private int CopyRawBuffer(int pos, ref int[] pBuffer, int count, bool toArray)
        {
            return CopyRawBuffer(pos, ref pBuffer, count, toArray, 0, 0);
        }

        /// <summary>
        /// Clamps count to the slots left before m_Bound and returns that clamped count. It then
        /// copies count times GetItemSize elements between pBuffer and a local array sized from the
        /// stored item count; toArray picks the direction. Example: m_Bound 10, pos 7, count 5
        /// returns 3, and for Double copies 24 elements.
        /// </summary>
        private int CopyRawBuffer(int pos, ref int[] pBuffer, int count, bool toArray, int srcOffset, int dstOffset)
        {
            int anzbyte = GetItemSize();
            int bufsize = GetBuffer() + (pos * anzbyte);
            int[] buf = new int[bufsize];
            count = Math.Min(count, m_Bound - pos);
            if (toArray)
            {
                Array.Copy(pBuffer, srcOffset, buf, dstOffset, count * anzbyte);
            }
            else
            {
                Array.Copy(buf, srcOffset, pBuffer, dstOffset, count * anzbyte);
            }
            return count;
        }

        private ArrayList GetArrayList()
        {
            return m_pArrayList;
        }
        #endregion

        #region Protected Methods

        /// <summary>
        /// Sets capacity only. The new list holds no elements, so GetBuffer returns 0 until values
        /// are added.
        /// </summary>
        protected void Alloc(int count)
        {
            m_pArrayList = new System.Collections.ArrayList(count);
        }

        /// <summary>
        /// Elements past count are removed first, because ArrayList.Capacity cannot be set below
        /// Count. m_Size follows the new capacity.
        /// </summary>
        protected bool ReAlloc(int count)
        {
            if (count < m_pArrayList.Count)
            {
                m_pArrayList.RemoveRange(count, (m_pArrayList.Count - count));
            }
            m_pArrayList.Capacity = count;
            m_Size = count;
            return true;
        }

        /// <summary>
        /// CheckBound tests against capacity and CheckCount against the number of valid values.
        /// GetItem uses the first; GetValue(pos, ref) uses the second.
        /// </summary>
        protected bool CheckBound(int pos)
        {
            return (pos >= 0 && pos < m_Bound);
        }

        protected bool CheckCount(int pos)
        {
            return (pos >= 0 && pos < m_Count);
        }

        /// <summary>
        /// Rotates ring storage so the oldest value moves to physical index 0, then sets m_CyclePos
        /// to 0. The start is taken modulo the list length, so a negative m_CyclePos (which
        /// SetBound can produce) still maps into range. Example: stored a b c d e with m_CyclePos 2
        /// become c d e a b. Linear arrays and unrotated rings are left alone.
        /// </summary>
        protected void Align()
        {
            if ((!IsCycle()) || (m_CyclePos == 0))
            {
                return;
            }
            int nbuf = GetBuffer();
            int endpos = LastPos();

            int srcPos = m_CyclePos;
            int itemSize = m_CyclePos;

            // Ring drehen: der älteste Wert steht danach an Position 0
            srcPos = ((srcPos % nbuf) + nbuf) % nbuf;
            ArrayList head = new ArrayList(m_pArrayList.GetRange(0, srcPos));
            m_pArrayList.RemoveRange(0, srcPos);
            m_pArrayList.InsertRange(nbuf - srcPos, head);
            m_CyclePos = 0;
        }

        /// <summary>
        /// Returns the physical slot for the next new value. A full ring returns the oldest slot
        /// and advances m_CyclePos, so m_Count stays at m_Bound; otherwise it returns m_Count and
        /// increments it. Example: a full ring of 4 with m_CyclePos 3 returns 3 and sets m_CyclePos
        /// to 0.
        /// </summary>
        protected int IncCount()
        {
            int pos = 0;

            if (IsCycle() && (m_Count == m_Bound))
            {
                pos = m_CyclePos;
                m_CyclePos = (m_CyclePos + 1) % m_Bound;
            }
            else
            {
                pos = m_Count;
                m_Count++;
            }
            return pos;
        }

        /// <summary>
        /// Maps a logical position to a physical index. Only a full ring is rotated; before that,
        /// positions are used as they are. Example: m_Bound 5, m_CyclePos 3, pos 4 gives (3+4)%5 =
        /// 2.
        /// </summary>
        protected int CyclePos(int pos)
        {
            if ((!IsCycle()) || (m_Count < m_Bound))
                return pos;

            return ((m_CyclePos + pos) % m_Bound);
        }

        /// <summary>
        /// Moves the ring start by count, which may be negative. C# % keeps the sign of the
        /// dividend, so a negative result is brought back into range by adding m_Bound once.
        /// Example: m_Bound 5, m_CyclePos 1, count -2 gives -1, then 4.
        /// </summary>
        protected int ShiftCyclePos(int count)
        {
            if (count > m_Bound)
            {
                count %= m_Bound;
            }
            int newpos = (m_CyclePos + count) % m_Bound;
            if (newpos < 0)
            {
                newpos += m_Bound;
            }
            m_CyclePos = newpos;
            return newpos;
        }

        protected void SetCycle()
        {
            SetCycle(cDefGrowRate);
        }

        /// <summary>
        /// Grow 0 selects ring mode and clears m_bLinear. Any other grow selects linear mode and
        /// sets m_bLinear without checking the stored values.
        /// </summary>
        protected void SetCycle(int grow)
        {
            m_Grow = grow;
            m_bLinear = (m_Grow == 0) ? false : true;
        }

        /// <summary>
        /// Returns the stored object itself, without hysteresis or calibration, so changes to it
        /// change the array. pos is checked against m_Bound, not m_Count. Null comes back for a
        /// missing list, a pos out of bound or an empty list.
        /// </summary>
        protected CVariantValue<T> GetItem(int pos)
        {
            if (m_pArrayList == null || !CheckBound(pos))
            {
                return null;
            }
            if (m_pArrayList.Count > 0)
            {
                pos = CyclePos(pos);
                return (CVariantValue<T>)m_pArrayList[pos];
            }
            return null;
        }

        /// <summary>
        /// Element width used to scale offsets in the int[] copy paths: 8 for Double, 4 for Int32,
        /// 2 for Int16, 1 for Empty. Any other type gives 0, so those copies move no elements.
        /// </summary>
        protected int GetItemSize()
        {
            switch (m_ListType)
            {
                case TypeCode.Empty: return 1;
                case TypeCode.Double: return 8;
                case TypeCode.Int16: return 2;
                case TypeCode.Int32: return 4;
                default: return 0;
            }
        }

        /// <summary>
        /// True when each element is not greater than its successor, so equal neighbours are
        /// allowed. Lists with zero or one element count as ascending.
        /// </summary>
        protected bool IsLinearArray(ArrayList arrayList)
        {
            for (int i = 0; i < (arrayList.Count - 1); i++)
            {
                if ((CVariantValue<T>)arrayList[i] > (CVariantValue<T>)arrayList[i + 1])
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Number of elements physically stored, which can differ from both m_Count and m_Bound.
        /// </summary>
        protected int GetBuffer()
        {
            int nbuf = m_pArrayList.Count;
            return nbuf;
        }

        /// <summary>
        /// Writes value at physical index pos. An existing element is replaced by removing it and
        /// inserting at the same index; a pos at or past the end appends at the end, so no gap is
        /// left. With bCheckLinear on and m_bLinear still true, only the two neighbours are
        /// compared. Any exception from the list turns into false.
        /// </summary>
        protected bool SetValueToArray(int pos, CVariantValue<T> value, bool bCheckLinear)
        {
            bool bret = true;
            try
            {
                if (pos < m_pArrayList.Count)
                {
                    // current Value on Pos
                    m_pArrayList.RemoveAt(pos);
                }
                if (pos >= m_pArrayList.Count)
                {
                    // create new Value on Pos                        
                    m_pArrayList.Add(value);
                }
                else
                {
                    m_pArrayList.Insert(pos, value);
                }

                if (bCheckLinear && m_bLinear)
                {
                    // Prüfen oberhalb und unterhalb von der jetzigen Position
                    if (pos > 0)
                    {
                        m_bLinear = ((CVariantValue<T>)m_pArrayList[pos - 1] <= value);
                    }
                    if (pos < (m_pArrayList.Count - 1))
                    {
                        m_bLinear = m_bLinear && ((CVariantValue<T>)m_pArrayList[pos + 1] >= value);
                    }
                }
            }
            catch (Exception)
            {
                bret = false;
            }
            return bret;
        }

        /// <summary>
        /// Appends the unwrapped T taken from value rather than the CVariantValue&lt;T&gt; object.
        /// Any exception gives false.
        /// </summary>
        protected bool AddValueToArray(CVariantValue<T> value)
        {
            bool bret = true;
            try
            {
                T val = default(T);
                value.GetValue(ref val);
                m_pArrayList.Add(val);
            }
            catch (System.Exception)
            {
                bret = false;
            }
            return bret;
        }

        /// <summary>
        /// Reads raw data out into pBuffer; linear arrays copy straight from pos. In a ring, pos is
        /// mapped to its physical index, and the first part runs up to the newest item or to the
        /// physical end. A second copy from physical index 0 follows only when newpos lies before
        /// endpos and count is not yet reached, with offsets scaled by GetItemSize.
        /// </summary>
        protected int CopyFromArray(int pos, ref int[] pBuffer, int count)
        {
            int ret = 0;
            if (!IsCycle())
            {
                ret = CopyRawBuffer(pos, ref pBuffer, count, (false));
                return ret;
            }

            int endpos = LastPos();
            int newpos = CyclePos(pos);
            int cnt = (newpos <= endpos) ? (endpos - newpos) : (m_Bound - newpos);
            cnt = Math.Min(cnt, count);

            ret = CopyRawBuffer(newpos, ref pBuffer, cnt, (false));
            if ((newpos < endpos) && (count > cnt))
            {
                int srcOffset = cnt * GetItemSize();
                int srcPos = srcOffset;
                int dstOffset = pBuffer.Length + srcOffset;
                ret += CopyRawBuffer(0, ref pBuffer, count - cnt, (false), srcPos, dstOffset);
            }

            return ret;
        }

        /// <summary>
        /// Bulk write from a list of CVariantValue&lt;T&gt;. Up to count items are written at
        /// logical pos (all of arrayList when count is 0 or less), replacing what is there and
        /// extending m_Count; then the min/max cache is updated. An empty array takes its type from
        /// arrayList[0]. The returned ret is the number of items requested, even when the ring
        /// keeps fewer. The inserted objects are the same instances arrayList holds.
        /// </summary>
        protected int CopyToArray(int pos, ref ArrayList arrayList, int srcPos, int count, bool bCheckLinear)
        {
            int ret = 0;
            int anzDel = 0;

            if (m_Count == 0 && arrayList.Count > 0)
            {
                CVariantValue<T> val = (CVariantValue<T>)arrayList[0];
                m_ListType = val.DataType;
            }

            if (count > 0)
                ret = Math.Min(arrayList.Count, count);
            else
                ret = arrayList.Count;

            // Linear mode: overlapping items are removed and the new ones inserted, so the list
            // grows only by the part past the old end. Example: 5 stored, pos 3, ret 4 removes 2
            // and inserts 4, giving m_Count 7. m_Bound follows the list capacity, and order is
            // rechecked over the whole list.
            if (!IsCycle())
            {
                if (pos < m_Count)
                {
                    anzDel = Math.Min((m_pArrayList.Count - pos), ret);
                    m_pArrayList.RemoveRange(pos, anzDel);
                }
                m_pArrayList.InsertRange(pos, arrayList.GetRange(srcPos, ret));
                m_Count = m_pArrayList.Count;
                if (m_Bound < m_pArrayList.Capacity)
                {
                    m_Bound = m_pArrayList.Capacity;
                }
                if (bCheckLinear && m_bLinear)
                {
                    m_bLinear = IsLinearArray(m_pArrayList);
                }
                HandleRange(0, pos, ret);
                return ret;
            }

            // When there are more items than the ring holds, only the last m_Bound source items
            // are kept, starting at physical 0. Example: m_Bound 4, ret 10 keeps source items 6 to
            // 9 and resets the ring start.
            if (ret > m_Bound)  // Werteraum muss weggeworfen werden
            {
                m_pArrayList.Clear();
                m_pArrayList.InsertRange(0, arrayList.GetRange(ret - m_Bound, m_Bound));
                m_CyclePos = 0;
                m_Count = m_Bound;
                HandleRange(0, 0, m_Count);
                return ret;
            }

            // Ring write: count1 items fit from the physical start up to the end of storage. The
            // rest wrap to physical index 0 and are taken from arrayList starting at count1.
            int newPos = CyclePos(pos);
            int oldPos = m_CyclePos;
            int count1 = Math.Min(ret, m_Bound - newPos);
            anzDel = Math.Min(m_pArrayList.Count - newPos, count1);
            anzDel = Math.Max(0, anzDel);
            m_pArrayList.RemoveRange(newPos, anzDel);
            m_pArrayList.InsertRange(newPos, arrayList.GetRange(srcPos, count1));
            if (count1 < ret)
            {
                anzDel = Math.Min(m_pArrayList.Count, ret - count1);
                m_pArrayList.RemoveRange(0, anzDel);
                m_pArrayList.InsertRange(0, arrayList.GetRange(count1, ret - count1));
            }
            // add is how far the write reached past the old end. A full ring turns by add;
            // otherwise m_Count grows and any excess becomes the new ring start. Example: m_Bound
            // 5, m_Count 3, pos 3, ret 4 puts two items at 3 and 4 and two at 0 and 1. add is 4,
            // so m_Count would be 7; m_CyclePos becomes 2 and m_Count 5, and the old third item
            // becomes the oldest.
            int add = pos + ret - m_Count;
            if (add < 0)
                add = 0;
            if (m_Count == m_Bound)
            {
                m_CyclePos = (m_CyclePos + add) % m_Bound;
            }
            else
            {
                m_Count += add;
                if (m_Count > m_Bound)
                {
                    m_CyclePos = (m_Count - m_Bound);
                    m_Count = m_Bound;
                }
            }

            // oldPos lets HandleRange shift cached min/max positions by the ring turn made above.
            HandleRange(oldPos, pos, ret);
            return ret;
        }

        /// <summary>
        /// Raw-buffer counterpart of the list overload. It follows the same linear, overflow and
        /// wrap steps through CopyRawBuffer, with offsets scaled by GetItemSize. In linear mode
        /// m_Count is set to pos + count.
        /// </summary>
        protected int CopyToArray(int pos, ref int[] pBuffer, int count)
        {
            int ret = 0;

            if (!IsCycle())
            {
                ret = CopyRawBuffer(pos, ref pBuffer, count, true);
                m_Count = pos + count;
                HandleRange(0, pos, ret);
                return ret;
            }

            if (count > m_Bound)  // Werteraum muss weggeworfen werden
            {
                // The source offset skips the count - m_Bound oldest items, so only the last
                // m_Bound are taken.
                int srcOffset = (count - m_Bound) * GetItemSize();
                int srcPos = srcOffset;
                int dstOffset = pBuffer.Length + srcOffset;
                ret = CopyRawBuffer(0, ref pBuffer, m_Bound, (true), srcPos, dstOffset);
                m_CyclePos = 0;
                m_Count = m_Bound;
                HandleRange(0, 0, m_Count);
                return ret;
            }

            int newPos = CyclePos(pos);
            int oldPos = m_CyclePos;
            int cnt = Math.Min(count, (m_Bound - newPos));
            ret = CopyRawBuffer(newPos, ref pBuffer, cnt, (true));
            if (cnt < count)
            {
                int srcOffset = cnt * GetItemSize();
                int srcPos = srcOffset;
                int dstOffset = pBuffer.Length + srcOffset;
                ret += CopyRawBuffer(0, ref pBuffer, count - cnt, true, srcPos, dstOffset);
            }

            // Same ring advance as the list overload: a full ring turns by add; otherwise m_Count
            // grows and any overflow moves m_CyclePos.
            int add = pos + ret - m_Count;
            if (add < 0)
                add = 0;
            if (m_Count == m_Bound)
            {
                m_CyclePos = (m_CyclePos + add) % m_Bound;
            }
            else
            {
                m_Count += add;
                if (m_Count > m_Bound)
                {
                    m_CyclePos = (m_Count - m_Bound);
                    m_Count = m_Bound;
                }
            }

            HandleRange(oldPos, pos, ret);
            return ret;
        }

        /// <summary>
        /// Copies count values from array at srcPos into this array at dstPos. count is first
        /// clamped to what the source holds and to this array's bound. The source's gain and offset
        /// become this array's calibration, and its hysteresis object is shared when this array
        /// already has hysteresis enabled.
        /// </summary>
        protected int CopyArray(int dstPos, CValueArray<T> array, int srcPos, int count, bool typeSafe, bool bCheckLinear)
        {
            count = Math.Min(count, array.GetCount() - srcPos);
            count = Math.Min(count, m_Bound - dstPos);

            bool bSameType = (GetTypeValueArray() == array.GetTypeValueArray());

            SetCalibrate(array.m_Gain, array.m_Offset);

            if (m_bIsHisterese && array.m_pHisterese != null)
            {
                m_pHisterese = array.m_pHisterese;
                m_pHisterese.AddRef();
            }

            // Same element type: values go through CopyToArray as the source's stored objects,
            // which both arrays then hold. A rotated source ring is read with GetArray, whose
            // logical order differs from its list order. An unrotated source list is passed in
            // directly, because its list order matches its logical order.
            if (bSameType)
            {
                int ret = 0;

                if (array.IsCycle() && array.GetCyclePos() > 0)
                {
                    // arraypos is the source's physical index of srcPos, capped at count. The
                    // first count - arraypos values are copied as one block and the rest one at a
                    // time. Example: count 10 and physical index 3 give one block of 7 and three
                    // single copies.
                    int arraypos = array.CyclePos(srcPos);
                    if (count < arraypos)
                    {
                        arraypos = count;
                    }
                    int normcount = count - arraypos;

                    if (normcount > 0)
                    {
                        ArrayList pList = new ArrayList();
                        array.GetArray(ref pList, srcPos, normcount);
                        ret = CopyToArray(dstPos, ref pList, 0, pList.Count, (bCheckLinear));
                    }

                    for (int i = normcount; i < count; i++)
                    {
                        ArrayList pList = new ArrayList();
                        array.GetArray(ref pList, i + srcPos, 1);
                        ret += CopyToArray(dstPos + i, ref pList, 0, pList.Count, (bCheckLinear));
                    }
                }
                else
                {
                    ArrayList pList = array.GetArrayList();
                    ret = CopyToArray(dstPos, ref pList, srcPos, count, bCheckLinear);
                }
                return ret;
            }
            // Different types: with typeSafe nothing is copied. Otherwise values are read one by
            // one through GetValue, so the source's hysteresis and calibration apply. They are
            // written with SetValue while unlocked, so positions past m_Count are accepted. Lock
            // then sets m_Count to dstPos + count (capped at m_Size), resets m_CyclePos and
            // rescans min/max.
            if (typeSafe)
            {
                return 0;
            }

            UnLock();

            for (int i = 0; i < count; i++)
            {
                CVariantValue<T> val = new CVariantValue<T>(TypeCode.Empty);
                array.GetValue(srcPos + i, ref val);
                SetValue(dstPos + i, val, bCheckLinear);
            }

            Lock(dstPos + count);
            return count;
        }

        /// <summary>
        /// Applies only when this array already holds values and its calibration differs from the
        /// source's. With calibPersist, the first dstPos stored values are rewritten with a
        /// combined calibration before the copy adopts the source's gain and offset. The combined
        /// gain is ownGain / srcGain, and the offset is ownOffset / srcGain - srcOffset / srcGain.
        /// Example: own gain 2 and offset 1 with source gain 4 and offset 3 give gain 0.5 and
        /// offset 0.25 - 0.75 = -0.5.
        /// </summary>
        protected int CopyArray(int dstPos, CValueArray<T> array, int srcPos, int count, bool typeSafe, bool calibPersist, bool bCheckLinear)
        {
            bool bCalibUpdate = m_Count > 0 && (array.m_Gain != m_Gain || array.m_Offset != m_Offset);
            if (bCalibUpdate)
            {
                if (calibPersist)
                {
                    CVariantValue<T> gFactor1 = new CVariantValue<T>(1.0) / array.m_Gain;
                    CVariantValue<T> oOffset1 = array.m_Offset / array.m_Gain * (new CVariantValue<T>(-1.0));
                    CVariantValue<T> gainFactor = m_Gain * gFactor1;
                    CVariantValue<T> offValue = gFactor1 * m_Offset + oOffset1;
                    SetCalibrate(gainFactor, offValue);
                    CalcCalibrate(0, dstPos, (bCheckLinear));
                    SetCalibrate(array.m_Gain, array.m_Offset);
                }
            }
            return CopyArray(dstPos, array, srcPos, count, (typeSafe), (bCheckLinear));
        }

        /// <summary>
        /// Bisects an ascending range for a position whose value is greater than value. It returns
        /// pos at once when the first value already is greater. For a probe greater than value, the
        /// neighbour below decides: if that one is smaller, the probe is returned; otherwise the
        /// search moves left. Example: 1 3 5 7 with value 4 probes index 2 (5), sees 3 below and
        /// returns 2. A failed GetValue or an exhausted range gives -1.
        /// </summary>
        protected int FindBinaryGreater(int pos, int count, CVariantValue<T> value)
        {
            int maxpos = Math.Min(pos + count, m_Count);
            int minpos = pos;
            int testpos = 0;
            bool found = false;

            CVariantValue<T> testval = new CVariantValue<T>(GetTypeValueArray());
            if (GetValue(pos, ref testval) != CValueArrayEnum.eVaError.vaNoError)
                return (-1);

            if (testval > value) return pos;

            while (!found)
            {
                testpos = minpos + (maxpos - minpos) / 2;
                if (maxpos < minpos)
                {
                    return (-1);
                }
                if (GetValue(testpos, ref testval) != CValueArrayEnum.eVaError.vaNoError)
                    return (-1);

                if (testval == value)
                { // kehrt man ein This geht das als Ergebniss auch in Ordnung
                    GetValue(testpos + 1, ref testval);

                    if (testval > value) return testpos + 1;
                }

                if (testval > value)
                {
                    GetValue(testpos - 1, ref testval);
                    if (testval < value) return testpos;
                    maxpos = testpos - 1;
                    continue;
                }
                minpos = testpos + 1;
            }
            return (-1);
        }

        /// <summary>
        /// Bisects an ascending range for the last position whose value is below value, returning
        /// -1 when the first value is already greater. A probe equal to value returns the position
        /// before it if that value is smaller; a probe equal to value at position 0 is returned as
        /// is. Example: 1 3 5 7 with value 4 probes 5 at index 2 and moves left, then probes 1 at 0
        /// and 3 at 1. The successor of 3 is 5, which is greater, so 1 is returned.
        /// </summary>
        protected int FindBinaryLess(int pos, int count, CVariantValue<T> value)
        {
            int maxpos = Math.Min(pos + count, m_Count);
            int minpos = pos;
            int testpos = 0;
            bool found = false;

            CVariantValue<T> testval = new CVariantValue<T>(GetTypeValueArray());
            if (GetValue(pos, ref testval) != CValueArrayEnum.eVaError.vaNoError)
                return (-1);

            if (testval > value)
                return (-1);

            while (!found)
            {
                testpos = minpos + (maxpos - minpos) / 2;
                if (maxpos < minpos)
                {
                    return (-1);
                }
                if (GetValue(testpos, ref testval) != CValueArrayEnum.eVaError.vaNoError)
                    return (-1);

                if (testval == value)
                { // kehrt man ein This geht das als Ergebniss auch in Ordnung
                    if ((testpos - 1) < 0) return testpos;
                    GetValue(testpos - 1, ref testval);
                    if (testval < value) return testpos - 1;
                }
                if (testval > value)
                {
                    maxpos = testpos - 1;
                    continue;
                }
                if ((testpos + 1) >= (pos + count)) return testpos;
                GetValue(testpos + 1, ref testval);
                if (testval > value) return testpos;
                minpos = testpos + 1;
            }
            return (-1);
        }

        /// <summary>
        /// Linear scan of [pos, min(pos + count, m_Count)) using display values. Returns the first
        /// position where compare(stored, value) holds, else -1.
        /// </summary>
        protected int FindCompare(int pos, int count, CVariantValue<T> value, CompareT compare)
        {
            int maxpos = Math.Min(pos + count, m_Count);

            CVariantValue<T> testval = new CVariantValue<T>(GetTypeValueArray());

            for (int i = pos; i < maxpos; i++)
            {
                GetValue(i, ref testval);
                if (compare(testval, value))
                {
                    return i;
                }
            }
            return (-1);
        }

        /// <summary>
        /// Scans for the first value below value1 (lower set true) or above value2 (lower false);
        /// the bounds themselves count as inside. Returns -1 when value1 &gt; value2 or nothing
        /// lies outside; lower then holds whatever it was last given, possibly the caller's own
        /// value.
        /// </summary>
        protected int FindOutside(int pos, int count, CVariantValue<T> value1, CVariantValue<T> value2, ref bool lower)
        {

            if (value1 > value2) return (-1);

            int maxpos = Math.Min(pos + count, m_Count);

            CVariantValue<T> testval = new CVariantValue<T>(GetTypeValueArray());

            for (int i = pos; i < maxpos; i++)
            {
                GetValue(i, ref testval);
                lower = testval < value1;
                if (lower || testval > value2)
                {
                    return i;
                }
            }
            return (-1);
        }

        /// <summary>
        /// Keeps m_MinPos and m_MaxPos valid after count values were written at logical pos. In a
        /// ring, a write covering the whole ring drops both. Otherwise both positions and pos move
        /// back by the distance the ring start turned, wrapped into 0..m_Bound-1. Example: m_Bound
        /// 10 with the start moved from 8 to 1 gives dif 3, so a cached minimum at 5 becomes 2.
        /// </summary>
        protected void HandleRange(int oldCyclePos, int pos, int count)
        {
            if (IsCycle())
            {
                if (count >= m_Bound)
                {
                    m_MinPos = m_MaxPos = (-1);
                }
                else
                {
                    int dif = m_CyclePos - oldCyclePos;
                    if (dif < 0) dif += m_Bound;
                    m_MinPos -= dif;
                    m_MaxPos -= dif;
                    pos -= dif;
                }
            }

            // A cached extreme inside the written range (end included) may have been overwritten,
            // and one at -1 or shifted below it is unknown; either case forces a scan of all
            // m_Count values. Otherwise only the written range is scanned, and a cached position
            // is replaced only by a strictly smaller minimum or a strictly larger maximum.
            bool invalid = (m_MinPos >= pos && m_MinPos <= pos + count) ||
                            (m_MaxPos >= pos && m_MaxPos <= pos + count);

            bool comp = invalid || (m_MinPos <= -1) || (m_MaxPos <= -1);

            if (comp)
            {
                // ungültig : überall anschauen
                pos = 0;
                count = m_Count;
            }
            int smallpos = 0;
            int greatpos = 0;
            FindMinMax(pos, count, ref smallpos, ref greatpos);

            CVariantValue<T> value = new CVariantValue<T>(TypeCode.Empty);
            CVariantValue<T> smallvalue = new CVariantValue<T>(TypeCode.Empty);
            CVariantValue<T> greatvalue = new CVariantValue<T>(TypeCode.Empty);

            if (comp)
            {
                m_MinPos = smallpos;
            }
            else
            {
                GetMinValue(ref value);
                GetValue(smallpos, ref smallvalue);
                if (smallvalue < value)
                    m_MinPos = smallpos;
            }
            if (comp)
            {
                m_MaxPos = greatpos;
            }
            else
            {
                GetMaxValue(ref value);
                GetValue(greatpos, ref greatvalue);
                if (greatvalue > value)
                    m_MaxPos = greatpos;
            }
        }

        /// <summary>
        /// Writes calibrated values into storage. Each value from pos is read through GetValue, so
        /// hysteresis and calibration apply, and the list is written back with CopyToArray.
        /// ResetCalibrate has to follow, or the calibration would be applied a second time on the
        /// next read. With calibration active every read yields a new object, so stored objects are
        /// replaced rather than changed.
        /// </summary>
        protected virtual void CalcCalibrate(int pos, int count, bool bCheckLinear)
        {
            if (!m_IsCalibrate) return;

            int maxpos = Math.Min(pos + count, m_Count);
            ArrayList pList = new ArrayList();
            CVariantValue<T> tempval = new CVariantValue<T>(TypeCode.Empty);

            for (int i = pos; i < maxpos; i++)
            {
                GetValue(i, ref tempval);
                pList.Add(tempval);
            }

            CopyToArray(pos, ref pList, pos, pList.Count, (bCheckLinear));

            ResetCalibrate();
        }


        /// <summary>
        /// Treats each stored value as a double and passes it through ctzvOld.ConvertUTC with
        /// oldTzi and then ConvertLocal with newTzi. The result is written back into the same
        /// stored object, so anyone holding that object sees the change. Every physical element is
        /// converted, regardless of ring order.
        /// </summary>
        public void ReCalcTimeZoneValues(TimeZoneInfo oldTzi, TimeZoneInfo newTzi)
        {
            CTimeZoneValue ctzvOld = new CTimeZoneValue(oldTzi);
            if (oldTzi != newTzi)
            {
                for (int i = 0; i < m_pArrayList.Count; i++)
                {
                    CVariantValue<T> cvtTemp = (CVariantValue<T>)m_pArrayList[i];
                    double dTemp = 0;
                    cvtTemp.GetConvertValue(ref dTemp);
                    ctzvOld.ConvertUTC(oldTzi, ref dTemp);
                    ctzvOld.ConvertLocal(newTzi, ref dTemp);
                    cvtTemp.SetConvertValue(dTemp);
                }
            }
        }

        #endregion
        #region Public methods

        /// <summary>
        /// Takes size, grow mode, type and bound from another array; values, calibration and
        /// hysteresis are not copied. m_Count is reset to 0 either way. Because Create returns
        /// early when m_Size already suffices, a larger existing list is kept.
        /// </summary>
        public void Adjust(CValueArray<T> array)
        {
            Create(array.m_Size, array.m_Grow, array.m_ListType);
            m_Bound = array.m_Bound;
        }

        /// <summary>
        /// Same as above for int and double arrays. It can read their private fields because C#
        /// grants access across constructed types of the same generic class.
        /// </summary>
        public void Adjust(CValueArray<int> array)
        {
            Create(array.m_Size, array.m_Grow, array.m_ListType);
            m_Bound = array.m_Bound;
        }

        public void Adjust(CValueArray<double> array)
        {
            Create(array.m_Size, array.m_Grow, array.m_ListType);
            m_Bound = array.m_Bound;
        }

        /// <summary>
        /// Always resets type, grow mode, m_Count and the last error. Only when count exceeds
        /// m_Size is a new empty list allocated, with m_Bound equal to count, offset 0 and gain 1.
        /// grow 0 selects ring mode.
        /// </summary>
        public bool Create(int count, int grow, TypeCode tCode)
        {
            m_ListType = tCode;
            m_Count = 0;

            m_Grow = grow;

            m_LastError = CValueArrayEnum.eVaError.vaNoError;

            if (m_Size >= count)
            {
                return true; // bereits erzeugt
            }
            Destroy();          // Ggf. das vorhandene Array löschen    
            Alloc(count);     // Array allokieren (Null init)
            m_Size = count;   // Anzahl von Pointern Allokiert
            m_Bound = m_Size; // maximale Anzahl derEinträge
            m_Offset = new CVariantValue<T>(0.0);
            m_Gain = new CVariantValue<T>(1.0);
            return true;
        }

        /// <summary>
        /// Passes grow 0, so this overload always leaves the array in ring mode and keeps the
        /// current type.
        /// </summary>
        public bool Create(int count)
        {
            return Create(count, 0, m_ListType);
        }

        /// <summary>
        /// Linear mode only; a ring returns true unchanged. With count 0 it grows only when full
        /// and takes m_Size as the base; a count below m_Size needs nothing. The new size is count
        /// + m_Grow, and the list capacity gets one more m_Grow on top. Example: m_Size 100, m_Grow
        /// 512, full: count becomes 612, capacity 1124, and m_Size and m_Bound 612. Fails when
        /// m_Bound is below m_Size.
        /// </summary>
        public bool Increase(int count)
        {
            m_LastError = CValueArrayEnum.eVaError.vaNoError;

            if (IsCycle()) return true;

            if (count == 0)
            {
                if (m_Count < m_Bound)
                {
                    return true;
                }
                // allocate space in grow size
                count = m_Size;
            }
            else
            {
                if (count < m_Size)
                {
                    return true;
                }
            }

            if (m_Bound < m_Size)
            {
                return false;    // Status nicht OK
            }

            count += m_Grow;
            ReAlloc(count + m_Grow);
            m_Size = count;
            m_Bound = count;
            return true;
        }

        public bool Increase()
        {
            return Increase(0);
        }

        /// <summary>
        /// Empties values and positions but keeps size, bound, type and calibration. m_bLinear
        /// restarts true in linear mode and false in a ring.
        /// </summary>
        public void Clear()
        {
            m_Count = m_CyclePos = 0;
            m_MinPos = m_MaxPos = (-1);
            m_LastError = CValueArrayEnum.eVaError.vaNoError;
            m_bLinear = IsCycle() ? false : true;
            if (m_pArrayList != null)
            {
                m_pArrayList.Clear();
            }
        }

        public void Clear(CVariantValue<T> value, bool bCheckLinear)
        {
            FillValue(0, m_Bound, value, bCheckLinear);
            Clear();
        }

        public int GetSize()
        {
            return m_Size;  // Anzahl aktuell allokierter Werte/Zeiger
        }

        public int GetCount()
        {
            return m_Count;  // Anzahl verfügbarer Werte
        }

        public int GetCyclePos()
        {
            return m_CyclePos;	// aktuelle zyklische Arrayposition
        }

        public CValueArrayEnum.eVaError GetLastError()
        {
            return m_LastError;	// Liefert die letzte Fehlernummer
        }

        public int GetBound()
        {
            return m_Bound;
        }

        /// <summary>
        /// Changes the logical capacity and keeps the newest values when shrinking. A ring may take
        /// 0, meaning m_Size. A linear array ignores 0 or less. Negative values and the current
        /// bound are always ignored.
        /// </summary>
        public void SetBound(int bound)
        {
            if ((!IsCycle()) && (bound <= 0))
            {
                return;
            }
            if ((bound == m_Bound) || (bound < 0))
            {
                return;
            }

            // Shrinking a ring that holds more than bound values moves the start to the oldest of
            // the newest bound values; a negative result is wrapped by Align. Example: full ring
            // of 10 with m_CyclePos 4 gives LastPos 3 and start 3 - 6 + 1 = -2. Align rotates from
            // physical 8, and the cut to 6 keeps physical 8, 9 and 0 to 3, the six newest.
            if (IsCycle())
            {
                if (bound > 0 && bound < m_Bound && m_Count > bound)
                {
                    m_CyclePos = (LastPos() - bound + 1);
                }
                Align();
                if (bound > 0 && m_pArrayList.Count > bound)
                {   // verworfene Werte hinter der Grenze entfernen
                    m_pArrayList.RemoveRange(bound, m_pArrayList.Count - bound);
                }
            }
            else
            {
                // A linear shrink keeps the last bound values through Mid. Example: 8 values with
                // bound 5 drop the first 3. With fewer values than bound, Mid gets a negative
                // start and does nothing.
                if (bound == 0)
                {
                    bound = m_Size;
                }
                if (m_Count > 0 && bound < m_Bound)
                {
                    Mid((m_Count - bound), bound);
                }
            }

            if (bound > m_Size)
            {
                if (!(ReAlloc(bound)))
                {
                    return;
                }
            }
            else if (bound == 0)
            {
                bound = m_Size;
            }
            m_Bound = bound;
            if (m_Count > bound)  // Spezialfall für Rohdaten schalten
            {
                m_Count = bound;
            }
            m_MinPos = m_MaxPos = (-1);   // Min/Max der verbliebenen Werte neu suchen
            if (m_Count > 0)
            {
                HandleRange(m_CyclePos, 0, m_Count);
            }
        }

        /// <summary>
        /// True once m_Count reaches m_Bound. A full ring stays filled, because new values
        /// overwrite the oldest.
        /// </summary>
        public bool IsFilled()
        {
            return (m_Bound == m_Count);
        }

        /// <summary>
        /// Ring mode depends only on m_Grow being 0, so Create with grow 0, Create(count) and
        /// StartCycle all select it.
        /// </summary>
        public bool IsCycle()
        {
            return (m_Grow == 0);
        }

        /// <summary>
        /// Switching to a ring keeps the stored values and their order; m_CyclePos is not changed.
        /// </summary>
        public void StartCycle()
        {
            SetCycle(0);
            m_bLinear = false;
        }

        /// <summary>
        /// Switches to linear mode with the default grow rate. SetCycle sets m_bLinear true, and a
        /// full check replaces that only when bCheckLinear is set.
        /// </summary>
        public void StopCycle(bool bCheckLinear)
        {
            SetCycle();
            if (bCheckLinear)
            {
                m_bLinear = IsLinearArray(m_pArrayList);
            }
        }

        /// <summary>
        /// Appends value as the newest entry. The first value into an empty array sets the type,
        /// and later values of another type get vaWrongType. A full linear array raises m_Bound by
        /// one and lets the list grow. A full ring overwrites the oldest slot at m_CyclePos, which
        /// IncCount then advances. Example: a full ring of 3 with m_CyclePos 1 writes physical 1
        /// and sets m_CyclePos to 2.
        /// </summary>
        public CValueArrayEnum.eVaError AddValue(CVariantValue<T> value, bool bCheckLinear)
        {
            if (m_Count == 0)
            {
                m_ListType = value.DataType;
            }
            if (value.DataType != GetTypeValueArray())
            {
                return CValueArrayEnum.eVaError.vaWrongType;
            }
            if ((!IsCycle()) && (m_Count >= m_Bound))
            {
                m_Bound++;
            }

            int oldPos = m_CyclePos;
            if (IsCycle() && m_Count >= m_Bound)
            {
                SetValueToArray(oldPos, value, (bCheckLinear));
            }
            else if (GetCount() <= m_Count)
            {
                SetValueToArray(m_Count, value, (bCheckLinear));
            }

            IncCount();
            HandleRange(oldPos, m_Count - 1, 1);
            return CValueArrayEnum.eVaError.vaNoError;
        }

        /// <summary>
        /// Writes value at logical pos, replacing an existing value or appending when pos is at or
        /// past m_Count; positions past the end are pulled back to m_Count. In a ring, a pos at or
        /// beyond m_Bound appends through IncCount, and pos is reduced modulo m_Bound only for the
        /// min/max update.
        /// </summary>
        public CValueArrayEnum.eVaError SetValueToPos(int pos, CVariantValue<T> value, bool bCheckLinear)
        {
            if (value.DataType != GetTypeValueArray())
            {
                return CValueArrayEnum.eVaError.vaWrongType;
            }
            if ((!IsCycle()) && m_Count >= m_Bound)
            {
                m_Bound++;
            }
            if (IsCycle() && pos >= m_Bound)
            { // für ständige SetValue Projektkonfiguration z.B.
                pos = pos % m_Bound;
                SetValueToArray(IncCount(), value, (bCheckLinear));
            }
            else
            {
                if (pos > m_Count)
                { // muss voher Increase machen
                    pos = m_Count;
                }
                // IncCount is evaluated only in the append case and advances m_Count or the ring
                // start before the write.
                SetValueToArray((pos < m_Count) ? CyclePos(pos) : IncCount(), value, (bCheckLinear));
            }
            HandleRange(m_CyclePos, pos, 1);
            return CValueArrayEnum.eVaError.vaNoError;
        }

        /// <summary>
        /// Overwrites logical pos without changing m_Count. A pos at or past m_Bound returns
        /// vaWrongType. While locked, a pos past m_Count returns vaOverflow, and a pos equal to
        /// m_Count is written into storage but not counted. Unlocked writes skip the min/max
        /// update, which Lock performs afterwards.
        /// </summary>
        public CValueArrayEnum.eVaError SetValue(int pos, CVariantValue<T> value, bool bCheckLinear)
        {
            if (value.DataType != GetTypeValueArray())
            {
                return CValueArrayEnum.eVaError.vaWrongType;
            }
            if (pos >= m_Bound)
            {
                return m_LastError = CValueArrayEnum.eVaError.vaWrongType;
            }
            if (m_IsLocked && pos > m_Count)
            {
                return m_LastError = CValueArrayEnum.eVaError.vaOverflow;
            }
            SetValueToArray(CyclePos(pos), value, (bCheckLinear));
            if (m_IsLocked)
            {
                HandleRange(m_CyclePos, pos, 1);
            }
            return CValueArrayEnum.eVaError.vaNoError;
        }

        /// <summary>
        /// Writes count entries of value from logical pos on and cuts the array there: m_Count is
        /// set to pos first, and each entry goes through AddValue. Example: 10 values and
        /// FillValue(2, 3) leave m_Count 5. Every slot receives the same value object. A ring asked
        /// for more than m_Bound fills the whole ring from physical 0. A linear array grows with
        /// Increase and returns vaOverflow if that fails.
        /// </summary>
        public CValueArrayEnum.eVaError FillValue(int pos, int count, CVariantValue<T> value, bool bCheckLinear)
        {
            if (count <= 0)
            {
                return CValueArrayEnum.eVaError.vaNoError;
            }

            if (pos >= m_Bound)
            {
                return m_LastError = CValueArrayEnum.eVaError.vaOutOfRange;
            }

            if (IsCycle())
            {
                if (count > m_Bound)
                {
                    pos = 0;
                    count = m_Bound;
                    m_CyclePos = 0;
                }
            }
            else
            {
                int someints = pos + count;
                if (someints > m_Bound)
                {
                    if (!(Increase(someints)))
                    {
                        return m_LastError = CValueArrayEnum.eVaError.vaOverflow;
                    }
                }
            }
            m_Count = pos;
            for (int i = 0; i < count; i++)
            {
                AddValue(value, bCheckLinear);
            }
            HandleRange(m_CyclePos, pos, count);
            return CValueArrayEnum.eVaError.vaNoError;
        }

        /// <summary>
        /// Display value at logical pos: hysteresis first, then gain and offset applied to a copy,
        /// so storage stays unchanged. Returns null for pos at or past m_Count.
        /// </summary>
        public CVariantValue<T> GetValue(int pos)
        {
            if (pos >= m_Count) return (null);

            pos = CyclePos(pos);
            CVariantValue<T> value = (CVariantValue<T>)m_pArrayList[pos];

            // Hysterese berechnen
            if (m_bIsHisterese && m_pHisterese != null)
            {
                // Hysteresis works in double: the value is converted with Convert.ChangeType,
                // passed through m_pHisterese via the shared m_TempHistereseVal, and wrapped in a
                // new CVariantValue<T>.
                T val = default(T);
                value.GetValue(ref val);
                double dNewValue = (double)Convert.ChangeType(val, typeof(double));

                m_TempHistereseVal.SetValue(dNewValue);
                m_TempHistereseVal = m_pHisterese.Histerese(m_TempHistereseVal);
                m_TempHistereseVal.GetValue(ref dNewValue);
                value = new CVariantValue<T>(dNewValue);
            }

            if (m_IsCalibrate)
            {
                // Only temporarily displayed !!!
                CVariantValue<T> tempval = new CVariantValue<T>(value);
                tempval.CalcCalibrate(m_Offset, m_Gain);
                value = tempval;
            }

            return value;
        }

        /// <summary>
        /// Same pipeline as GetValue(pos), but positions outside 0..m_Count-1 return vaOverflow and
        /// leave value untouched. Without hysteresis and calibration, value becomes the stored
        /// object itself, not a copy.
        /// </summary>
        public CValueArrayEnum.eVaError GetValue(int pos, ref CVariantValue<T> value)
        {
            if (!(CheckCount(pos)))
            {
                return CValueArrayEnum.eVaError.vaOverflow;
            }
            value = GetItem(pos);

            // Hysterese berechnen
            if (m_bIsHisterese && m_pHisterese != null)
            {
                T val = default(T);
                value.GetValue(ref val);
                double dNewValue = (double)Convert.ChangeType(val, typeof(double));

                m_TempHistereseVal.SetValue(dNewValue);
                m_TempHistereseVal = m_pHisterese.Histerese(m_TempHistereseVal);
                m_TempHistereseVal.GetValue(ref dNewValue);
                value = new CVariantValue<T>(dNewValue);
            }

            if (this.m_IsCalibrate)
            {
                CVariantValue<T> tempval = new CVariantValue<T>(value);
                tempval.CalcCalibrate(m_Offset, m_Gain);
                value = tempval;
            }
            return CValueArrayEnum.eVaError.vaNoError;
        }

        public bool GetLinearValues()
        {
            return m_bLinear;
        }

        /// <summary>
        /// Rechecks order over the whole list in linear mode; a ring keeps m_bLinear as it is.
        /// </summary>
        public void SetLinear()
        {
            if (this.IsCycle()) return;

            this.m_bLinear = IsLinearArray(this.m_pArrayList);
        }

        public int AddArray(CValueArray<T> array, int pos, int count)
        {
            return AddArray(array, pos, count, false);
        }

        /// <summary>
        /// Appends at the end of this array with typeSafe and linear checking on, so an array of
        /// another element type adds nothing. adjCalib is passed on as calibPersist.
        /// </summary>
        public int AddArray(CValueArray<T> array, int pos, int count, bool adjCalib)
        {
            if (count <= 0) return 0;

            return CopyArray(m_Count, array, pos, count, true, adjCalib, true);
        }

        /// <summary>
        /// Newest display value, or an empty value of the array's type when the array holds none.
        /// </summary>
        public CVariantValue<T> LastValue()
        {
            CVariantValue<T> value = new CVariantValue<T>(GetTypeValueArray());
            if (m_Count > 0)
            {
                GetValue(m_Count - 1, ref value);
            }
            return value;
        }

        /// <summary>
        /// Reverses physical storage order, which matches logical order only in linear mode or an
        /// unrotated ring.
        /// </summary>
        public void MakeReverse(int pos, int count)
        {
            if ((pos + count) > m_pArrayList.Count) return;
            m_pArrayList.Reverse(pos, count);
        }

        /// <summary>
        /// Keeps count values starting at physical pos and moves them to the front. Example: 10
        /// values with Mid(3, 4) keep items 3 to 6 and set m_Count to 4. Rings and ranges past
        /// m_Bound are ignored, and m_Bound itself stays.
        /// </summary>
        public void Mid(int pos, int count)
        {
            if (IsCycle() || pos < 0 || pos + count > m_Bound)
            { // Gegenüberstellung Arry-Cyclus
                return;
            }
            // die count Werte ab pos an den Anfang holen
            m_pArrayList.RemoveRange(0, Math.Min(pos, m_pArrayList.Count));
            if (m_pArrayList.Count > count)
            {
                m_pArrayList.RemoveRange(count, m_pArrayList.Count - count);
            }
            m_Count = count;
            m_CyclePos = 0;
        }

        public void Left(int count)
        {
            Mid(0, count);
        }

        /// <summary>
        /// Returns a clone so callers cannot change the calibration in place; GetGain does the
        /// same.
        /// </summary>
        public CVariantValue<T> GetOffset()
        {
            return m_Offset.Clone();
        }

        public void SetOffset(CVariantValue<T> value)
        {
            SetCalibrate(m_Gain, value);
        }

        public CVariantValue<T> GetGain()
        {
            return m_Gain.Clone();
        }

        public void SetGain(CVariantValue<T> value)
        {
            SetCalibrate(value, m_Offset);
        }

        public void Move(CVariantValue<T> value, bool bCheckLinear)
        {
            Move(value, false, bCheckLinear);
        }

        /// <summary>
        /// Sets the offset and keeps the gain. With persist, CalcCalibrate writes the calibration
        /// into storage and then resets it.
        /// </summary>
        public void Move(CVariantValue<T> value, bool persist, bool bCheckLinear)
        {
            SetOffset(value);
            if (persist)
            {
                CalcCalibrate(bCheckLinear);
            }
        }

        public void CalcCalibrate(bool bCheckLinear)
        {
            CalcCalibrate(0, GetCount(), (bCheckLinear));
        }

        /// <summary>
        /// Returns the cached position and reads its display value. When the cache is unknown it
        /// returns -1 and sets value to null. No scan is made here.
        /// </summary>
        public int GetMaxValue(ref CVariantValue<T> value)
        {
            if (m_MaxPos != -1)
            {
                GetValue(m_MaxPos, ref value);
            }
            else
            {
                value.SetNull();
            }
            return m_MaxPos;
        }

        public int GetMinValue(ref CVariantValue<T> value)
        {
            if (m_MinPos != -1)
            {
                GetValue(m_MinPos, ref value);
            }
            else
            {
                value.SetNull();
            }
            return m_MinPos;
        }

        /// <summary>
        /// Shares the caller's hysteresis object and takes a reference with AddRef; DeleteHisterese
        /// releases it.
        /// </summary>
        public void SetHisterese(ref CVariantValueHisterese pHisterese)
        {
            m_pHisterese = pHisterese;
            m_pHisterese.AddRef();
            m_bIsHisterese = true;
        }

        public void DeleteHisterese()
        {
            if (m_pHisterese != null)
            {
                m_pHisterese.Release(); m_pHisterese = null;
            }
            m_bIsHisterese = false;
        }

        /// <summary>
        /// Sums the display values of [pos, min(pos + count, m_Count)) onto a value set to null,
        /// then divides by count. Example: 2, 4 and 6 give 12 / 3 = 4.
        /// </summary>
        public CVariantValue<T> GetAverage(int pos, int count)
        {
            int maxpos = Math.Min(pos + count, m_Count);

            CVariantValue<T> Average = new CVariantValue<T>(GetTypeValueArray());
            int i;

            Average.SetNull();

            CVariantValue<T> help = new CVariantValue<T>(TypeCode.Empty);

            for (i = pos; i < maxpos; i++)
            {
                GetValue(i, ref help); Average += help;
            }
            CVariantValue<T> mean = new CVariantValue<T>(count);

            return (Average / mean);
        }

        public CVariantValue<T> GetAverage()
        {
            return GetAverage(0, m_Count);
        }

        /// <summary>
        /// Linear scan from pos for the first display value equal to value; -1 if none.
        /// </summary>
        public int Find(int pos, CVariantValue<T> value)
        {
            CVariantValue<T> testval = new CVariantValue<T>(GetTypeValueArray());

            for (int i = pos; i < m_Count; i++)
            {
                GetValue(i, ref testval);
                if (testval == value)
                {
                    return i;
                }
            }
            return (-1);
        }

        /// <summary>
        /// Bisects when values are known to be ascending and scans otherwise. Either way it returns
        /// a position from pos on that holds a greater value, or -1.
        /// </summary>
        public int FindGreater(int pos, CVariantValue<T> value)
        {
            if (m_bLinear)
            {
                return FindBinaryGreater(pos, m_Count - pos, value);
            }
            return FindCompare(pos, m_Count - pos, value, comp_greater);
        }

        /// <summary>
        /// Always scans, even when values are known to be ascending.
        /// </summary>
        public int FindGreaterEqual(int pos, CVariantValue<T> value)
        {
            return FindCompare(pos, m_Count - pos, value, comp_greaterequal);
        }

        public int FindLess(int pos, CVariantValue<T> value)
        {
            if (m_bLinear)
            {
                return FindBinaryLess(pos, m_Count - pos, value);
            }
            return FindCompare(pos, m_Count - pos, value, comp_less);
        }

        /// <summary>
        /// Both bounds are exclusive, so a value equal to value1 or value2 does not match. Returns
        /// -1 when value1 &gt; value2 or nothing matches.
        /// </summary>
        public int FindBetween(int pos, int count, CVariantValue<T> value1, CVariantValue<T> value2)
        {
            if (value1 > value2) return (-1);

            int maxpos = Math.Min(pos + count, m_Count);

            CVariantValue<T> testval = new CVariantValue<T>(TypeCode.Empty);

            for (int i = pos; i < maxpos; i++)
            {
                GetValue(i, ref testval);
                if (testval > value1 && testval < value2)
                {
                    return i;
                }
            }
            return (-1);
        }

        /// <summary>
        /// Searches the open interval (value - epsilon, value + epsilon). Example: value 10 and
        /// epsilon 0.5 match 9.6 but not 9.5.
        /// </summary>
        public int FindEpsilon(int pos, CVariantValue<T> value, CVariantValue<T> epsilon)
        {
            return FindBetween(pos, m_Count - pos, (value - epsilon), (value + epsilon));
        }

        public int FindOutside(int pos, CVariantValue<T> value1, CVariantValue<T> value2, ref bool lower)
        {
            return FindOutside(pos, m_Count - pos, value1, value2, ref lower);
        }

        /// <summary>
        /// Both positions start at pos, and a range of one value or none returns at once.
        /// Comparisons are strict, so among equal extremes the earliest position wins. Positions at
        /// or past the stored list length are skipped.
        /// </summary>
        public void FindMinMax(int pos, int count, ref int posMin, ref int posMax)
        {
            posMin = posMax = pos;

            if (count <= 1)
            {
                return;
            }
            CVariantValue<T> value = new CVariantValue<T>(TypeCode.Empty);
            GetValue(pos, ref value);

            CVariantValue<T> min = new CVariantValue<T>(value);
            CVariantValue<T> max = new CVariantValue<T>(value);
            int maxpos = Math.Min(pos + count, m_Count);

            CVariantValue<T> temp = new CVariantValue<T>(TypeCode.Empty);

            for (int i = pos; i < maxpos; i++)
            {
                if (i < GetBuffer())
                {
                    GetValue(i, ref temp);
                    if (min > temp)
                    {
                        min = temp;
                        posMin = i;
                        continue;
                    }
                    if (max < temp)
                    {
                        max = temp;
                        posMax = i;
                    }
                }
            }
        }

        public void FindMinMax(ref int posMin, ref int posMax)
        {
            FindMinMax(0, m_Count, ref posMin, ref posMax);
        }

        /// <summary>
        /// Appends arrayList from srcPos at m_Count. The type of arrayList[0] is checked only when
        /// this array already stores elements, and an empty arrayList then returns 0.
        /// </summary>
        public int SetArray(ref ArrayList arrayList, int srcPos, int dataCount, bool bCheckLinear)
        {
            CVariantValue<T> value;
            if (m_pArrayList.Count > 0)
            {
                if (arrayList.Count > 0)
                {
                    value = (CVariantValue<T>)arrayList[0];
                }
                else
                {
                    return 0;
                }
                if (value.DataType != GetTypeValueArray())
                {
                    return 0;
                }
            }
            return CopyToArray(m_Count, ref arrayList, srcPos, dataCount, (bCheckLinear));
        }

        /// <summary>
        /// Writes arrayList from its index 0 at the logical position given as srcPos, overwriting
        /// what is there. Type checks are as in SetArray.
        /// </summary>
        public int ReplaceArray(ref ArrayList arrayList, int srcPos, int dataCount, bool bCheckLinear)
        {
            CVariantValue<T> value;
            if (m_pArrayList.Count > 0)
            {
                if (arrayList.Count > 0)
                {
                    value = (CVariantValue<T>)arrayList[0];
                }
                else
                {
                    return 0;
                }
                if (value.DataType != GetTypeValueArray())
                {
                    return 0;
                }
            }
            return CopyToArray(srcPos, ref arrayList, 0, dataCount, (bCheckLinear));
        }

        /// <summary>
        /// Adds stored objects in logical order to vArray, without hysteresis or calibration, and
        /// returns how many were added; it stops at m_Count. The objects are shared with this
        /// array, not copied.
        /// </summary>
        public int GetArray(ref ArrayList vArray, int pos, int count)
        {
            int i = 0;
            for (i = 0; i < count; i++)
            {
                if ((pos + i) < GetCount())
                {
                    CVariantValue<T> item = GetItem(pos + i);
                    vArray.Add(item);
                }
                else
                {
                    break;
                }
            }
            return i;
        }

        /// <summary>
        /// Like GetArray, but adds display values from GetValue.
        /// </summary>
        public int GetDisplayArray(ref ArrayList vArray, int pos, int count)
        {
            int i = 0;
            for (i = 0; i < count; i++)
            {
                if ((pos + i) < GetCount())
                {
                    CVariantValue<T> item = new CVariantValue<T>(TypeCode.Empty);
                    GetValue(pos + i, ref item);
                    vArray.Add(item);
                }
                else
                {
                    break;
                }
            }
            return i;
        }

        /// <summary>
        /// Copies count display values of vArray, starting at its pos, into this array from
        /// position 0 through SetValueToPos; each value is wrapped in a new CVariantValue&lt;T&gt;.
        /// Returns 0 when vArray holds fewer than pos + count values, otherwise count less the
        /// writes that failed.
        /// </summary>
        public int SetArrayList(CValueArray<T> vArray, int pos, int count, bool bCheckLinear)
        {
            if (pos + count > vArray.GetCount())
            {
                return 0;
            }

            int ret = count;

            for (int i = 0; i < count; i++)
            {
                CVariantValue<T> item = new CVariantValue<T>(vArray.GetValue(pos + i));
                if (SetValueToPos(i, item, bCheckLinear) != CValueArrayEnum.eVaError.vaNoError)
                {
                    ret--;
                }
            }
            return ret;
        }

        /// <summary>
        /// Passes this array's m_Count as the start position in vArray.
        /// </summary>
        public int AddArrayList(CValueArray<T> vArray, int count, bool bCheckLinear)
        {
            return SetArrayList(vArray, m_Count, count, bCheckLinear);
        }

        public void UnLock()
        {
            m_IsLocked = false;
        }

        /// <summary>
        /// Ends an unlocked bulk write. m_Count becomes count capped at m_Size, m_CyclePos becomes
        /// 0, and m_Bound rises to m_Count if needed. Min/max are then recomputed through
        /// HandleRange over 0..m_Count.
        /// </summary>
        public void Lock(int count)
        {
            m_IsLocked = true;
            m_CyclePos = 0;
            m_Count = Math.Min(m_Size, count);
            if (m_Count > m_Bound)
            {
                m_Bound = count;
            }
            HandleRange(m_CyclePos, 0, m_Count);
        }

        public bool IsLocked()
        {
            return m_IsLocked;  // Tabellendaten sind nur am Boden
        }

        public TypeCode GetTypeValueArray()
        {
            return m_ListType;  // Liefert den Datenwerttyp des Arrays
        }

        public void Sort(CValueArrayEnum.eSortOrder sortorder)
        {
            if (IsCycle())
            {
                return;
            }
            switch (sortorder)
            {
                case CValueArrayEnum.eSortOrder.NoOrder: return;
                default:
                    break;
            }
        }

        /// <summary>
        /// Copies gain and offset into the existing fields with SetConvertValue, so the caller's
        /// objects are not kept. Calibration is active when the offset is not null or the gain
        /// differs from 1.
        /// </summary>
        public virtual void SetCalibrate(CVariantValue<T> gain, CVariantValue<T> offset)
        {
            m_Gain.SetConvertValue(gain);
            m_Offset.SetConvertValue(offset);
            m_IsCalibrate = ((!(m_Offset.IsNull)) || (m_Gain != new CVariantValue<T>(1.0)));
        }

        /// <summary>
        /// Sets offset to null and gain to 1, so SetCalibrate would now report no calibration. The
        /// gain gets a new object.
        /// </summary>
        public virtual void ResetCalibrate()
        {
            m_IsCalibrate = false;
            m_Offset.SetNull();
            m_Gain = new CVariantValue<T>(1.0);
        }

        /// <summary>
        /// Display value as text. For a position outside 0..m_Count-1, GetValue leaves the empty
        /// value in place, and its text is returned.
        /// </summary>
        public virtual string GetValueStr(int pos)
        {
            CVariantValue<T> value = new CVariantValue<T>(TypeCode.Empty);
            GetValue(pos, ref value);
            return value.ToString();
        }

        /// <summary>
        /// Display value as an object; positions outside 0..m_Count-1 give an empty value.
        /// </summary>
        public virtual CVariantValue<T> GetOleVariant(int pos)
        {
            CVariantValue<T> value = new CVariantValue<T>(TypeCode.Empty);
            GetValue(pos, ref value);
            return (value);
        }

        #endregion
    }

    #endregion
}
