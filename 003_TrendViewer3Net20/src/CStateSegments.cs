/*
 * Splits a run of per-position states into segments of equal consecutive state. SetState is called
 * for each polyline position in order, Done closes the last segment, and GetState reads each
 * segment back as a first index and a point count.
 */
namespace TrendViewer3.Net20 {
    using System.Collections.Generic;

    using LANTAVIA.Libraries;
    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.Core.Generic;



    //============================================================================
    // CStateSegments - Class implementation
    //============================================================================
    internal class CStateSegments {

        internal CStateSegments() {
        }

        internal void Clear() {
            m_Current.first = -1;
            m_Current.last = -1;
            m_State.Clear();
        }

        internal int GetCount() {
            return m_State.Count;
        }

        /// <summary>
        /// A change at polyPos closes the open segment with last = polyPos and opens the next one
        /// at the same position, so neighbouring segments share that boundary point.
        /// </summary>
        internal void SetState(int polyPos, CVariantValue<int> state) {
            //  first set of binary
            if (m_Current.first == -1) {
                m_Current.state = state.Clone();
                m_Current.first = polyPos;
                return;
            }

            //  same state, keep them in one chunk
            if (m_Current.state == state) {
                return;
            }

            //  store range for current segment
            m_Current.last = polyPos;
            // s_Range is a struct, so Add stores a copy, and later changes to m_Current leave the
            // stored entry untouched.
            m_State.Add(m_Current);

            //  fill up next segment
            m_Current.state = state.Clone();
            m_Current.first = polyPos;
        }

        internal void Done(int polyPos) {
            //  store the final range
            m_Current.last = polyPos;
            m_State.Add(m_Current);
        }

        /// <summary>
        /// For example, states A,A,B,B,B,C at positions 0 to 5, followed by Done(5), give segments
        /// A 0..2, B 2..5 and C 5..5. Their counts are 3, 4 and 0, because the +1 applies only to
        /// segments before the last. The index must be below GetCount, otherwise the List indexer
        /// throws.
        /// </summary>
        internal bool GetState(int index, ref CVariantValue<int> state, ref int first, ref int count) {
            int amount = GetCount();
            if (amount == 0) {
                return false;
            }

            s_Range range = m_State[index];
            state = range.state;
            first = range.first;
            count = range.last - range.first;

            //  NOTE: don't forget to complete last segmet with last index
            if (index < (amount - 1)) {
                count++;
            }
            return true;
        }

        private List<s_Range> m_State = new List<s_Range>(10);
        private s_Range m_Current = new s_Range(0, -1, -1);
        private struct s_Range {
            internal CVariantValue<int> state;
            internal int first;
            internal int last;
            internal s_Range(int dummyState, int dummyFirst, int dummyLast) {
                state = new CVariantValue<int>(0);
                first = -1;
                last = -1;
            }
        }

    }//  CStateSegments
}//   namespace
