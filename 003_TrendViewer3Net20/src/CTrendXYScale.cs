/*
 * Holds at most one scale between Activate and Deactivate, along with the position that scale
 * reported when it was activated; Deactivate clears only the scale, so GetOriginPosition keeps
 * returning the last recorded position.
 */
using System.Windows.Forms;

namespace TrendViewer3.Net20
{
	internal class CTrendXYScale
	{
		private CTrendScale m_pScale;
		private CScalePosition m_Position = new CScalePosition();

		internal CTrendXYScale()
		{
			m_pScale = null;
		}

		internal void Dispose()
		{
		}

		internal void Activate(CTrendScale pScale)
		{
			m_pScale = pScale;
			m_Position = pScale.GetPosition();
		}

		internal void Deactivate()
		{
			m_pScale = null;
		}

		internal bool IsActive()
        {
            return (!(m_pScale == null));
        }

		internal bool IsActiveScale(CTrendScale pScale)
        {
            return (m_pScale == pScale);
        }

		internal CTrendScale GetScale()
		{
			return m_pScale;
		}

		internal CScalePosition GetOriginPosition()
		{
			return m_Position;
		}
	}
}
