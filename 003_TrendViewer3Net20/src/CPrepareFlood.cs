/*
 * Base for preparers that draw from a derived point array, m_FloodArray, instead of the raw curve.
 * PrepareForDraw hands the work to the subclass's Flood. Value reads, x-value ranges and segment
 * sizes then come from m_FloodArray. Subclasses fill it, for example through AddCurveArray, and
 * decide how it splits into segments.
 */
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
  internal abstract class CPrepareFlood : CCurvePrepare
  {
    protected internal CCurveArray m_FloodArray = new CCurveArray();

    protected internal abstract bool Flood(CVariantValueRange range, bool bBandChanging);

    internal CPrepareFlood(CCurveArray pCurveArray)
      : base(pCurveArray)
    {
      m_FloodArray.SetTimeZoneValue(true);
    }

    internal override int GetCurXValueRange(int zone, ref int nFirst, ref int nLast)
    {
      return this.m_FloodArray.GetCurXValueRange(zone, ref nFirst, ref nLast);
    }

    internal override bool PrepareForDraw(CVariantValueRange range, bool bBandChanging)
    {
      return Flood(range, bBandChanging);
    }

    protected internal override CValueArrayEnum.eVaError GetCurveValue(int pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
    {
      if (pos < m_FloodArray.GetSyncCount())
      {
        return m_FloodArray.GetValue(pos, ref xValue, ref yValue, ref state);
      }

      return CValueArrayEnum.eVaError.err_Fail;
    }

    internal abstract bool GetCurveRange(CVariantValueRange xRange, ref CVariantValueRange curveRange);
    internal abstract int GetCurvePoints(CVariantValueRange range, bool bNewValue);

    /// <summary>
    /// Treats the whole flood array as segment 0; other indices have no points.
    /// </summary>
    internal virtual int GetSegmentSize(short index)
    {
      if (index == 0)
      {
        return m_FloodArray.GetSyncCount();
      }

      return 0;
    }

    /// <summary>
    /// Appends each segment with inclusive bounds, so lower 5 and upper 9 add 5 values. The return
    /// is the array's count after all appends, which includes anything already in it.
    /// </summary>
    protected internal int AddCurveArray(CCurveArray curveArray, CCurveSegments segments)
    {
      for (int i = 0; i < segments.GetCount(); ++i)
      {
        int first = segments.GetLower(i);
        int last = segments.GetUpper(i);

        m_FloodArray.AddArray(curveArray, first, last - first + 1, true);
      }

      return m_FloodArray.GetSyncCount();
    }
  }
}
