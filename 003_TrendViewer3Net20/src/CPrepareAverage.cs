/*
 * Draws a curve from averaged data in two stages. When the band changes, the whole raw x range is
 * passed to CreateAverage with m_Size to fill m_ReducedArray. On every draw, the part of that
 * reduced array inside the visible range is copied into m_FloodArray. GetCurveValue and
 * GetCurXValueRange read only m_FloodArray.
 */
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
  internal class CPrepareAverage : CCurvePrepare
  {
    private int m_Size;
    private CCurveArray m_FloodArray;
    private CCurveArray m_ReducedArray;

    protected internal override CValueArrayEnum.eVaError GetCurveValue(int pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
    {
      // Positions at or past the visible count return err_Fail without touching the array.
      if (pos < m_FloodArray.GetSyncCount())
      {
        return m_FloodArray.GetValue(pos, ref xValue, ref yValue, ref state);
      }

      return CValueArrayEnum.eVaError.err_Fail;
    }

    internal CPrepareAverage(CCurveArray pCurveArray, int size)
      : base(pCurveArray)
    {
      m_Size = size;
      m_FloodArray = new CCurveArray();
      m_ReducedArray = new CCurveArray();
    }

    /// <summary>
    /// m_ReducedArray is rebuilt only when bBandChanging is true, so the visible step relies on an
    /// earlier band-changing call having filled it. A zero result from either Create call returns
    /// false. Only GetUpper(0), the first segment's upper bound, limits the copy.
    /// </summary>
    internal override bool PrepareForDraw(CVariantValueRange range, bool bBandChanging)
    {
      CCurveSegments segments = new CCurveSegments();

      int first;
      int curvePoints;

      if (bBandChanging)
      {
        // Determine data both full set and averaged within it.
        CVariantValueRange full = new CVariantValueRange();
        this.m_pCurveArray.GetXRange(ref full);

        m_pCurveArray.CalcXSegments(full, ref segments);
        first = segments.GetFirst();
        curvePoints = segments.GetCurvePoints();

        if (m_ReducedArray.CreateAverage(m_pCurveArray, first, curvePoints, m_Size) ==
            0)
        {
          return false;
        }
      }

      // Determine data displayed and select newly averaged stuff inside those limits.
      this.m_ReducedArray.CalcXSegments(range, ref segments);

      int first1 = segments.GetFirst();
      int last1 = segments.GetUpper(0);

      if (m_FloodArray.CreateVisibleAverage(m_ReducedArray, first1, last1) == 0)
      {
        return false;
      }

      m_FloodArray.SetFullXRange();
      return true;
    }

    internal override int GetCurXValueRange(int zone, ref int nFirst, ref int nLast)
    {
      return this.m_FloodArray.GetCurXValueRange(zone, ref nFirst, ref nLast);
    }
  }
}
