using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
  internal class CPrepareFloodCurve : CPrepareFlood
  {

    private CCurveArray m_pCurveArray2;
    private CCurveProjection m_Projection = new CCurveProjection();
    private int m_SegmentSize;

    protected internal override bool Flood(CVariantValueRange range, bool bBandChanging)
    {
      CValueArray<double> peX1 = m_pCurveArray.GetXValues();
      m_pCurveArray2.GetXValues();

      // Get data range from first data set.
      CCurveSegments segments1 = new CCurveSegments();
      m_pCurveArray.CalcXSegments(range, ref segments1);

      int nValues1 = segments1.GetCurvePoints();
      if (nValues1 == 0)
      {
        return false;
      }

      // Get data range from second data set.
      CCurveSegments segments2 = new CCurveSegments();
      m_pCurveArray2.CalcXSegments(range, ref segments2);

      int nValues2 = segments2.GetCurvePoints();
      if (nValues2 == 0)
      {
        return false;
      }

      m_FloodArray.Clear();

      // Allocate room for everything.
      if (!m_FloodArray.Create(nValues1 + nValues2 + 2, peX1.GetTypeValueArray()))
      {
        return false;
      }

      AddCurveArray(m_pCurveArray, segments1);
      this.m_SegmentSize = m_FloodArray.GetSyncCount();

      AddCurveArray(m_pCurveArray2, segments2);

      // Add second set in reverse order to get filled in area.
      // We set the total count as length and we do not use the segments.GetCurvePoints() parameter.
      m_FloodArray.MakeReverse(this.m_SegmentSize, segments2.GetCurvePoints());
      m_FloodArray.SetFullXRange();

      return true;
    }

    protected internal override CCurveProjection GetProjection(int pos)
    {
      if (pos < m_SegmentSize)
      {
        return base.GetProjection(pos);
      }

      return m_Projection;
    }


    internal CPrepareFloodCurve(CCurveArray pCurveArray, CCurveArray pCurveArray2)
      : base(pCurveArray)
    {
      m_pCurveArray2 = pCurveArray2;
      m_SegmentSize = 0;
    }

    internal bool CalcProjection(CRectEx rcBounds,
      CTrendScale pXScale1,
      CTrendScale pYScale1,
      CTrendScale pXScale2,
      CTrendScale pYScale2)
    {
      CalcProjection(rcBounds, pXScale1, pYScale1);
      return m_Projection.CalcProjection(rcBounds, pXScale2, pYScale2, (CTrendScale)null);
    }

    internal override int GetSegmentSize(short index)
    {

      if (index == 0)
      {
        return m_SegmentSize;
      }

      else if (index == 1)
      {
        return m_FloodArray.GetSyncCount() - m_SegmentSize;
      }

      return 0;
    }

    internal override bool GetCurveRange(CVariantValueRange xRange, ref CVariantValueRange curveRange)
    {
      // Check if the types are the same otherwise we have an unsupported situation regarding
      // what we consider as common x-range.
      CValueArray<double> peX1 = m_pCurveArray.GetXValues();
      CValueArray<double> peX2 = m_pCurveArray2.GetXValues();

      if (peX1.GetType() != peX2.GetType())
      {
        return false;
      }

      CVariantValueRange curveRange1 = new CVariantValueRange();
      CVariantValueRange curveRange2 = new CVariantValueRange();

      // Check if the x-ranges of both curves overlap.
      CVariantValueRange ylRangeNotUsed1 = new CVariantValueRange();
      this.m_pCurveArray.GetXYRange(ref curveRange1, ref ylRangeNotUsed1);

      CVariantValueRange ylRangeNotUsed2 = new CVariantValueRange();
      this.m_pCurveArray2.GetXYRange(ref curveRange2, ref ylRangeNotUsed2);

      curveRange = curveRange1.Clone();
      curveRange.Intersect(curveRange2);

      if (curveRange.IsNull())
      {
        return false;
      }

      // Check if the x-ranges overlap.
      curveRange.Intersect(xRange);

      return !curveRange.IsNull();
    }

    internal override int GetCurvePoints(CVariantValueRange range, bool bNewValue)
    {
      // Get data range from first data set.
      CCurveSegments segments1 = new CCurveSegments();
      m_pCurveArray.CalcXSegments(range, ref segments1);

      // Get data range from second data set.
      CCurveSegments segments2 = new CCurveSegments();
      m_pCurveArray2.CalcXSegments(range, ref segments2);

      return segments1.GetCurvePoints() + segments2.GetCurvePoints();
    }
  }
}
