/*
 * Holds a numeric interval as two variant double bounds and offers tests, clamping, shifting,
 * splitting, intersection and union on it. Date bounds are stored as OLE Automation day numbers,
 * and GetMin and GetMax hand out clones. The Set methods write through SetConvertValue into the
 * existing bound objects, while Init and Move assign new ones.
 */
using System;
using System.Linq;

using LANTAVIA.Libraries.Core.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    public class CVariantValueRange
    {
        #region member

		private CVariantValue<double> m_Min; // min
		private CVariantValue<double> m_Max; // max

        #endregion
        #region constructor

        public CVariantValueRange()
		{
            m_Min = new CVariantValue<Double>(TypeCode.Double);
            m_Max = new CVariantValue<Double>(TypeCode.Double);
		}

        public CVariantValueRange(double min, double max)
        {
            m_Min = new CVariantValue<Double>(TypeCode.Double);
            m_Min.SetValue(min);
            m_Max = new CVariantValue<Double>(TypeCode.Double);
            m_Max.SetValue(max);
        }

        public CVariantValueRange(long min, long max)
        {
            m_Min = new CVariantValue<Double>(TypeCode.Double);
            m_Min.SetConvertValue(min);
            m_Max = new CVariantValue<Double>(TypeCode.Double);
            m_Max.SetConvertValue(max);
        }

        /// <summary>
        /// ToOADate turns each date into a day count with the time of day as a fraction, so later
        /// comparisons work on plain doubles.
        /// </summary>
        public CVariantValueRange(DateTime min, DateTime max)
        {
            m_Min = new CVariantValue<Double>(TypeCode.Double);
            m_Min.SetValue(min.ToOADate());
            m_Max = new CVariantValue<Double>(TypeCode.Double);
            m_Max.SetValue(max.ToOADate());
        }

		public CVariantValueRange(CVariantValue<Double> min, CVariantValue<Double> max)
		{
            m_Min = new CVariantValue<Double>(TypeCode.Double);
			// Cloning keeps this range from sharing bound objects with the caller.
			m_Min = min.Clone();
            m_Max = new CVariantValue<Double>(TypeCode.Double);
			m_Max = max.Clone();
		}

        public static bool operator == (CVariantValueRange range1, CVariantValueRange range2)
        {
            // Nulls compare by reference: two nulls are equal and one null is not; otherwise both
            // bounds are compared, and any exception from that comparison yields false.
            if ((object)range1 == null || (object)range2 == null)
            {
                return (object)range1 == (object)range2;
            }
            try
            {
				return range1.GetMin() == range2.GetMin() && range1.GetMax() == range2.GetMax();
            }
            catch (Exception)
            {
                return false;
            }
        }

        public static bool operator != (CVariantValueRange range1, CVariantValueRange range2)
        {
            // Mirrors ==: both null gives false, exactly one null gives true, and otherwise the
            // result of == is negated.
            if ((object)range1 != null || (object)range2 != null)
            {
                if ((object)range1 == null || (object)range2 == null)
                {
                    return true;
                }

                return !(range1 == range2);
            }
            return false;
        }

        public override bool Equals(object obj)
        {
            return (CVariantValueRange)obj == this;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        #endregion
        #region public

        public CVariantValueRange Clone()
        {
            return new CVariantValueRange(GetMin(), GetMax());
        }

		public void Init(CVariantValueRange range)
		{
			m_Min = range.m_Min.Clone();
			m_Max = range.m_Max.Clone();
		}

		/// <summary>
		/// Fills the caller's objects instead of replacing them, so both must be non-null.
		/// </summary>
		public void GetMinMax(ref CVariantValue<double> min, ref CVariantValue<Double> max)
		{
			min.SetConvertValue(m_Min);
			max.SetConvertValue(m_Max);
		}

        public void SetMinMax(CVariantValue<Double> min, CVariantValue<Double> max)
		{
			m_Min.SetConvertValue(min);
			m_Max.SetConvertValue(max);
		}

		/// <summary>
		/// Clamps into inRange: the new minimum is the larger of min and inRange's minimum, and the
		/// new maximum is the smaller of max and inRange's maximum; e.g. [5, 20] in [0, 10] becomes
		/// [5, 10].
		/// </summary>
		public void SetInRangeMinMax(CVariantValue<Double> min, CVariantValue<Double> max, CVariantValueRange inRange)
		{
			SetInRangeMin(min, inRange);
			SetInRangeMax(max, inRange);
		}

		public void SetSafeMinMax(CVariantValue<Double> value1, CVariantValue<Double> value2)
		{
			// Orders the two values, e.g. (8, 3) stores min 3 and max 8.
			if (value1 > value2)
			{
				m_Min.SetConvertValue(value2);
				m_Max.SetConvertValue(value1);
			}
			else
			{
				m_Min.SetConvertValue(value1);
				m_Max.SetConvertValue(value2);
			}
		}

		public void SetInRange(CVariantValueRange range, CVariantValueRange inRange)
		{
			SetInRangeMin(range.GetMinRaw(), inRange);
			SetInRangeMax(range.GetMaxRaw(), inRange);
		}

		public  CVariantValue<double> GetDiff()
		{
            // Date-typed bounds are turned into day numbers first, so two dates 36 hours apart
            // give 1.5.
            if (m_Max.DataType == TypeCode.DateTime && m_Min.DataType == TypeCode.DateTime)
            {
                object oMax = new object();
                m_Max.GetConvertValue(ref oMax);
                double iMax = ((DateTime)oMax).ToOADate();
                object oMin = new object();
                m_Min.GetConvertValue(ref oMin);
                double iMin = ((DateTime)oMin).ToOADate();
                CVariantValue<double> aValue = new CVariantValue<double>(iMax - iMin);
                return aValue;
            }
            else
            {
			    return (m_Max - m_Min);
            }
		}

		public bool IsNull()
		{
			return (GetDiff().IsNull);
		}

		public bool IsValid()
		{
			// A single-point range with min equal to max counts as valid.
			return (m_Min <= m_Max);
		}

		public bool IsInRange(CVariantValueRange range)
		{
			// Containment test that is inclusive at both ends, so a range equal to this one is in
			// range.
			return (range.m_Min >= m_Min && range.m_Max  <= m_Max);
		}

        public bool IsInRange(CVariantValue<Double> value)
		{
            // When the bounds hold dates but the value is a plain double, both bounds are
            // converted to day numbers so both sides compare as doubles, inclusive at both ends.
            if (m_Max.DataType == TypeCode.DateTime && value.DataType == TypeCode.Double)
            {
                object oMax = new object();
                m_Max.GetConvertValue(ref oMax);
                double iMax = ((DateTime)oMax).ToOADate();
                object oMin = new object();
                m_Min.GetConvertValue(ref oMin);
                double iMin = ((DateTime)oMin).ToOADate();
                double v = 0.0f;
                value.GetConvertValue(ref v);
                return (v >= iMin && v <= iMax);
            }
            else
            {
                return (value >= m_Min && value <= m_Max);
            }
		}

        public bool IsLower(CVariantValue<Double> value)
		{
			return (value < m_Min);
		}

        public bool IsGreater(CVariantValue<Double> value)
		{
			return (value > m_Max);
		}

        public bool IsInRange(CVariantValue<Double> value, CVariantValue<Double> tolereance)
		{
			// Widens both ends by the tolerance, e.g. range [2, 5] with tolerance 1 accepts 1
			// through 6.
			return (value >= m_Min - tolereance && value <= m_Max + tolereance);
		}

        public bool IsLower(CVariantValue<Double> value, CVariantValue<Double> tolereance)
		{
			return (value < m_Min - tolereance);
		}

        public bool IsGreater(CVariantValue<Double> value, CVariantValue<Double> tolereance)
		{
			return (value > m_Max + tolereance);
		}

        public void Move(CVariantValue<Double> value)
		{
			m_Max += value;
			m_Min += value;
		}

        public void MoveMax(CVariantValue<Double> value)
		{
			// Shifts the whole range so its maximum lands on value, keeping the width, e.g. [2, 5]
			// with value 9 moves by 4 to [6, 9].
			Move(value - m_Max);
		}

        public void MoveMin(CVariantValue<Double> value)
		{
			// Same for the minimum: [2, 5] with value 0 moves by -2 to [0, 3].
			Move(value - m_Min);
		}

        public CVariantValue<Double> GetMin()
		{
			// Returns a clone, so changing the result leaves this range alone; the Raw variant
			// does the same.
			return (m_Min.Clone());
		}

        public CVariantValue<Double> GetMinRaw()
		{
			return m_Min.Clone();
		}

        public CVariantValue<Double> GetMax()
		{
			return (m_Max.Clone());
		}

        public CVariantValue<Double> GetMaxRaw()
		{
			return m_Max.Clone();
		}

        public void SetMin(CVariantValue<Double> min)
		{
			m_Min.SetConvertValue(min);
		}

        public void SetMinRaw(CVariantValue<Double> min)
		{
			m_Min.SetConvertValue(min);
		}

        public void SetMax(CVariantValue<Double> max)
		{
			m_Max.SetConvertValue(max);
		}

        public void SetMaxRaw(CVariantValue<Double> max)
		{
			m_Max.SetConvertValue(max);
		}

        public void SetInRangeMin(CVariantValue<Double> value, CVariantValueRange inRange)
		{
            m_Min.SetConvertValue(CVariantValue<Double>.Max(value, inRange.m_Min));
		}

        public void SetInRangeMax(CVariantValue<Double> value, CVariantValueRange inRange)
		{
            m_Max.SetConvertValue(CVariantValue<Double>.Min(value, inRange.m_Max));
		}

		/// <summary>
		/// Splits at the arithmetic midpoint, e.g. [0, 10] yields [0, 5] and [5, 10]; both halves
		/// use the midpoint as a bound, and each clones its bounds through the constructor.
		/// </summary>
		public void Divide(ref CVariantValueRange rangeL, ref CVariantValueRange rangeR)
		{
            CVariantValue<Double> mid = new CVariantValue<Double>(TypeCode.Double);
            double min = 0, max = 0;

			m_Min.GetValue(ref min);
			m_Max.GetValue(ref max);

			mid.SetValue((min + max) / 2);

			rangeL = new CVariantValueRange(m_Min, mid);
			rangeR = new CVariantValueRange(mid, m_Max);
		}

		public void Intersect(CVariantValueRange range)
		{
            m_Min.SetConvertValue(CVariantValue<Double>.Max(m_Min, range.m_Min));
            m_Max.SetConvertValue(CVariantValue<Double>.Min(m_Max, range.m_Max));

			// Only a strictly positive overlap survives; touching ranges such as [0, 5] and [5, 9]
			// meet at 5, so both bounds become null, as they do for disjoint ranges.
			if (m_Max > m_Min)
			{
				return;
			}

            m_Min.SetNull();
            m_Max.SetNull();
		}

		public void Union(CVariantValueRange range)
		{
            // Takes the envelope, so [0, 2] with [8, 9] becomes [0, 9], gap included.
            m_Min.SetConvertValue(CVariantValue<Double>.Min(m_Min, range.m_Min));
            m_Max.SetConvertValue(CVariantValue<Double>.Max(m_Max, range.m_Max));
		}

        #endregion

    }
}
