/*
 * Stores a generic pair of minimum and maximum values; nothing keeps the minimum at or below the
 * maximum.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public class CTRange<T>
	{
		private T m_Min = default(T);
		private T m_Max = default(T);

		public CTRange() { }
		public CTRange(T min, T max) { m_Min = min; m_Max = max; }
		/// <summary>
		/// Copies the other range's values into this object's own fields, so a later SetMinMax on
		/// one range leaves the other unchanged.
		/// </summary>
		public CTRange(CTRange<T> tRange) { tRange.GetMinMax(ref m_Min, ref m_Max); }

		public void GetMinMax(ref T min, ref T max) { min = m_Min; max = m_Max; }

		public void SetMinMax(T min, T max) { m_Min = min; m_Max = max; }

		public T GetDiff() { return default(T); }

		public T GetMin() { return m_Min;	}
		public T GetMax() { return m_Max; }

		public void	SetMin(T min) { m_Min = min; }
		public void	SetMax(T max) { m_Max = max; }
	}
}
