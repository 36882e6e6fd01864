/*
 * Base for interaction handlers bound to one trend curve. It keeps the attached curve in m_pCurve,
 * and before each cursor move it pulls a point lying outside the curve's region back into that
 * region. Derived classes implement the Attach overload that takes a release key.
 */
using TrendViewer3.Net20;
using System.Drawing;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CCurveHandler</summary>
    internal abstract class CCurveHandler : CInteractionHandler
    {
        #region Destructor
        internal void Dispose()
        {
        }
        #endregion

        #region Virtual
        internal abstract bool Attach(Point point, CTrendCurve pCurve, int data, uint releaseKey);
        #endregion Virtual

        internal bool Attach(Point point, CTrendCurve pCurve, int data, bool useRelease)
        {
            // useRelease true passes the key from GetDefReleaseKey; false passes 0.
            return Attach(point, pCurve, data, (uint)((useRelease) ? GetDefReleaseKey() : 0));
        }

        internal override void CaptureCursorPreMove(ref Point point)
        {
            if (m_pCurve == null)
                return;

            CCurveRegion oRegion = m_pCurve.GetRegion();
            // A point already inside the region is left unchanged; only outside points go through
            // CCurveRegion.Capture.
            if (oRegion.PtInRect (point))
                return;

            point = oRegion.Capture (point);
        }

        internal override bool IsAttached()
        {
            return m_pCurve != null;
        }

        protected internal void Detach()
        {
            m_pCurve = null;
        }

        internal CCurveHandler()
        {
            m_pCurve = null;
        }

        #region Private Attributes
        protected internal CTrendCurve m_pCurve;
        #endregion Private Attributes
    }
}
