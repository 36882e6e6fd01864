/*
 * Draws auxiliary lines across a scale's current range. The base class lays out evenly spaced
 * values from a start, a step scaled by a gain and an optional count. It converts each value to a
 * pixel position through the projection and lets a subclass place the line: vertical for the X
 * variant, horizontal for the Y variant. The two grid variants replace Draw entirely and draw a
 * full-length line at each tick of an attached ticks array whose tick id is at least the step.
 */
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TrendViewer3.Net20
{
	public abstract class CScaleAuxLine
	{
		protected internal CVariantValue<double> m_Gain;
		protected internal CVariantValue<double> m_Start;
		protected internal CVariantValue<double> m_Step;
		protected internal int m_Count;
		protected internal CTicksArray m_pTicksArray;
		protected internal enumAuxLineTyp m_Type = enumAuxLineTyp.tlInvalid;
		protected internal CLineStyle m_LineStyle = new CLineStyle();

		internal CScaleAuxLine(enumAuxLineTyp type)
		{
			m_Gain = new CVariantValue<double>(1.0);
			m_Start = new CVariantValue<double>(0.0);
			m_Step = new CVariantValue<double>(10.0);
			m_Count = 0;
			m_pTicksArray = null;
			m_Type = type;
		}
		internal void Dispose()
		{
		}

		protected internal abstract void FirstLine(int pos, CRectEx rect, ref Point[] line);
		protected internal abstract void NextLine(int pos, ref Point[] line);
		/// <summary>
		/// Spacing in value units between two neighbouring lines: step times gain.
		/// </summary>
		protected internal CVariantValue<double> GetGainStep()
		{
			return m_Step * m_Gain;
		}

		internal void SetGain(CVariantValue<double> gain)
		{
			m_Gain = gain;
		}
		internal CVariantValue<double> GetStart()
		{
			return m_Start;
		}
		internal void SetStart(CVariantValue<double> start)
		{
			m_Start = start;
		}
		internal double GetStep()
		{
			double step = 0;
			m_Step.GetValue(ref step);
			return step;
		}
		internal void SetStep(CVariantValue<double> step)
		{
			m_Step = step;
		}
		internal int GetCount()
		{
			return m_Count;
		}
		internal void SetCount(int count)
		{
			m_Count = count;
		}
		internal CTicksArray GetTicksArray()
		{
			return m_pTicksArray;
		}
		internal void SetTicksArray(ref CTicksArray pArray)
		{
			m_pTicksArray = pArray;
		}
		internal enumAuxLineTyp GetTypeAuxLine()
		{
			return m_Type;
		}
		internal void SetTypeAuxLine(enumAuxLineTyp type)
		{
			m_Type = type;
		}
		internal CLineStyle GetLineStyle()
		{
			return m_LineStyle;
		}
		internal void SetLine(DashStyle lineStyle, short lineWidth, Color lineColor)
		{
			m_LineStyle.SetLine(lineStyle, lineWidth, lineColor);
		}
		internal virtual void Draw(CTrendGraphics pdc, CRectEx rect, CScaleRange range, CScaleProjection pProjection)
		{
			CVariantValue<double> vAux = new CVariantValue<double>(0.0);
			// Nothing is drawn with a count of zero or a step of zero or less; a count of -1 means
			// no limit.
			if ((m_Count == 0) | (m_Step <= vAux))
				return;

			CVariantValue<double> gainStep = GetGainStep();
			CVariantValue<double> curMin = range.GetCurMin();
			int firstIndex = 0;
			CVariantValue<double> value = m_Start;
			// Here firstIndex 1 only means the first line must be found by stepping from start; a
			// start above the current range draws nothing.
			if (m_Count == -1)
				firstIndex = 1;
			else if (!range.IsInCurRange(m_Start))
			{
				if (m_Start > curMin)
					return;
				firstIndex = 1;
			}

			CVariantValue<double> steps = new CVariantValue<double>(TypeCode.Empty);
			if (firstIndex != 0)
			{
				// Whole steps from start to the range minimum, truncated by the int cast; for
				// start 0, gain step 10 and range 25 to 70 this is 2.5, so 2, giving value 20.
				steps = (range.GetCurMin() - m_Start) / gainStep;
				double dSteps = 0;
				steps.GetConvertValue(ref dSteps);
				firstIndex = (int)dSteps;
				steps.SetConvertValue(firstIndex);
				value = m_Start + steps * gainStep;
			}

			Point[] line = new Point[2];
			FirstLine(pProjection.ValueToPos(value), rect, ref line);
			int lineCount = 0;
			vAux.SetConvertValue(1.0);
			// Number of lines from value to the range maximum inclusive; in the example,
			// (70-20)/10+1 gives 6, for 20 through 70.
			steps = (range.GetCurMax() - value) / gainStep + vAux;
			steps.GetConvertValue(ref lineCount);

			int skipped = 0;
			// With a count set, lines already passed below the range are skipped and the rest are
			// capped; with count 4 in the same example, skipped is 2 and 2+6 exceeds 4, so
			// lineCount becomes 4-2, drawing 20 and 30.
			if (m_Count != -1)
			{
				if (m_Start < curMin)
				{
					steps = (curMin - m_Start) / gainStep;
					double dSkipped = 0;
					steps.GetConvertValue(ref dSkipped);
					skipped = (int)dSkipped;
				}
				if (skipped + lineCount > m_Count)
					lineCount = m_Count - firstIndex;
			}

			for (int i = 0; i < lineCount; i++)
			{
				// Each line is drawn only when its first point lies inside rect, so a first value
				// below the range minimum, such as 20 here, shows only if its pixel position still
				// falls inside rect.
				if (rect.PtInRect(line[0]))
					pdc.DrawLine(m_LineStyle.GetPen(), line[0], line[1]);
				value += gainStep;
				NextLine(pProjection.ValueToPos(value), ref line);
			}
		}
	}

	internal class CXScaleAuxLine : CScaleAuxLine
	{
		internal CXScaleAuxLine(enumAuxLineTyp type) : base(type)
		{
		}
		internal new void Dispose()
		{
		}
		/// <summary>
		/// Places a vertical line from rect.Top to rect.Bottom-1 at pixel X pos; NextLine only
		/// moves it sideways.
		/// </summary>
		protected internal override void FirstLine(int pos, CRectEx rect, ref Point[] line)
		{
			line[0].Y = rect.Top;
			line[1].Y = rect.Bottom - 1;
			line[0].X = pos;
			line[1].X = pos;
		}
		protected internal override void NextLine(int pos, ref Point[] line)
		{
			line[0].X = pos;
			line[1].X = pos;
		}
	}

	internal class CYScaleAuxLine : CScaleAuxLine
	{
		internal CYScaleAuxLine(enumAuxLineTyp type) : base(type)
		{
		}
		internal new void Dispose()
		{
		}
		/// <summary>
		/// Places a horizontal line from rect.Left to rect.Right-1 at pixel Y pos; NextLine only
		/// moves it up or down.
		/// </summary>
		protected internal override void FirstLine(int pos, CRectEx rect, ref Point[] line)
		{
			line[0].X = rect.Left;
			line[1].X = rect.Right - 1;
			line[0].Y = pos;
			line[1].Y = pos;
		}
		protected internal override void NextLine(int pos, ref Point[] line)
		{
			line[0].Y = pos;
			line[1].Y = line[0].Y;
		}
	}

	internal class CXScaleAuxLineGrid : CScaleAuxLine
	{
		internal CXScaleAuxLineGrid(enumAuxLineTyp type) : base(type)
		{
		}
		internal new void Dispose()
		{
		}
		protected internal override void FirstLine(int pos, CRectEx rect, ref Point[] line)
		{
		}
		protected internal override void NextLine(int pos, ref Point[] line)
		{
		}
		/// <summary>
		/// Ignores start, count and range; the step serves as a minimum tick id, and each tick's X
		/// point is an offset from rect.Left.
		/// </summary>
		internal override void Draw(CTrendGraphics pdc, CRectEx rect, CScaleRange range, CScaleProjection pProjection)
		{
			if (m_pTicksArray == null)
				return;
			foreach (CTicksArray tick in m_pTicksArray)
			{
				if (tick.GetTickID() >= GetStep())
				{
					int x = tick.GetPoint().X;
					pdc.DrawLine(m_LineStyle.GetPen(), rect.Left + x, rect.Top, rect.Left + x, rect.Bottom);
				}
			}
		}
	}

	internal class CYScaleAuxLineGrid : CScaleAuxLine
	{
		internal CYScaleAuxLineGrid(enumAuxLineTyp type) : base(type)
		{
		}
		internal new void Dispose()
		{
		}
		protected internal override void FirstLine(int pos, CRectEx rect, ref Point[] line)
		{
		}
		protected internal override void NextLine(int pos, ref Point[] line)
		{
		}
		/// <summary>
		/// Uses the same filter as the X grid, but takes each tick's X point as a distance up from
		/// rect.Bottom for a horizontal line across rect.
		/// </summary>
		internal override void Draw(CTrendGraphics pdc, CRectEx rect, CScaleRange range, CScaleProjection pProjection)
		{
			if (m_pTicksArray == null)
				return;
			foreach (CTicksArray tick in m_pTicksArray)
			{
				if (tick.GetTickID() >= GetStep())
				{
					int y = tick.GetPoint().X;
					pdc.DrawLine(m_LineStyle.GetPen(), rect.Left, rect.Bottom - y, rect.Right, rect.Bottom - y);
				}
			}
		}
	}
}
