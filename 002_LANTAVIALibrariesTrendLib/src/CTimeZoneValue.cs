/*
 * Converts date values between local time and UTC for the zone object it is given, as double OLE
 * Automation dates, as Int64 dates and as DateTime. ConvertTo, ConvertUTC and ConvertLocal shift a
 * double date by a bias in minutes, divided by 1440 to give days. They add the daylight amount
 * when the date falls in daylight saving time, unless the zone is named GMT Standard Time.
 */
using System;
using Microsoft.Win32;

namespace LANTAVIA.Libraries.TrendLib
{
	public class CTimeZoneValue
	{
		TimeZoneInfo m_TimeZoneInfo;
		/// <summary>
		/// Base offset in minutes, taken from the zone's hash code and later wrapped in a TimeSpan
		/// of minutes.
		/// </summary>
		int m_TimeSpan;
		public CTimeZoneValue(TimeZoneInfo localTimeZoneInfo)
		{
			m_TimeZoneInfo = localTimeZoneInfo;
			m_TimeSpan = m_TimeZoneInfo.GetHashCode();
		}

		/// <summary>
		/// Gives the offset for one date: the base minutes, plus the daylight amount when that date
		/// is in daylight saving time, except for the zone named GMT Standard Time.
		/// </summary>
		private int GetTimeSpan(double dateTime)
		{
			int ts = m_TimeSpan;
			DateTime dt = new DateTime();
			dt = DateTime.FromOADate(dateTime);
			if (m_TimeZoneInfo.Name != "GMT Standard Time")
			{
				if (m_TimeZoneInfo.IsDaylightSavingTime(dt))
					ts += m_TimeZoneInfo.GetDaylightHashCode();
			}
			return ts;
		}
		/// <summary>
		/// Casting the result to Int64 drops the fraction of the day, so only the whole day number
		/// comes back.
		/// </summary>
		public Int64 ConvertLocalToUTC(Int64 value)
		{
			DateTime dateTime = new DateTime();
			dateTime = DateTime.FromOADate((double)value);
			dateTime = m_TimeZoneInfo.ToUniversalTime(dateTime);
			return (Int64)dateTime.ToOADate();
		}
		public double ConvertLocalToUTC(double value)
		{
			DateTime dateTime = new DateTime();
			dateTime = DateTime.FromOADate(value);
			dateTime = m_TimeZoneInfo.ToUniversalTime(dateTime);
			return dateTime.ToOADate();
		}
		public DateTime ConvertLocalToUTC(DateTime value)
		{
			return m_TimeZoneInfo.ToUniversalTime(value);
		}

		/// <summary>
		/// After ToLocalTime, subtracts the base offset in minutes, plus the daylight amount in
		/// daylight time; an offset of 60 moves the result back one more hour.
		/// </summary>
		public Int64 ConvertUTCToLocal(Int64 value)
		{
			DateTime dateTime = new DateTime();
			dateTime = DateTime.FromOADate((double)value);
			dateTime = m_TimeZoneInfo.ToLocalTime(dateTime);
			Int32 ts = m_TimeSpan;
			if (m_TimeZoneInfo.Name != "GMT Standard Time")
			{
				if (m_TimeZoneInfo.IsDaylightSavingTime(dateTime))
					ts += m_TimeZoneInfo.GetDaylightHashCode();
			}
			TimeSpan timeSpan = new TimeSpan(0, ts, 0);
			dateTime = dateTime.Subtract(timeSpan);
			return (Int64)dateTime.ToOADate();
		}
		public double ConvertUTCToLocal(double value)
		{
			DateTime dateTime = new DateTime();
			dateTime = DateTime.FromOADate(value);
			dateTime = m_TimeZoneInfo.ToLocalTime(dateTime);
			Int32 ts = m_TimeSpan;
			if (m_TimeZoneInfo.Name != "GMT Standard Time" && m_TimeZoneInfo.IsDaylightSavingTime(dateTime))
				ts += m_TimeZoneInfo.GetDaylightHashCode();
			TimeSpan timeSpan = new TimeSpan(0, ts, 0);
			dateTime = dateTime.Subtract(timeSpan);
			return dateTime.ToOADate();
		}

