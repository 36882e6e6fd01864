/*
 * Wraps a System.TimeZoneInfo zone with a name of its own and gives Win32-style figures and
 * conversions for it. A lookup by name first tries the machine's zones by id, standard name or
 * display name. It then tries a short table that maps Windows key names to IANA ids, so the same
 * names work on machines whose zones use either kind of id. Biases are minutes with the sign
 * turned.
 */
using System;

namespace LANTAVIA.Libraries.TrendLib
{
	/// <summary>
	/// time zone information in the manner of the Win32 TIME_ZONE_INFORMATION (biases in minutes,
	/// UTC = local time + bias), built on the zones the machine knows
	/// </summary>
	public class TimeZoneInfo
	{
		#region member

		private System.TimeZoneInfo m_Zone;
		private string m_Name;
		// registry key names of Windows, for machines whose zones are named otherwise
		private static readonly string[,] m_WindowsNames = {
			{ "GMT Standard Time", "Europe/London" },
			{ "W. Europe Standard Time", "Europe/Berlin" },
			{ "UTC", "Etc/UTC" } };

		#endregion
		#region constructor

		public TimeZoneInfo() : this(System.TimeZoneInfo.Local) { }

		private TimeZoneInfo(System.TimeZoneInfo zone)
		{
			m_Zone = zone;
			m_Name = zone.Id;
		}

		#endregion
		#region public

		public static TimeZoneInfo CurrentTimeZone
		{
			get { return new TimeZoneInfo(); }
		}

		public static bool GetTimeZoneInfoFromName(string name, ref TimeZoneInfo tzi)
		{
			foreach (System.TimeZoneInfo zone in System.TimeZoneInfo.GetSystemTimeZones())
			{
				// The first zone matching on id, standard name or display name wins.
				if (zone.Id == name || zone.StandardName == name || zone.DisplayName == name)
				{
					tzi = new TimeZoneInfo(zone);
					return true;
				}
			}
			try
			{
				string id = name;
				// When a row matches, its IANA id is used; an unknown name is tried as an id as it
				// stands.
				for (int i = 0; i < m_WindowsNames.GetLength(0); i++)
				{
					if (m_WindowsNames[i, 0] == name) { id = m_WindowsNames[i, 1]; }
				}
				tzi = new TimeZoneInfo(System.TimeZoneInfo.FindSystemTimeZoneById(id));
				// The name stays the one asked for, not the found zone's id.
				tzi.m_Name = name;
				return true;
			}
			catch (Exception)
			{
				// FindSystemTimeZoneById throws when no zone has the id; tzi is then left
				// unchanged and false is returned.
				return false;
			}
		}

		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		public string GetTimeZoneName(DateTime dateTime)
		{
			return m_Zone.Id;
		}

		public TimeZoneStruct TimeZoneStruct
		{
			get
			{
				TimeZoneStruct tzs = new TimeZoneStruct();
				// BaseUtcOffset leaves daylight saving out: +01:00 gives Bias -60, and 12:00 local
				// plus -60 minutes is 11:00 UTC.
				tzs.Bias = -(int)m_Zone.BaseUtcOffset.TotalMinutes;
				tzs.StandardName = m_Zone.StandardName;
				tzs.DaylightName = m_Zone.DaylightName;
				tzs.DaylightBias = GetDaylightHashCode();
				return tzs;
			}
		}

		public bool IsDaylightSavingTime(DateTime dateTime)
		{
			// Unspecified kind makes the zone read the time as its own local time.
			return m_Zone.IsDaylightSavingTime(DateTime.SpecifyKind(dateTime, DateTimeKind.Unspecified));
		}

		/// daylight bias in minutes
		public int GetDaylightHashCode()
		{
			TimeSpan delta = TimeSpan.Zero;
			foreach (System.TimeZoneInfo.AdjustmentRule rule in m_Zone.GetAdjustmentRules())
			{
				if (rule.DaylightDelta != TimeSpan.Zero)
				{	// the latest rule that has a daylight saving time
					delta = rule.DaylightDelta;
				}
			}
			// A one-hour daylight delta gives -60; a zone without daylight rules gives 0.
			return -(int)delta.TotalMinutes;
		}

		/// bias in minutes
		public override int GetHashCode()
		{
			return -(int)m_Zone.BaseUtcOffset.TotalMinutes;
		}

		public override bool Equals(object obj)
		{
			return base.Equals(obj);
		}

		public DateTime ToUniversalTime(DateTime dateTime)
		{
			DateTime local = DateTime.SpecifyKind(dateTime, DateTimeKind.Unspecified);
			// The offset is the one in effect at that local time: with an offset of +02:00, 14:00
			// becomes 12:00 UTC.
			return DateTime.SpecifyKind(local - m_Zone.GetUtcOffset(local), DateTimeKind.Utc);
		}

		public DateTime ToLocalTime(DateTime dateTime)
		{
			// The time is marked UTC first, since ConvertTimeFromUtc rejects a time of local kind.
			return System.TimeZoneInfo.ConvertTimeFromUtc(DateTime.SpecifyKind(dateTime, DateTimeKind.Utc), m_Zone);
		}

		public TimeZoneInfo Clone()
		{
			TimeZoneInfo tzi = new TimeZoneInfo(m_Zone);
			// The name is carried over, as it can differ from the zone id.
			tzi.m_Name = m_Name;
			return tzi;
		}

		#endregion
	}
}
