/*
 * Gives trend objects a set of notifiers that each turn a named change into an Update call on the
 * base class. Fixed changes pass their eEventId cast to int, while range, position, move and
 * tick-text changes forward the CEventData the caller built. The class id goes to the base
 * constructor, and a short instance id defaults to 0. Empty virtual hooks let subclasses react to
 * scale and range changes.
 */
using LANTAVIA.Libraries;

namespace TrendViewer3.Net20
{

    public class CTrendObiator : CObsleague
    {
        /// <summary>
        /// cidUnknown is -1, and the rest count up from 0, so cidButton is 5.
        /// </summary>
        internal enum eClassId
        {
            cidUnknown = -1,
            cidGeneral,
            cidCurve
            ,
            cidScale,
            cidLegend,
            cidCrosshair,
            cidButton
        }
        /// <summary>
        /// The numeric value is what observers receive from Update, so the order sets the numbers:
        /// evtInvalid is 0, and for example refresh is 14. Inserting a member renumbers every
        /// member after it.
        /// </summary>
        public enum eEventId
        {
            evtInvalid = 0,
            xScaleChanged,
            yScaleChanged,
            curveChanged,
            rulerPosChanged,
            crosshairPosChanged,
            xScalePosChanged,
            yScalePosChanged,
            xScActualRangeChanged,
            xScActualRangeChanging,
            yScActualRangeChanged,
            yScActualRangeChanging,
            curveMoved,
            curveAuxChanged,
            refresh,
            curveScaleChanged,
            curveXScaleChanged,
            curveYScaleChanged,
            prioCurveChanged,
            curveTypeChanged,
            moveScale,
            scVisibility,
            scaleSharedX,
            prioScaleChanged,
            dataChanged,
            dataSyncChanged,
            curveButtonClick,
            fmButtonClick,
            scaleButtonClick,
            setCurveValue,
            scaleTypeChanged,
            preDrawCurve,
            postDrawCurve,
            scTimeZoneChanged,
            scaleDrawTickText,
            scaleMerge
        }
        /// <summary>
        /// The instance id is 0 unless it is passed to the constructor or set later.
        /// </summary>
        private short m_InstId;

        protected internal void XScaleChanged()
        {
            Update((int)eEventId.xScaleChanged);
        }

        protected internal void YScaleChanged()
        {
            Update((int)eEventId.yScaleChanged);
        }

        protected internal void XScalePosChanged()
        {
            Update((int)eEventId.xScalePosChanged);
        }

        protected internal void YScalePosChanged()
        {
            Update((int)eEventId.yScalePosChanged);
        }

        protected internal void XScCurRangeChange(CEventData x)
        {
            // The caller's event data is forwarded unchanged, so its event id is set by the caller
            // and not fixed here.
            Update(x);
        }

        protected internal void YScCurRangeChange(CEventData x)
        {
            Update(x);
        }

        internal CTrendObiator(int classId) : base(classId)
        {

            m_InstId = 0;
        }

        internal CTrendObiator(int classId, short instId) : base(classId)
        {
            m_InstId = instId;
        }
        internal void SetInstId(short id)
        {
            m_InstId = id;
        }
        internal short GetInstId()
        {
            return m_InstId;
        }
        internal void CurveChanged()
        {
            Update((int)eEventId.curveChanged);
        }
        /// <summary>
        /// CLegendView.SetLastPos sends data that carries rulerPosChanged; the crosshair uses
        /// CrosshairPosChanged with crosshairPosChanged.
        /// </summary>
        internal void RulerPosChanged(CEventData x)
        {
            Update(x);
        }

        internal void CrosshairPosChanged(CEventData x)
        {
            Update(x);
        }
        internal void CurveMoved(CEventData x)
        {
            Update(x);
        }
        internal void SetCurveValue()
        {
            Update((int)eEventId.setCurveValue);
        }

        internal void CurveAuxChanged()
        {
            Update((int)eEventId.curveAuxChanged);
        }

        internal void Refresh()
        {
            // The legend setters and SetPosition use this to ask observers to redraw.
            Update((int)eEventId.refresh);
        }
        internal void CurveScaleChanged()
        {
            Update((int)eEventId.curveScaleChanged);
        }
        internal void CurveXScaleChanged()
        {
            Update((int)eEventId.curveXScaleChanged);
        }
        internal void CurveYScaleChanged()
        {
            Update((int)eEventId.curveYScaleChanged);
        }
        internal void PriorityCurveChanged()
        {
            Update((int)eEventId.prioCurveChanged);
        }
        internal void CurveTypeChanged()
        {
            Update((int)eEventId.curveTypeChanged);
        }
        internal void PreDrawCurve()
        {
            Update((int)eEventId.preDrawCurve);
        }
        internal void PostDrawCurve()
        {
            Update((int)eEventId.postDrawCurve);
        }
        internal void DataSyncChanged()
        {
            Update((int)eEventId.dataSyncChanged);
        }
        internal void DataChanged()
        {
            Update((int)eEventId.dataChanged);
        }
        internal void CurveButtonClick()
        {
            Update((int)eEventId.curveButtonClick);
        }

        internal void FMButtonClick()
        {
            Update((int)eEventId.fmButtonClick);
        }
        internal void ScaleButtonClick()
        {
            Update((int)eEventId.scaleButtonClick);
        }
        internal void MoveScale(CEventData x)
        {
            // Like the other notifiers that take CEventData, this forwards the caller's data as
            // is.
            Update(x);
        }
        internal void ScVisibilityChanged()
        {
            Update((int)eEventId.scVisibility);
        }
        internal void ScaleShareChanged()
        {
            Update((int)eEventId.scaleSharedX);
        }
        internal void PriorityScaleChanged()
        {
            Update((int)eEventId.prioScaleChanged);
        }
        internal void ScaleTypeChanged()
        {
            Update((int)eEventId.scaleTypeChanged);
        }
        internal void ScaleDrawTickText(CEventData x)
        {
            Update(x);
        }
        internal void ScaleMerge()
        {
            Update((int)eEventId.scaleMerge);
        }
        /// <summary>
        /// These hooks do nothing in the base; subclasses override them to react to scale and range
        /// changes.
        /// </summary>
        internal virtual void ScaleChanged()
        {
        }
        internal virtual void ScCurRangeChanged(LANTAVIA.Libraries.TrendLib.CVariantValueRange range)
        {
        }
        internal virtual void ScCurRangeChanging(LANTAVIA.Libraries.TrendLib.CVariantValueRange range)
        {
        }
        internal virtual void ScalePosChanged()
        {
        }
    }
}
