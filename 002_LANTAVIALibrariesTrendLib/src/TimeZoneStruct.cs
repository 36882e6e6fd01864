/*
 * Mirrors the Win32 TIME_ZONE_INFORMATION layout, with sequential Unicode marshaling and
 * 32-character inline name buffers, so native calls can fill it or receive it.
 */
using System;
using System.Runtime.InteropServices;

namespace LANTAVIA.Libraries.TrendLib
{
  [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
  public struct TimeZoneStruct
  {
    /// <summary>
    /// Difference in minutes between UTC and local standard time, as in the native structure.
    /// </summary>
    public Int32 Bias;
    [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
    public String StandardName;
    public SystemTime StandardDate;
    public Int32 StandardBias;
    [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
    public String DaylightName;
    public SystemTime DaylightDate;
    public Int32 DaylightBias;

    /// <summary>
    /// Compares only the biases and the transition dates, and ignores the two name strings.
    /// </summary>
    public override bool Equals(object obj)
    {
      if (obj == null) return false;
      if (this.GetType() != obj.GetType()) return false;

      TimeZoneStruct newObj = (TimeZoneStruct)obj;
      if (
         (newObj.Bias == this.Bias) &&
         (newObj.DaylightBias == this.DaylightBias) &&
         (newObj.DaylightDate == this.DaylightDate) &&
         (newObj.StandardBias == this.StandardBias) &&
         (newObj.StandardDate == this.StandardDate)
         ) return true;
      return false;
    }
    /// <summary>
    /// Returns Bias, which any two equal structs share, so hashing stays consistent with Equals.
    /// </summary>
    public override int GetHashCode()
    {
      return this.Bias;
    }
  }
}
