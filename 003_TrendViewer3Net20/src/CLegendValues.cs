/*
 * Holds legend data: one variant value per X scale, and for each Y slot a double value plus an int
 * state. The arrays stay null until Create sizes them. Every getter and setter checks the id
 * against the stored counts, returning zero or doing nothing when it is out of range.
 */
using LANTAVIA.Libraries.Core.Generic;
namespace TrendViewer3.Net20
{
	public class CLegendValues
	{
		protected internal CVariantValue<double>[] m_pXValues; // Legend values for x scales
		protected internal double[] m_pYValues; // Legend values for y scales
		protected internal int[] m_pSValues; // Legend states for y scales
		protected internal int m_XCount; // number of legend windows for x scales
		protected internal int m_YCount; // number of legend windows for Y scales

		internal CLegendValues()
		{
			m_pXValues = null;
			m_pYValues = null;
			m_pSValues = null;
			m_XCount = 0;
			m_YCount = 0;
		}
		internal void Dispose()
		{
			m_pXValues = null;
			m_pYValues = null;
			m_pSValues = null;
		}

		private bool IsXValid(int id)
		{
			return (id >= 0 && id < m_XCount);
		}
		private bool IsYValid(int id)
		{
			return (id >= 0 && id < m_YCount);
		}
		internal bool Create(int xCount, int yCount)
		{
			m_XCount = xCount;
			m_YCount = yCount;
			m_pXValues = new CVariantValue<double>[xCount];
			m_pYValues = new double[yCount];
			m_pSValues = new int[yCount];
			return true;
		}
		/// <summary>
		/// Copies only the two counts from values, not its contents.
		/// </summary>
		internal bool Create(CLegendValues values)
		{
			return Create(values.m_XCount, values.m_YCount);
		}
		internal void SetLegXValue(int id, CVariantValue<double> value)
		{
			if (IsXValid(id))
				m_pXValues[id] = value;
		}
		internal void SetLegYValue(int id, CVariantValue<double> value)
		{
			if (IsYValid(id))
			{
				double del = 0;
				// The variant is read into a double, so only its numeric value is kept.
				value.GetValue(ref del);
				m_pYValues[id] = del;
			}
		}
		internal void SetLegSValue(int id, CVariantValue<int> value)
		{
			if (IsYValid(id))
				value.GetValue(ref m_pSValues[id]);
		}
		internal CVariantValue<double> GetLegXValue(int id)
		{
			if (IsXValid(id))
				return m_pXValues[id];
			double d = 0;
			return new CVariantValue<double>(d);
		}
		internal CVariantValue<double> GetLegYValue(int id)
		{
			double d = 0;
			if (IsYValid(id))
			{
				d = m_pYValues[id];
				return new CVariantValue<double>(d);
			}
			return new CVariantValue<double>(d);
		}
		internal int GetLegSValue(int id)
		{
			if (!IsYValid(id))
				return 0;
			return m_pSValues[id];
		}
		/// <summary>
		/// Grows the Y value and state arrays to count entries, keeping existing entries and
		/// zero-filling the rest; for example, growing from 2 to 5 entries copies indices 0 and 1.
		/// It never shrinks them, leaves the X array alone and always returns true.
		/// </summary>
		internal bool VerifyValueList(int count)
		{
			if (m_YCount < count)
			{
				double[] pValues = new double[count];
				int[] pSValues = new int[count];
				for (int i = 0; i < m_YCount; i++)
				{
					pValues[i] = m_pYValues[i];
					pSValues[i] = m_pSValues[i];
				}
				if (m_pYValues != null)
					m_pYValues = null;
				if (m_pSValues != null)
					m_pSValues = null;
				m_pYValues = pValues;
				m_pSValues = pSValues;
				m_YCount = count;
			}
			return true;
		}
	}
}
