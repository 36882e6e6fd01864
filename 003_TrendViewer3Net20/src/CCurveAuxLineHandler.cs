/*
 * Lets the user drag one auxiliary line of a trend curve with the mouse. Attach binds the handler
 * to a curve and a line id and registers the release key with the mouse handler. It refuses while
 * another curve is still held. Each Move places that line at the pointer. Detach releases the
 * line, tells the curve its auxiliary lines changed and then clears the handler through the base
 * Detach.
 */
using LANTAVIA.Libraries.TrendLib;
namespace TrendViewer3.Net20
{
    using System.Drawing;

    internal class CCurveAuxLineHandler : CCurveHandler
    {
        /// <summary>
        /// Id of the auxiliary line being dragged, as passed to Attach; every Move repositions this
        /// same line.
        /// </summary>
        private int m_CurLine = 0;

        internal CCurveAuxLineHandler()
        {
            m_CurLine = 0;
        }

        internal void Dispose()
        {
            Detach();
        }

        internal override bool Attach(Point point, CTrendCurve pCurve, int lineId, uint releaseKey)
        {
            if (m_pCurve != null)
            {
                return (false);
            }

            m_pCurve = pCurve;
            m_CurLine = lineId;
            CCurveAuxLine pAuxLine = m_pCurve.GetAuxLine();
            pAuxLine.Attach(lineId);

            m_MouseHandler.SetRelease(releaseKey);

            return (true);
        }

        internal override bool Detach(uint keyState, Point point)
        {
            CCurveAuxLine pAuxLine = m_pCurve.GetAuxLine();
            pAuxLine.Detach();
            m_pCurve.CurveAuxChanged();

            Detach();

            return (true);
        }

        internal override bool Move(uint keyState, Point point, LANTAVIA.Libraries.TrendLib.CRectEx rect)
        {
            if (m_pCurve == null)
            {
                return (false);
            }

            m_pCurve.SetAuxLine(m_CurLine, point);

            return (true);
        }
    }
}
