/*
 * Keeps up to two horizontal and two vertical auxiliary lines for a curve. Slots 0 and 1 hold Y
 * values and slots 2 and 3 hold X values. Bits 0 to 3 of a bitmask hold each slot's visibility,
 * and bit 4 marks values changed since the last draw. Draw reorders each pair by value when bit 4
 * is set, projects the values to pixels, and paints only the horizontal pair, each with a row of
 * symbols beside it. HitTest reads the pixel positions stored by the last Draw, so it should
 * follow a Draw.
 */
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TrendViewer3.Net20
{
	internal class CCurveAuxLine
	{
		internal enum eAuxLine
		{
			alHorizontal,
			alVertical
		}

		private enum eLineType
		{
			ltHorizUp,
			ltHorizDown,
			ltVertLeft,
			ltVertRight,
			ltChanged
		}

		private CVariantValue<double>[] m_Value = new CVariantValue<double>[4];
		private int[] m_Position = new int[4];
		private int m_Selected = -1;
		private LANTAVIA.Libraries.CBitmask m_State = new LANTAVIA.Libraries.CBitmask();
		private CLineStyle m_LineStyle = new CLineStyle();
		internal CCurveAuxLine()
		{
			m_LineStyle.SetStyle(DashStyle.Dash);
			m_Selected = -1;
			for (int i = 0; i < 4; i++)
			{
				m_Value[i] = new CVariantValue<double>(0.0);
				m_Position[i] = -1;
			}
		}
		internal void Dispose()
		{
		}

		/// <summary>
		/// Puts the smaller value of the pair index, index+1 first and swaps the visibility bits
		/// with it, so each flag stays with its value; for example, values 5 and 3 become 3 and 5.
		/// </summary>
		private void Swap(int index)
		{
			CVariantValue<double> temp = new CVariantValue<double>(0.0);
			if (m_Value[index] > m_Value[index + 1])
			{
				temp = m_Value[index];
				m_Value[index] = m_Value[index + 1];
				m_Value[index + 1] = temp;
				bool visible = GetVisible(index);
				SetVisible(index, GetVisible(index + 1));
				SetVisible(index + 1, visible);
			}
		}
		/// <summary>
		/// Projects (slot 2+i, slot i) as an X,Y pair, stores pixel Y in slot i and pixel X in slot
		/// 2+i, then clears the changed bit.
		/// </summary>
		private void CalcPosition(CCurveProjection pProjection)
		{
			for (int i = 0; i <= 1; i++)
			{
				Point point = pProjection.ValueToPixel(m_Value[2 + i], m_Value[i]);
				m_Position[i] = point.Y;
				m_Position[2 + i] = point.X;
			}
			m_State.Reset(4);
		}
		private bool IsHorizontal(int index)
		{
			return (index >= 0) & (index <= 1);
		}
		private bool IsValid(int index)
		{
			return (index >= 0) & (index <= 3);
		}
		private int GetPixelExtent()
		{
			return 2;
		}
		internal CVariantValue<double> GetValue(int index)
		{
			if (!IsValid(index))
				return new CVariantValue<double>(TypeCode.Empty);
			return m_Value[index];
		}
		internal void SetValue(int index, CVariantValue<double> value)
		{
			if (!IsValid(index))
				return;
			m_Value[index] = value;
			// Marks the values as changed so the next Draw reorders the pairs.
			m_State.Set(4);
		}
		internal void SetValue(int index, CVariantValue<double> xValue, CVariantValue<double> yValue)
		{
			// Slots 0 and 1 take the Y value; slots 2 and 3 take the X value.
			SetValue(index, IsHorizontal(index) ? yValue : xValue);
		}
		internal bool GetVisible(int index)
		{
			return m_State.IsSet(index);
		}
		internal void SetVisible(int index, bool visible)
		{
			m_State.Set(index, visible);
		}
		internal CVariantValue<double> GetHorizValue(int index)
		{
			return GetValue(index);
		}
		internal void SetHorizValue(int index, CVariantValue<double> value)
		{
			SetValue(index, value);
		}
		internal CVariantValue<double> GetVertValue(int index)
		{
			return GetValue(2 + index);
		}
		internal void SetVertValue(int index, CVariantValue<double> value)
		{
			SetValue(2 + index, value);
		}
		internal CLineStyle GetLineStyle()
		{
			return m_LineStyle;
		}
		internal void SetLine(DashStyle lineStyle, short lineWidth, Color lineColor)
		{
			m_LineStyle.SetLine(lineStyle, lineWidth, lineColor);
		}
		internal void Draw(CTrendGraphics pdc, CRectEx rect, CCurveProjection pProjection, CCurveSymbol symbol)
		{
			if (m_State.IsSet(4))
			{
				Swap(0);
				Swap(2);
			}
			CalcPosition(pProjection);
			Point[] imagePoints = new Point[2];
			imagePoints[0].X = rect.Left + 1;
			imagePoints[1].X = rect.Right - 1;
			int iSepar = 30;

			for (int i = 0; i <= 1; i++)
			{
				if (GetVisible(i))
				{
					imagePoints[0].Y = imagePoints[1].Y = (int)m_Position[i];
					// The line itself is drawn only when its left end lies inside rect; the
					// symbols below are drawn either way.
					if (rect.PtInRect(imagePoints[0]))
					{
						pdc.DrawLine(m_LineStyle.GetPen(),
							imagePoints[0], imagePoints[1]);
					}

					CLineStyle ls = new CLineStyle();
					ls.SetColor(m_LineStyle.GetColor());
					ls.SetStyle(DashStyle.Solid);
					ls.SetWidth(1);
					int dx = 0;
					// Offsets the symbol row by half the symbol width, negative for slot 0 and
					// positive for slot 1; Math.Round rounds halves to even, so width 9 gives 4.5
					// and a dx of -4.
					if (i == 0)
						dx = -(int)Math.Round((double)symbol.GetSize().Width / 2);
					else
						dx = (int)Math.Round((double)symbol.GetSize().Width / 2);

					// Draws one symbol every 30 pixels; for Left 0 and Right 100 the x values are
					// 1, 31, 61 and 91.
					for (int x = imagePoints[0].X; x <= imagePoints[1].X; x += iSepar)
					{
						Point ptAux = new Point(x, imagePoints[0].Y + dx);
						symbol.DrawSymbol(pdc, ls, ptAux, 12, false);
					}
				}
			}
		}

		/// <summary>
		/// Returns the first slot whose stored pixel position lies within 2 pixels of point,
		/// checking the Y of the horizontal slots before the X of the vertical ones, regardless of
		/// visibility; returns -1 when none matches.
		/// </summary>
		internal int HitTest(Point point)
		{
			int y = GetPixelExtent();
			for (int i = 0; i <= 1; i++)
			{
				if ((point.Y >= m_Position[i] - y) &
				(point.Y <= m_Position[i] + y))
					return i;
			}
			for (int i = 2; i <= 3; i++)
			{
				if ((point.X >= m_Position[i] - y) &
				(point.X <= m_Position[i] + y))
					return i;
			}
			return -1;
		}
		internal void Attach(int id)
		{
			m_Selected = id;
		}
		internal void Detach()
		{
			m_Selected = -1;
		}
	}
}
