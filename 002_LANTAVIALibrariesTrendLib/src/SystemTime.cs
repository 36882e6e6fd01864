/*
 * Mirrors the Win32 SYSTEMTIME layout: eight 16-bit fields in declaration order, laid out
 * sequentially for TimeZoneStruct. Equality compares all eight fields, and == and != box both
 * sides through Equals.
 */
using System;
using System.Runtime.InteropServices;

namespace LANTAVIA.Libraries.TrendLib
{
  /// <summary>
  /// Win32 SYSTEMTIME layout, as embedded in TimeZoneStruct
  /// </summary>
  [StructLayout(LayoutKind.Sequential)]
  public struct SystemTime
  {
    public UInt16 wYear;
    public UInt16 wMonth;
    public UInt16 wDayOfWeek;
    public UInt16 wDay;
    public UInt16 wHour;
    public UInt16 wMinute;
    public UInt16 wSecond;
    public UInt16 wMilliseconds;

    public static bool operator ==(SystemTime time1, SystemTime time2)
    {
      return time1.Equals(time2);
    }
    public static bool operator !=(SystemTime time1, SystemTime time2)
    {
      return !time1.Equals(time2);
    }
    public override bool Equals(object obj)
    {
      if (!(obj is SystemTime)) return false;
      SystemTime other = (SystemTime)obj;
      return wYear == other.wYear && wMonth == other.wMonth && wDayOfWeek == other.wDayOfWeek && wDay == other.wDay &&
             wHour == other.wHour && wMinute == other.wMinute && wSecond == other.wSecond && wMilliseconds == other.wMilliseconds;
    }
    public override int GetHashCode()
    {
      // Hashes only year, month, day, hour and minute. Values equal in every field still hash
      // alike, while values that differ only in the other fields collide.
      return (wYear << 16) ^ (wMonth << 12) ^ (wDay << 7) ^ (wHour << 2) ^ wMinute;
    }
  }
}
