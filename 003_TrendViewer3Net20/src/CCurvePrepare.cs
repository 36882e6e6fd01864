/*
 * Turns stored curve samples into screen points. GetValue is the common path: it reads a sample
 * through the virtual GetCurveValue and maps it with the projection returned by the virtual
 * GetProjection, so derived preparers can change the data source or the mapping per position. The
 * projection reflects the last CalcProjection call with a bounds rectangle and scales.
 * PrepareForDraw and SetCurvePoints do nothing here, and GetCurXValueRange defers to the curve
 * array; derived preparers override them.
 */
using System;
using System.Drawing;

using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
  internal class CCurvePrepare
  {
    private CCurveProjection m_Projection = new CCurveProjection();
    private Random rnd = new Random();

    protected internal CCurveArray m_pCurveArray = null;

    private CCurvePrepare()
    {
      m_pCurveArray = null;
    }

    internal CCurvePrepare(CCurveArray pCurveArray)
    {
      m_pCurveArray = pCurveArray;
    }

    internal bool CalcProjection(CRectEx rcBounds,
      CTrendScale pXScale,
      CTrendScale pYScale)
    {
      return CalcProjection(rcBounds, pXScale, pYScale, (CTrendScale)null);
    }

    internal bool CalcProjection(CRectEx rcBounds,
      CTrendScale pXScale,
      CTrendScale pYScale,
      CTrendScale pXYScale)
    {
      return m_Projection.CalcProjection(rcBounds, pXScale, pYScale, pXYScale);
    }

    internal CCurveProjection GetProjection()
    {
      return m_Projection;
    }

    protected internal virtual CValueArrayEnum.eVaError GetCurveValue(int pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
    {
      return m_pCurveArray.GetValue(pos, ref xValue, ref yValue, ref state);
    }

    protected internal virtual CCurveProjection GetProjection(int pos)
    {
      return m_Projection;
    }

    /// <summary>
    /// Returns (0,0) when no curve array is attached or when GetProjection yields null; otherwise
    /// the sample read into xValue and yValue is mapped to a pixel.
    /// </summary>
    internal Point GetValue(int pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
    {
      Point pTmp = new Point(0, 0);
      if (m_pCurveArray == null)
      {
        return pTmp;
      }

      CValueArrayEnum.eVaError retVal = GetCurveValue(pos, ref xValue, ref yValue, ref state);
      CCurveProjection pProjection = GetProjection(pos);

      if (pProjection != null)
      {
        pTmp = pProjection.ValueToPixel(xValue, yValue);
      }

      return pTmp;
    }

    /// <summary>
    /// Looks one position ahead. Below the last index, the state at pos + 1 is read into a copy of
    /// the incoming state. At the last index, beyond it, or with no array, the incoming state is
    /// returned. Example: with 10 values, pos 8 reads position 9 and pos 9 returns state.
    /// </summary>
    internal CVariantValue<int> GetNextState(int pos, CVariantValue<int> state)
    {
      if (m_pCurveArray == null)
      {
        return state;
      }

      int nState = -1;
      state.GetValue(ref nState);

      CVariantValue<int> outputState = new CVariantValue<int>(nState);
      if (pos < (m_pCurveArray.GetSyncCount() - 1))
      {
        this.m_pCurveArray.GetStateValue(pos + 1, ref outputState);

        return outputState;
      }
      else
      {
        return state;
      }
    }

    internal virtual bool PrepareForDraw(CVariantValueRange range, bool bBandChanging)
    {
      return true;
    }

    /// <summary>
    /// -1 signals that no curve array is attached.
    /// </summary>
    internal virtual int GetCurXValueRange(int zone, ref int nFirst, ref int nLast)
    {
      if (m_pCurveArray == null)
      {
        return -1;
      }

      return this.m_pCurveArray.GetCurXValueRange(zone, ref nFirst, ref nLast);
    }

    internal virtual void SetCurvePoints(int aValue)
    {
    }
  }
}
