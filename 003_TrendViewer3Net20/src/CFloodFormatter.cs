/*
 * Draws a filled area, for example a flood or envelope, by chaining two other curve formatters
 * into the inherited point buffer m_pPoints. SetFormatter must be called first, because Draw and
 * GetPolyPointsPerPoint use the first formatter without a null check. Draw asks the CPrepareFlood
 * for a start index and segment sizes. It then lets the first formatter write the first segment
 * from slot 0, and the second formatter continue after it. The polygon built this way is filled,
 * and for envelopes it is also outlined and marked with symbols.
 */
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using System.Drawing;

namespace TrendViewer3.Net20
{
internal class CFloodFormatter : CCurveFormatter
{
	/// <summary>
	/// First formatter; it writes the first segment starting at buffer slot 0.
	/// </summary>
	private CCurveFormatter m_pFormatter;
	/// <summary>
	/// Optional second formatter; when it is null, only the first segment is drawn.
	/// </summary>
	private CCurveFormatter m_pFormatter2;
	private bool m_bFloodCurve;

	private CCurveFormatter GetNextFormatter()
	{
		return GetNextFormatter((short)0);
	}

	/// <summary>
	/// Index 0 gives the first formatter, 1 the second, and any other index returns null.
	/// </summary>
	private CCurveFormatter GetNextFormatter(short index)
	{
		if (index == 0)
		{
			return m_pFormatter;
		}
		else if (index == 1)
		{
			return m_pFormatter2;
		}
		else
		{
			return null;
		}
	}

	/// <summary>
	/// Copies exactly polyCount points because FillPolygon takes the whole array. The outline is
	/// drawn after the fill so that it stays on top.
	/// </summary>
	private void DrawPolygon(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, int polyCount, ref CLineStyle lineStyle, ref CFillStyle fillStyle, bool bDrawPolygon)
	{
		Pen pen = lineStyle.GetPen();
		Brush brush = fillStyle.GetBrush();

		Point[] polyPoints = new Point[polyCount];
		System.Array.Copy(m_pPoints, 0, polyPoints, 0, polyCount);
		pdc.FillPolygon(brush, polyPoints);
		if (bDrawPolygon)
		{
			pdc.DrawPolygon(pen, polyPoints);
		}
	}

	protected internal void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, int polyCount, ref CLineStyle lineStyle, ref CFillStyle fillStyle)
	{
		DrawPolygon(pdc, polyCount, ref lineStyle, ref fillStyle, false);
	}

	protected internal virtual Pen SelectPen(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, ref CLineStyle lineStyle)
	{
		return new Pen(Color.FromArgb(0, 0, 0));
	}

	internal CFloodFormatter() : base(TrendViewer.tvGraphicMode.gGDI)
	{
		m_pFormatter = null;
		m_pFormatter2 = null;
		m_bFloodCurve = false;
	}

	/// <summary>
	/// Uses the larger per-point slot count of the two formatters, so a block sized with it fits
	/// either one. For example, a 2-slot and a 3-slot formatter give 3.
	/// </summary>
	internal override int GetPolyPointsPerPoint()
	{
		int v2 = 0;
		if (!(m_pFormatter2 == null))
		{
			v2 = m_pFormatter2.GetPolyPointsPerPoint();
		}
		return System.Math.Max(v2,m_pFormatter.GetPolyPointsPerPoint());
	}

	internal override int FillPolyline(CCurvePrepare curvePrepare, int pos, int count, ref System.Drawing.Point[] pPoints, int polyPos, CStateSegments stateSegments, bool bStateFromPoint)
	{
		return 0;
	}

	internal void SetFormatter(CCurveFormatter pFormatter1, CCurveFormatter pFormatter2)
	{
		m_pFormatter = pFormatter1;
		m_pFormatter2 = pFormatter2;
	}

	internal void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, ref CLineStyle lineStyle, ref CFillStyle fillStyle, CCurveData curveData, CPrepareFlood prepareFlood)
	{
		Draw(pdc, ref lineStyle, ref fillStyle, curveData, prepareFlood, false);
	}

	internal void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, ref CLineStyle lineStyle, ref CFillStyle fillStyle, CCurveData curveData, CPrepareFlood prepareFlood, bool bIsEnvelope)
	{
		int PolyPointsPerPoint = GetPolyPointsPerPoint();
		// The block holds points, not slots. If cnDrawingBlockSize were 300 and 3 slots were
		// needed per point, blockSize would be 100.
		int blockSize = cnDrawingBlockSize / PolyPointsPerPoint;

		int maxIndex = 0;
		int minIndex = 0;
		// A result of -1 means there is nothing to draw. Drawing starts at maxIndex.
		int startIndex = prepareFlood.GetCurXValueRange(0, ref maxIndex, ref minIndex);
		if (startIndex == - 1)
		{
			return;
		}
		int i = maxIndex;
		short j = 0;

		int size = prepareFlood.GetSegmentSize(j ++);
		int count = System.Math.Min(size,blockSize);

		int polyPos = 0;
		// Starting from 0, the returned end position is also the number of points written.
		polyPos += m_pFormatter.FillPolyline(prepareFlood, i, count, ref m_pPoints, 0, null, curveData.GetStatePointFrom());

		size = prepareFlood.GetSegmentSize(j);
		if (size > 0 & !(m_pFormatter2 == null))
		{
			i += count;
			// The second segment only gets the room left in the block. With blockSize 100 and 60
			// points used, a 70-point segment is cut to 40.
			count = System.Math.Min(size,(blockSize - count));
			// Assigned rather than added, because FillPolyline returns an end position that
			// already includes the polyPos passed in.
			polyPos = m_pFormatter2.FillPolyline(prepareFlood, i, count, ref m_pPoints, polyPos, null, curveData.GetStatePointFrom());
		}
		DrawPolygon(pdc, polyPos, ref lineStyle, ref fillStyle, bIsEnvelope);

		if (bIsEnvelope)
		{
			int symbolStep = curveData.GetSymbolStep();
			curveData.GetSymbolValue();
			bool bAlways = curveData.GetDrawSymbolAlways();
			CTrendScale xScale = curveData.GetXScale();
			// Symbols are drawn two points smaller than the x scale font, and only when the symbol
			// step is positive.
			int fontSize = xScale.GetFontSize() - 2;
			if (symbolStep > 0)
			{
				DrawSymbols(pdc, curveData.GetSymbol(), symbolStep, ref lineStyle,
							i, polyPos, fontSize, bAlways);
			}
		}
	}

	internal void SetFloodCurve(bool value)
	{
		m_bFloodCurve = value;
	}
}

/// <summary>
/// Envelope variant. It inherits all flood drawing and passes true for bIsEnvelope only through the
/// six-argument Draw.
/// </summary>
internal class CEnvelopeFormatter : CFloodFormatter
{
	protected internal override Pen SelectPen(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, ref CLineStyle lineStyle)
	{
		return new Pen(Color.FromArgb(0, 0, 0));
	}

	internal CEnvelopeFormatter()
	{
	}
}
}
