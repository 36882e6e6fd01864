/*
 * Fills the area between a curve and the fixed level m_Value. Flood copies the visible curve
 * points into m_FloodArray, then appends two points at height m_Value: one at the x of the last
 * visible point and one at the x of the first. Going through the array in order therefore runs
 * along the curve and back along the level.
 */
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
  internal class CPrepareFloodValue : CPrepareFlood
  {
    private double m_Value;
    private int m_SegmentSize;

    protected internal override bool Flood(CVariantValueRange range, bool bBandChanging)
    {
      // Get data range and allocate room for everything.
      CCurveSegments segments = new CCurveSegments();
      this.m_pCurveArray.CalcXSegments(range, ref segments);

      int maxValues = segments.GetCurvePoints();
      if (maxValues == 0)
      {
        return false;
      }

      // The array is cleared before Create. Its room is the visible count plus the two closing
      // points.
      this.m_FloodArray.Clear();

      CValueArray<double> peX = this.m_pCurveArray.GetXValues();
      if (!this.m_FloodArray.Create(maxValues + 2, peX.GetTypeValueArray()))
      {
        return false;
      }

      AddCurveArray(m_pCurveArray, segments);
      // Marks where the curve points end. GetSegmentSize reports this count as segment 0 and the
      // two level points as segment 1. Example: 50 visible points give 52 entries, split 50 and 2.
      this.m_SegmentSize = this.m_FloodArray.GetSyncCount();

      // Project the last value to m_Value.
      {
        CCurveValue cv = new CCurveValue();

        // cv is reused, so the second GetValue overwrites the first point's data only after it has
        // been added.
        m_pCurveArray.GetValue(segments.GetLast(), ref cv);
        cv.SetY(this.m_Value);

        m_FloodArray.AddValue(cv);

        m_pCurveArray.GetValue(segments.GetFirst(), ref cv);
        cv.SetY(this.m_Value);

        m_FloodArray.AddValue(cv);
      }

      m_FloodArray.SetFullXRange();
      return true;
    }

    internal CPrepareFloodValue(CCurveArray pCurveArray, double value)
      : base(pCurveArray)
    {
      m_Value = value;
      m_SegmentSize = 0;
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
      curveRange = xRange;
      return true;
    }

    /// <summary>
    /// Adds 2 for the closing points, matching the room Flood allocates.
    /// </summary>
    internal override int GetCurvePoints(CVariantValueRange range, bool bNewValue)
    {
      CCurveSegments segments = new CCurveSegments();
      m_pCurveArray.CalcXSegments(range, ref segments);

      return segments.GetCurvePoints() + 2;
    }
  }
}
