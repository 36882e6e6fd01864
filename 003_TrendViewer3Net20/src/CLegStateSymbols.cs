/*
 * Stores one short state per curve id in a fixed array, ten entries by default, all starting at
 * zero; ids outside 0 to count-1 read as 0, and writes to them are ignored.
 */
namespace TrendViewer3.Net20
{
	internal class CLegStateSymbols
	{
		private int m_Count;
		short[] m_pState;

		internal CLegStateSymbols()
		{
			Create(10);
		}
		internal CLegStateSymbols(int count)
		{
			Create(count);
		}

		internal void Dispose()
		{
			m_pState = null;
		}
		private bool IsValid(short curveId)
		{
			return (curveId >= 0 && curveId < m_Count);
		}
		private void Create(int count)
		{
			m_pState = new short[count];
			m_Count = count;
			for (int i = 0; i < count; i++)
				m_pState[i] = 0;
		}
		internal short GetState(short curveId)
		{
			if (IsValid(curveId))
				return m_pState[curveId];
			return 0;
		}
		internal void SetState(short curveId, short state)
		{
			if (IsValid(curveId))
				m_pState[curveId] = state;
		}
	}
}
