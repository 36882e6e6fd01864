/*
 * Drives a legend's ruler or crosshair while the mouse drags it. Attach stores the legend view,
 * and each Move does four things: it picks the cursor, records whether the pointer has left the
 * trend area, pushes the position to the legend and fires a crosshair or ruler change. Detach
 * sends one last ruler notification before dropping the legend. Attach must run before Move or
 * Detach, because both use m_pLegend without a null check.
 */
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
	internal class CLegendHandler : CInteractionHandler
	{
		/// <summary>
		/// Set by each Move and read by Detach, so the last pointer position decides whether the
		/// ruler is cleared when it is released.
		/// </summary>
		bool m_bOutsideTrend;
        CTrendObiator m_pObiator;
		
		protected internal CLegendView m_pLegend;
		/// <summary>
		/// Clears only the legend reference; the Detach overload that takes a key state also
		/// notifies the legend and clears the obiator.
		/// </summary>
		void Detach()
		{
			m_pLegend = null;
		}

		// Construction/Destruction

		internal CLegendHandler()
		{
			m_pLegend = null;
			m_pObiator = null;
			m_bOutsideTrend = false;
		}
		internal void Dispose()
		{
		}

		
		internal override bool IsAttached()
		{
			return m_pLegend != null;
		}

		internal override bool Detach(uint keyState, Point point) 
		{
			// notify the Ruler of its new position (which is empty)
			// since it doesn't happen automatically on mouse leave position changes....
			CTrendObiatorData TOD = new CTrendObiatorData(m_pObiator, CTrendObiator.eEventId.rulerPosChanged);

			// The event data is built before the references are nulled because it carries
			// m_pObiator.
			if (m_bOutsideTrend)
			{
				// This is the same (-1,-1) position that Move sends when the pointer is outside,
				// so a ruler released outside the trend ends with no position.
				Point empty = new Point(-1, -1);
				m_pLegend.SetPosition(empty);
			}
			m_pLegend.RulerPosChanged(TOD);

			this.m_pLegend = null;
			m_pObiator = null;
			return false;
		}


		internal override bool Move(uint keyState, Point point, CRectEx rect)
		{			
			Point Pt = point;
			
			enumRulerStyle t = m_pLegend.GetViewType();
			if (t == enumRulerStyle.rsVerticalRuler)
			{
				if (m_pLegend.GetRotated())
					m_CurCursor = enumMouseCursor.mcRulerHoriz;
				else
					m_CurCursor = enumMouseCursor.mcRulerVert;

				// The pointer counts as outside once it is more than one pixel beyond the rect
				// along the axis the ruler moves on; with Left 10 and Right 200, X 9 is inside and
				// X 8 is outside.
				m_bOutsideTrend = !(point.X >= rect.Left - 1 && point.X <= rect.Right + 1);
			}
			else if (t == enumRulerStyle.rsHorizontalRuler)
			{
				if (m_pLegend.GetRotated())
					m_CurCursor = enumMouseCursor.mcRulerVert;
				else
					m_CurCursor = enumMouseCursor.mcRulerHoriz;

				m_bOutsideTrend = !(point.Y >= rect.Top - 1 && point.Y <= rect.Bottom + 1);
			}

			// For a view type other than the two rulers, neither the cursor nor m_bOutsideTrend is
			// changed above, so the previous outside state still applies.
			if (m_bOutsideTrend)
			{
				Pt.X = -1; Pt.Y = -1;
			}

			m_pLegend.SetPosition(Pt, -1);

			int type = m_pLegend.GetType();
			
			// GetType returns an int that is compared with the crosshair enum value; every other
			// legend type is treated as a ruler.
			if (type == (short)CLegendView.lvType.lvCrosshair)
			{
				CTrendObiatorData TOD = new 
					CTrendObiatorData(m_pObiator, CTrendObiator.eEventId.crosshairPosChanged);
				m_pLegend.CrosshairPosChanged(TOD); 
			}
			else
			{
				CTrendObiatorData TOD = new CTrendObiatorData(m_pObiator, 
					CTrendObiator.eEventId.rulerPosChanged);
				m_pLegend.RulerPosChanged(TOD);
			}

			return true; 
		}

		internal virtual bool Attach(Point point, CLegendView pLegend, bool useRelease)
		{
			// When useRelease is set, the default release key is converted to the uint key;
			// otherwise 0 is passed.
			return Attach(point, pLegend, 
				(uint)(useRelease ? (int)GetDefReleaseKey() : 0));
		}

		internal virtual bool Attach(Point point, CTrendCurve pCurve, bool releaseKey)
		{
			return Attach(point, pCurve.GetRuler(), releaseKey);
		}

		public bool Attach(Point point, CLegendView pLegend, uint releaseKey)
		{
			m_pLegend = pLegend;
			// AttachViewType runs on every attach, before any Move reads GetViewType.
			m_pLegend.AttachViewType();
			return false;

		}
	}
}
