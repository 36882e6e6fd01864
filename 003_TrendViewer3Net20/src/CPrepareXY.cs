/*
 * Lets a curve be drawn against another curve's values. After AttachXY takes the other curve's Y
 * values, each successful read replaces the x value with that array's value at the same position.
 * The y value and state still come from this curve, and the second read's error code is the one
 * returned. Without AttachXY, reads pass through unchanged.
 */
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
  internal class CPrepareXY : CCurvePrepare
  {
    private CValueArray<double> m_pYValues;

    protected internal override CValueArrayEnum.eVaError GetCurveValue(int pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
    {
      CValueArrayEnum.eVaError eErr = m_pCurveArray.GetValue(pos, ref xValue, ref yValue, ref state);

      if (IsXY() && eErr == 0)
      {
        CVariantValue<double> val = new CVariantValue<double>();
        eErr = m_pYValues.GetValue(pos, ref val);
        xValue = val;
      }

      return eErr;
    }


    internal CPrepareXY(CCurveArray pCurveArray)
      : base(pCurveArray)
    {
      m_pYValues = null;
    }

    internal void AttachXY(ref CCurveArray curveArray)
    {
      m_pYValues = curveArray.GetYValues();
    }

    internal bool IsXY()
    {
      return (m_pYValues != null);
    }
  }
}
