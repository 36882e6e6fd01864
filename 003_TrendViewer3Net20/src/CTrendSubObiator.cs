/*
 * Gives a trend sub-object an optional link to a CTrendObiator colleague and forwards each change
 * notification to it. The colleague is set by the constructor, by Register(CTrendObiator), or
 * copied from another sub-object by Register(CTrendSubObiator). Every forwarding method first
 * checks that the link is set, so notifications from a detached object are silently dropped rather
 * than failing. The explicit ITrendSubObiator members route interface callers to the same internal
 * methods.
 */
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;

using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
	public class CTrendSubObiator : ITrendSubObiator
	{
		//6.2.5.4 Extended Operations
		protected internal void Register( CTrendSubObiator pSubObiator )
		{
			(pSubObiator).m_pColleague = m_pColleague;
		}

		/// <summary>
		/// Stays null until a constructor or Register supplies a colleague; all forwarding methods
		/// depend on this being checked first.
		/// </summary>
		CTrendObiator m_pColleague = null;

		//6.2.5.2 Extended Construction
		internal CTrendSubObiator ( )
		{
			// An object built this way ignores all notifications until Register links it to a
			// colleague.
			m_pColleague = null;
		}

		internal CTrendSubObiator ( CTrendObiator pColleague )
		{
			m_pColleague = pColleague;
		}

		//6.2.5.4 Extended Operations
		internal void Register ( CTrendObiator pColleague )
		{
			m_pColleague = pColleague;
		}

		// -----------------------------------------------------------------
		// method: Update
		// -----------------------------------------------------------------
		internal void Update ( int eventId )
		{
			// object.ReferenceEquals compares references directly, so any equality operator
			// defined on CTrendObiator cannot affect the null check.
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.Update(eventId);
		}

		// -----------------------------------------------------------------
		// method: ScaleChanged
		// -----------------------------------------------------------------
		internal void ScaleChanged ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.ScaleChanged();
		}

		// -----------------------------------------------------------------
		// method: CurveChanged
		// -----------------------------------------------------------------
		internal void CurveChanged ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.CurveChanged();
		}

		// -----------------------------------------------------------------
		// method: SetCurveValue
		// -----------------------------------------------------------------
		internal void SetCurveValue ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.SetCurveValue();
		}

		// -----------------------------------------------------------------
		// method: ScalePosChanged
		// -----------------------------------------------------------------
		internal void ScalePosChanged ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.ScalePosChanged();
		}

		// -----------------------------------------------------------------
		// method: ScCurRangeChanged
		// -----------------------------------------------------------------
		internal void ScCurRangeChanged ( CVariantValueRange range )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.ScCurRangeChanged(range);
		}

		// -----------------------------------------------------------------
		// method: CurveAuxChanged
		// -----------------------------------------------------------------
		internal void CurveAuxChanged ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.CurveAuxChanged();
		}

		// -----------------------------------------------------------------
		// method: Refresh
		// -----------------------------------------------------------------
		internal void Refresh ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.Refresh();
		}

		// -----------------------------------------------------------------
		// method: MoveScale
		// -----------------------------------------------------------------
		internal void MoveScale ( CEventData eventData )
		{
			// Move requests use the colleague's Update overload that takes event data, not a
			// dedicated move method; the data object passes through unchanged.
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.Update(eventData);
		}

		// -----------------------------------------------------------------
		// method: ScVisibilityChanged
		// -----------------------------------------------------------------
		internal void ScVisibilityChanged ( )
		{
			if ( !object.ReferenceEquals(m_pColleague, null ) )
				m_pColleague.ScVisibilityChanged();
		}

		/// <summary>
		/// Explicit interface members are only reachable through an ITrendSubObiator reference and
		/// delegate to the internal versions.
		/// </summary>
		void ITrendSubObiator.Refresh ( )
		{
			Refresh();
		}

		void ITrendSubObiator.Update ( CTrendObiator.eEventId eventId )
		{
			// The enum is cast to int so interface callers and internal callers share one
			// forwarding path.
			Update((int)eventId);
		}

		void ITrendSubObiator.Register ( CTrendObiator pColleague )
		{
			Register(pColleague);
		}

	}

}
