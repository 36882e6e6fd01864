/*
 * Collects positions as consecutive lower/upper pairs in a flat list and keeps a running count of
 * the points covered by every completed pair, counting both ends.
 */
using System.Collections.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    public class CCurveSegments : List<int>
    {
        private int m_CurvePoints;

        public CCurveSegments()
            : base(8)
		{
			m_CurvePoints = 0;
		}

		public new void Clear()
		{
			m_CurvePoints = 0;

			base.Clear();
		}

		public void AddPos(int pos)
		{
			if (pos == -1)
			{
				pos = 0;
			}

			Add(pos);

			// A pair closes whenever the count is even; e.g. adding 3 then 7 adds 7 - 3 + 1 = 5
			// points.
			if (IsClosed())
			{
				int lower = this[Count - 2];
				m_CurvePoints += pos - lower + 1;
			}
		}

		public void AddPos(int minPos, int maxPos)
		{
			AddPos(minPos);
			AddPos(maxPos);
		}

		public bool IsClosed()
		{
			return (Count % 2) == 0;
		}

		public int GetCount()
		{
			return (Count / 2);
		}

		public int GetCurvePoints()
		{
			return (m_CurvePoints);
		}

        public int GetLower(int zone)
		{
			return (this[zone * 2]);
		}

        public int GetUpper(int zone)
		{
			return (this[zone * 2 + 1]);
		}

		public int GetFirst()
		{
			return (GetLower(0));
		}

		/// <summary>
		/// Needs at least one closed pair; with an open trailing position it still reads the last
		/// complete pair.
		/// </summary>
		public int GetLast()
		{
			return (GetUpper(GetCount()-1));
		}

	} // CCurveSegments

} // LANTAVIA.Libraries.TrendLib