		public DateTime ConvertUTCToLocal(DateTime value)
		{
			return m_TimeZoneInfo.ToLocalTime(value);
		}

		/// <summary>
		/// Moves value by the destination bias minus the source bias: a source of 0 and a
		/// destination of 60 add 60/1440, about 0.0417 days or one hour. Both daylight checks use
		/// the unshifted value.
		/// </summary>
		public Boolean ConvertTo(TimeZoneInfo srcTimeZone, TimeZoneInfo destTimeZone, ref Double value)
		{
			Int32 srcBias = srcTimeZone.TimeZoneStruct.Bias;
			if (srcTimeZone.Name != "GMT Standard Time")
			{
				if (srcTimeZone.IsDaylightSavingTime(DateTime.FromOADate(value)))
					srcBias += srcTimeZone.GetDaylightHashCode();
			}
			Int32 destBias = destTimeZone.TimeZoneStruct.Bias;
			if (destTimeZone.Name != "GMT Standard Time")
			{
				if (destTimeZone.IsDaylightSavingTime(DateTime.FromOADate(value)))
					destBias += destTimeZone.GetDaylightHashCode();
			}
			destBias -= srcBias;
			value += destBias / 1440.0;
			return true;
		}
		/// <summary>
		/// Works like the three-argument form, with this object's zone as the source.
		/// </summary>
		public Boolean ConvertTo(TimeZoneInfo destTimeZone, ref Double value)
		{
			Int32 srcBias = m_TimeZoneInfo.TimeZoneStruct.Bias;
			if (m_TimeZoneInfo.Name != "GMT Standard Time")
			{
				if (m_TimeZoneInfo.IsDaylightSavingTime(DateTime.FromOADate(value)))
					srcBias += m_TimeZoneInfo.GetDaylightHashCode();
			}
			Int32 destBias = destTimeZone.TimeZoneStruct.Bias;
			if (destTimeZone.Name != "GMT Standard Time")
			{
				if (destTimeZone.IsDaylightSavingTime(DateTime.FromOADate(value)))
					destBias += destTimeZone.GetDaylightHashCode();
			}
			destBias -= srcBias;
			value += destBias / 1440.0;
			return true;
		}
		/// <summary>
		/// ConvertUTC adds the zone bias and ConvertLocal subtracts it, so away from a daylight
		/// transition applying both gives back the original value.
		/// </summary>
		public Boolean ConvertUTC(TimeZoneInfo destTimeZone, ref Double value)
		{
			Int32 destBias = destTimeZone.TimeZoneStruct.Bias;
			if (destTimeZone.Name != "GMT Standard Time")
			{
				if (destTimeZone.IsDaylightSavingTime(DateTime.FromOADate(value)))
					destBias += destTimeZone.GetDaylightHashCode();
			}
			value += destBias / 1440.0;
			return true;
		}
		public Boolean ConvertLocal(TimeZoneInfo destTimeZone, ref Double value)
		{
			Int32 destBias = destTimeZone.TimeZoneStruct.Bias;
			if (destTimeZone.Name != "GMT Standard Time")
			{
				if (destTimeZone.IsDaylightSavingTime(DateTime.FromOADate(value)))
					destBias += destTimeZone.GetDaylightHashCode();
			}
			value -= destBias / 1440.0;
			return true;
		}

		public Boolean IsDaylightSavingTime(double aValue)
		{
			DateTime dateTime = new DateTime();
			dateTime = DateTime.FromOADate(aValue);
			return (m_TimeZoneInfo.IsDaylightSavingTime(dateTime));
		}
	}
}
