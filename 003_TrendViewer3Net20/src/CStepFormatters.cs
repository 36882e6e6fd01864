/*
 * Turns curve samples into a staircase polyline. Each kept sample takes GetPolyPointsPerPoint
 * slots: the sample goes in the first slot, and SetStep fills the remaining slots with corner
 * points reaching to the next kept sample. The subclasses differ only in where the corner falls:
 * at the new X, at the old X, or halfway between. A sample is skipped when it lands on the same
 * pixel with the same state as the previous kept sample. The return value is the end position of
 * valid points in the buffer.
 */
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
internal abstract class CStepFormatter : CCurveFormatter
{
	protected internal abstract void SetStep(ref System.Drawing.Point[] pPoints, int pos, int lastPos, bool bSetX);

	internal CStepFormatter() : base(TrendViewer.tvGraphicMode.gGDI)
	{
	}

	internal override int FillPolyline(CCurvePrepare curvePrepare, int pos, int count, ref System.Drawing.Point[] pPoints, int polyPos, CStateSegments pStateSegments, bool bStateFromPoint)
	{
		int PolyPointsPerPoint = GetPolyPointsPerPoint();

		int oldPolyPos = polyPos;

		// When appending after points already in the buffer, as the second flood segment does, the
		// step direction is swapped through bSetX.
		bool bStepStart = polyPos > 0;
		long oldState = - 1;

		int end = pos + count;
		LANTAVIA.Libraries.Core.Generic.CVariantValue<double> valueXVal = new LANTAVIA.Libraries.Core.Generic.CVariantValue<double>(System.TypeCode.Empty);
		LANTAVIA.Libraries.Core.Generic.CVariantValue<double> valueYVal = new LANTAVIA.Libraries.Core.Generic.CVariantValue<double>(System.TypeCode.Empty);
		LANTAVIA.Libraries.Core.Generic.CVariantValue<int> valueState = new LANTAVIA.Libraries.Core.Generic.CVariantValue<int>(System.TypeCode.Empty);
		for (int i = pos; i < end; i ++)
		{
			System.Drawing.Point curvePoint = curvePrepare.GetValue(i, ref valueXVal, ref valueYVal, ref valueState);
			if (! bStateFromPoint)
			{
				// Without per-point state, the state is taken from the prepare object's state
				// sequence.
				valueState = curvePrepare.GetNextState(i, valueState);
			}
			int iCState = 0;
			valueState.GetConvertValue(ref iCState);
			// The first two samples are always kept. After that, a sample is kept only if its
			// pixel or its state differs from the previous kept point.
			if (polyPos <= PolyPointsPerPoint || !(curvePoint == pPoints[polyPos - PolyPointsPerPoint]) || oldState != iCState)
			{
							pPoints[polyPos] = curvePoint;
				if (pStateSegments != null)
				{
					if (bStateFromPoint)
					{
						pStateSegments.SetState(polyPos, valueState);
					}
					else
					{
						pStateSegments.SetState(polyPos, valueState);
					}
				}
				valueState.GetConvertValue(ref iCState);
				oldState = iCState;
				if (polyPos > oldPolyPos)
				{
					// Fills the corner slots between the previous kept point and this one.
					SetStep(ref pPoints, polyPos, oldPolyPos, bStepStart);
				}
				oldPolyPos = polyPos;
				polyPos += PolyPointsPerPoint;
			}
		}

		// The last point has no corners after it, so its unused slots are subtracted. With 2 slots
		// and kept points at 0, 2 and 4, polyPos is 6 and 5 is returned.
		return polyPos - (PolyPointsPerPoint - 1);
	}
}
internal class CStepLeftFormatter : CStepFormatter
{

	protected internal override void SetStep(ref System.Drawing.Point[] pPoints, int pos, int lastPos, bool bSetX)
	{
		// With previous point (10,5) and next point (20,9), the corner is (20,5) when bSetX is
		// set: horizontal first, then vertical. Otherwise it is (10,9).
		pPoints[lastPos + 1] = pPoints[lastPos];
		if (bSetX)
		{
			pPoints[lastPos + 1].X = pPoints[pos].X;
		}
		else
		{
			pPoints[lastPos + 1].Y = pPoints[pos].Y;
		}
	}

	internal CStepLeftFormatter()
	{
		m_SymbolPos = 0;
	}

	internal override int GetPolyPointsPerPoint()
	{
		return 2;
	}
}

internal class CStepMidFormatter : CStepFormatter
{
	protected internal override int GetPolyPointPos()
	{
		return 1;
	}

	protected internal override void SetStep(ref System.Drawing.Point[] pPoints, int pos, int lastPos, bool bSetX)
	{
		pPoints[lastPos + 1] = pPoints[lastPos];
		// Both corners sit at the midpoint X. From (10,5) to (20,9) they are (15,5) and (15,9).
		pPoints[lastPos + 1].X = (pPoints[lastPos].X + pPoints[pos].X) / 2;
		pPoints[lastPos + 2] = pPoints[lastPos + 1];
		pPoints[lastPos + 2].Y = pPoints[pos].Y;
	}

	internal CStepMidFormatter()
	{
		m_SymbolPos = 1;
	}

	internal override int GetPolyPointsPerPoint()
	{
		return 3;
	}
}


internal class CStepRightFormatter : CStepFormatter
{
	protected internal override int GetPolyPointPos()
	{
		return 1;
	}

	protected internal override void SetStep(ref System.Drawing.Point[] pPoints, int pos, int lastPos, bool bSetX)
	{
		// This mirrors the left step. From (10,5) to (20,9), the corner is (10,9) when bSetX is
		// set, otherwise (20,5).
		pPoints[lastPos + 1] = pPoints[pos];
		if (bSetX)
		{
			pPoints[lastPos + 1].X = pPoints[lastPos].X;
		}
		else
		{
			pPoints[lastPos + 1].Y = pPoints[lastPos].Y;
		}
	}

	internal CStepRightFormatter()
	{
		m_SymbolPos = 1;
	}

	internal override int GetPolyPointsPerPoint()
	{
		return 2;
	}
}

}
