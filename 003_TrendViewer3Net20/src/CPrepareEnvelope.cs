/*
 * Builds an envelope of a curve for drawing, in the same two stages as the averaging preparer. On
 * a band change, the full raw range goes through CreateEnvelope with m_Size into m_ReducedArray.
 * On each draw, CreateVisibleEnvelope copies the visible part of it into the inherited
 * m_FloodArray.
 */
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
  internal class CPrepareEnvelope : CPrepareFlood
  {
    private int m_Size;
    private CCurveArray m_ReducedArray = new CCurveArray();
    private int m_CurveCount;

    protected internal override bool Flood(CVariantValueRange range, bool bBandChanging)
    {
      CCurveSegments segments = new CCurveSegments();

      // Determine data both full set and averaged within it.
      if (bBandChanging)
      {
        // Determine data both full set and averaged within it.
        CVariantValueRange full = new CVariantValueRange();
        this.m_pCurveArray.GetXRange(ref full);

        this.m_pCurveArray.CalcXSegments(full, ref segments);
        int first = segments.GetFirst();
        int curvePoints = segments.GetCurvePoints();

        if (m_ReducedArray.CreateEnvelope(m_pCurveArray, first, curvePoints, m_Size) == 0)
        {
          return false;
        }
      }

      // Determine data displayed
      this.m_ReducedArray.CalcXSegments(range, ref segments);
      // Kept so that GetCurvePoints can report the visible reduced count without recomputing it.
      this.m_CurveCount = segments.GetCurvePoints();
      int first1 = segments.GetFirst();
      int last1 = segments.GetUpper(0);

      if (m_FloodArray.CreateVisibleEnvelope(m_ReducedArray, first1, last1) == 0)
      {
        return false;
      }

      m_FloodArray.SetFullXRange();
      return true;
    }

    internal CPrepareEnvelope(CCurveArray pCurveArray, int size)
      : base(pCurveArray)
    {
      m_Size = size;
    }

    internal override bool GetCurveRange(CVariantValueRange xRange, ref CVariantValueRange curveRange)
    {
      curveRange = xRange;
      return true;
    }

    /// <summary>
    /// With bNewValue, the count is estimated from the raw curve. Integer division happens before
    /// doubling, so 1005 points with m_Size 10 give 100 * 2 = 200. Otherwise, the count from the
    /// last Flood or SetCurvePoints call is returned.
    /// </summary>
    internal override int GetCurvePoints(CVariantValueRange range, bool bNewValue)
    {
      if (bNewValue)
      {
        CCurveSegments segments = new CCurveSegments();
        this.m_pCurveArray.CalcXSegments(range, ref segments);

        return segments.GetCurvePoints() / m_Size * 2;
      }

      return m_CurveCount;
    }

    internal override void SetCurvePoints(int aValue)
    {
      m_CurveCount = aValue;
    }
  }
}
