/*
 * Provides the shared base for legend views such as rulers and the crosshair: a position in
 * pixels, a line style, enable, visible and rotation flags, and an optional legend window made by
 * the subclass. Create with the scale and curve lists must run first; until then SetXValues and
 * SetYValues return false and there is no window to show values in. The position can be set as a
 * pixel through SetPosition, which drops any pinned scale value, or pinned to a scale value held
 * in m_LastPos, which SetLastPos turns back into a pixel before raising a ruler or crosshair
 * position event. Setters report changes to observers through Refresh.
 */
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;
using System.Drawing;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    public abstract class CLegendView : CTrendObiator
    {
        /// <summary>
        /// These are bit indices into m_State. Create sets enabled, visible and autopage.
        /// </summary>
        private enum lvState
        {
            lvsEnabled = 0,
            lvsVisible,
            lvsInterpolate,
            lvsCustomStyle,
            lvsAutoPage
        }
        /// <summary>
        /// These are the values GetType returns, cast to short.
        /// </summary>
        internal enum lvType
        {
            lvNoLegend,
            lvRuler,
            lvDiffRuler,
            lvCrosshair
        }
        /// <summary>
        /// This is a bit index into m_RtState, kept apart from the lvState bits.
        /// </summary>
        private enum rtState
        {
            rtsRotated = 0
        }
        internal const int MAX_XLEGEND = 2;
        internal const int MAX_YLEGEND = 10;
        /// <summary>
        /// Create gives the line style this width.
        /// </summary>
        internal const int LINE_WIDTH = 2;
        private CBitmask m_State = new CBitmask();
        private CBitmask m_RtState = new CBitmask();
        private CTrendScaleList m_pScaleList;
        private CTrendCurveList m_pCurveList;
        protected internal CLegendWindow m_pLegendWnd;
        protected internal CLineStyle m_LineStyle = new CLineStyle();
        /// <summary>
        /// (-1,-1) means no position; -1 in one coordinate means the legend is outside that axis's
        /// view.
        /// </summary>
        protected internal System.Drawing.Point m_Center = new System.Drawing.Point();
        /// <summary>
        /// This is the scale value the legend is pinned to; null or empty means the position comes
        /// from m_Center alone.
        /// </summary>
        protected LANTAVIA.Libraries.Core.Generic.CVariantValue<double> m_LastPos;
        protected CTrendScale m_pRefScale;
        /// <summary>
        /// This holds the curve count taken at Create; Dispose resets it to 0.
        /// </summary>
        protected internal int m_RgCurve;


        protected internal abstract CLegendWindow CreateLegendWnd();

        protected internal abstract bool UpdateValues();

        internal abstract short GetType();

        internal abstract void Draw(CTrendGraphics pdc, CRectEx rect, CRectEx trendRect);

        protected internal bool IsActive()
        {
            // Both flags must be set; IsActive gates Update and HitTest.
            return GetEnabled() & GetVisible();
        }
        protected internal bool IsInView(Point center)
        {
            // Only the exact point (-1,-1) counts as out of view; for example, (-1,5) is still in
            // view here. The per-axis checks below test each coordinate on its own.
            return center == new Point(-1, -1) ? false : true;
        }

        protected internal bool IsInXView(Point center)
        {
            return center.X == -1 ? false : true;
        }

        protected internal bool IsInYView(Point center)
        {
            return center.Y == -1 ? false : true;
        }

        protected internal void SetLegXValue(int id, LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value)
        {

            // Without a legend window the value is dropped without an error; the same holds for
            // the Y and S setters.
            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.SetLegXValue(id, value);
            }

        }

        protected internal void SetLegYValue(int id, LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value)
        {
            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.SetLegYValue(id, value);
            }
        }

        protected internal void SetLegSValue(int id, LANTAVIA.Libraries.Core.Generic.CVariantValue<int> value)
        {
            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.SetLegSValue(id, value);
            }
        }

        protected internal LANTAVIA.Libraries.Core.Generic.CVariantValue<double> GetLegXValue(int id)
        {
            // Without a window the value reads as 0.
            if (m_pLegendWnd != null)
            {
                return m_pLegendWnd.GetLegXValue(id);
            }
            double x = 0;
            return new CVariantValue<double>(x);
        }

        protected internal LANTAVIA.Libraries.Core.Generic.CVariantValue<double> GetLegYValue(int id)
        {
            if (m_pLegendWnd != null)
            {
                return m_pLegendWnd.GetLegYValue(id);
            }
            double x = 0;
            return new CVariantValue<double>(x);
        }

        /// <summary>
        /// Fills pValues with the value of each active X scale at point.x. Returns false before
        /// Create (no scale list), for null pValues, or when point.X is -1.
        /// </summary>
        protected internal bool SetXValues(Point point, CLegendValues pValues)
        {
            double x = 0;
            CVariantValue<double> value = new CVariantValue<double>(x);
            CTrendScale pScale;
            int i;
            if (m_pScaleList == null)
            {
                return false;
            }
            if ((pValues == null) || !IsInXView(point))
            {
                return false;
            }
            if (m_pLegendWnd != null)
            {
                // The window recomputes its X legend size before the values are filled in.
                m_pLegendWnd.CalcXScLegendSize();
            }
            for (i = 0; i < m_pScaleList.GetXScaleCount(); i++)
            {
                pScale = m_pScaleList.GetXScale(i);
                // Inactive scales are skipped and their slots in pValues are left unchanged; the
                // slot number is the scale's index in the list, not a count of active scales.
                if (pScale.IsActive())
                {
                    pScale.CalcScaleValue(point, ref value);
                    pValues.SetLegXValue(i, value);
                }
            }
            return true;
        }

        /// <summary>
        /// This mirrors SetXValues for the Y scales and point.Y.
        /// </summary>
        protected internal bool SetYValues(Point point, CLegendValues pValues)
        {
            double x = 0;
            CVariantValue<double> value = new CVariantValue<double>(x);

            CTrendScale pScale;
            int i;
            if (m_pScaleList == null)
            {
                return false;
            }
            if ((pValues == null) || !IsInYView(point))
            {
                return false;
            }
            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.CalcYScLegendSize();
            }
            for (i = 0; i < m_pScaleList.GetYScaleCount(); i++)
            {
                pScale = m_pScaleList.GetYScale(i);
                if (pScale.IsActive())
                {
                    pScale.CalcScaleValue(point, ref value);
                    pValues.SetLegYValue(i, value);
                }
            }
            return true;
        }

        internal CLegendView(int classId) : base(classId)
        {
            m_pScaleList = null;
            m_pCurveList = null;
            m_pLegendWnd = null;
            m_Center = new Point(-1, -1);
            m_RgCurve = 0;
            m_pRefScale = null;
            // m_LastPos starts Empty-typed, so GetLayoutValue uses the pixel position until a
            // value is pinned.
            m_LastPos = new LANTAVIA.Libraries.Core.Generic.CVariantValue<double>((object)System.TypeCode.Empty);

        }

        /// <summary>
        /// Hides the window before dropping the reference to it, so no orphan legend stays on
        /// screen.
        /// </summary>
        internal void Dispose()
        {
            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.Hide();
            }
            m_RgCurve = 0;
            m_pLegendWnd = null;
        }

        internal CTrendCurve CurvesHitTest(Point point, CVariantValue<double> xTolorance, double yTolerance)
        {
            return new CTrendCurve(TrendViewer.tvGraphicMode.gGDI);
        }

        /// <summary>
        /// Without a window nothing happens; an inactive view hides its window. Otherwise the
        /// window is shown and its values are pushed only when UpdateValues reports a change.
        /// </summary>
        internal void Update()
        {
            if (m_pLegendWnd == null)
            {
                return;
            }
            if (!IsActive())
            {
                m_pLegendWnd.Hide();
                return;
            }
            m_pLegendWnd.Show(true);
            if (UpdateValues())
            {
                m_pLegendWnd.Update();
            }
        }

        internal bool GetEnabled()
        {
            return (this.m_State.IsSet((int)lvState.lvsEnabled));
        }

        internal void SetEnabled(bool enable)
        {
            // Each flag setter raises Refresh so observers redraw; SetRotated does not.
            this.m_State.Set((int)lvState.lvsEnabled, enable);
            Refresh();
        }

        internal bool GetVisible()
        {
            return (this.m_State.IsSet((int)lvState.lvsVisible));
        }

        internal void SetVisible(bool visible)
        {
            this.m_State.Set((int)lvState.lvsVisible, visible);
            // The legend window's visibility follows the flag.
            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.Show(visible);
            }
            Refresh();
        }

        internal bool GetCustomStyle()
        {
            return (this.m_State.IsSet((int)lvState.lvsCustomStyle));
        }

        internal void SetCustomStyle(bool enable)
        {
            this.m_State.Set((int)lvState.lvsCustomStyle, enable);
            Refresh();
        }


        internal bool GetRotated()
        {
            return (this.m_RtState.IsSet((int)rtState.rtsRotated));
        }

        internal void SetRotated(bool rotated)
        {
            this.m_RtState.Set((int)rtState.rtsRotated, rotated);
        }

        internal CTrendScale GetRefScale()
        {
            return this.m_pRefScale;
        }

        internal void SetRefScale(CTrendScale pScale)
        {
            this.m_pRefScale = pScale;
        }

        internal bool IsRefScale(CTrendScale pScale)
        {
            // This is a reference comparison; with no reference scale set, passing null returns
            // true.
            return ((object)this.m_pRefScale == (object)pScale);
        }

        /// <summary>
        /// Pins the legend to the value it shows on pScale and moves the pixel position onto that
        /// value along the scale's axis. It is skipped when there is no scale or when either center
        /// coordinate is negative.
        /// </summary>
        internal void SetLastPos(CTrendScale pScale)
        {
            CTrendObiatorData pSubject;
            if ((pScale == null) || (m_Center.X < 0) || (m_Center.Y < 0))
            {
                return;
            }
            // The value is read (pinned, or computed from the pixel) and written back so that
            // m_Center snaps to the pixel the scale gives for it.
            m_LastPos = GetLayoutValue(pScale);
            SetLayoutValue(pScale, m_LastPos);
            // The event type follows the view type: the crosshair raises crosshairPosChanged, and
            // every other view raises rulerPosChanged.
            if (this.GetType() == (int)lvType.lvCrosshair)
            {
                pSubject = new CTrendObiatorData(null, eEventId.crosshairPosChanged);
                CrosshairPosChanged(pSubject);
            }
            else
            {
                pSubject = new CTrendObiatorData(null, eEventId.rulerPosChanged);
                RulerPosChanged(pSubject);
            }

        }

        // the value where the legend stands on the scale: the value it was set to, else the one under its position
        internal CVariantValue<double> GetLayoutValue(CTrendScale pScale)
        {
            if (m_LastPos != null && !m_LastPos.IsEmpty)
            {
                return m_LastPos;
            }
            // A horizontal scale reads X and a vertical one reads Y; for example, with center
            // (120,-1) on a horizontal scale, along is 120.
            int along = pScale.GetPosition().IsHorizontal() ? m_Center.X : m_Center.Y;
            if (along < 0 || pScale.GetCurveRect().IsEmpty)
            {
                // Null means the value cannot be placed; SetLayoutValue then ignores it.
                return null;
            }
            CVariantValue<double> value = new CVariantValue<double>(0.0);
            pScale.CalcScaleValue(m_Center, ref value);
            return value;
        }

        // the scale gives the coordinate along it, the other one stays
        internal void SetLayoutValue(CTrendScale pScale, CVariantValue<double> value)
        {
            if (value == null)
            {
                return;
            }
            // The point starts from m_Center so the coordinate the scale does not set keeps its
            // current value; only the coordinate along the scale is copied back.
            Point point = m_Center;
            pScale.CalcScalePoint(value, ref point);
            if (pScale.GetPosition().IsHorizontal()) m_Center.X = point.X; else m_Center.Y = point.Y;
        }

        internal CLineStyle GetLineStyle()
        {
            return (this.m_LineStyle);
        }

        internal bool GetPosition(ref int pX, ref int pY)
        {

            // This goes through the virtual GetPosition with index 0 and always reports true.
            Point point = GetPosition(0);
            pX = point.X;
            pY = point.Y;

            return (true);
        }

        internal bool SetPosition(int x, int y)
        {
            SetPosition(new Point(x, y), 0);
            return (true);
        }

        internal int DataExchange(CSubject pSubject, CEventData eventId)
        {
            int evtId = (int)eventId.EventId;

            return (0);

        }


        internal virtual bool Create()
        {
            // The view registers itself with its line style, then gets the default width and its
            // enabled, visible and autopage bits set.
            m_LineStyle.Register((CTrendObiator)this);
            m_LineStyle.SetWidth(LINE_WIDTH);
            this.m_State.Set((int)lvState.lvsEnabled, true);
            this.m_State.Set((int)lvState.lvsVisible, true);
            this.m_State.Set((int)lvState.lvsAutoPage, true);
            return (true);
        }

        internal virtual bool Create(CTrendScaleList pScaleList, CTrendCurveList pCurveList)
        {
            m_pScaleList = pScaleList;
            m_pCurveList = pCurveList;
            // pCurveList must not be null, since its count is read here.
            m_RgCurve = pCurveList.GetCount();
            // The subclass decides whether a window exists; when one does, it gets the same lists
            // before the state bits are set.
            m_pLegendWnd = CreateLegendWnd();

            if (m_pLegendWnd != null)
            {
                m_pLegendWnd.Create(pScaleList, pCurveList);
            }
            Create();
            return (true);
        }

        internal virtual void AttachViewType()
        {
        }

        internal virtual int GetHitLegendType()
        {
            return (-1);
        }

        internal virtual void SetHitCurve(CTrendCurve pCurve)
        {
        }

        internal virtual void SetHitPos(long pos)
        {
        }

        internal virtual CTrendCurve GetCurveData(long pPos)
        {
            return (null);
        }

        internal virtual Point GetPosition(int index)
        {
            // The base ignores index and has a single position.
            return m_Center;
        }

        internal void SetPosition(Point point)
        {
            // Index -1 is passed on to the virtual overload.
            SetPosition(point, -1);
        }
        internal virtual void SetPosition(Point point, int index)
        {
            // A pixel position set directly drops the pinned scale value and the reference scale,
            // so later reads start again from this pixel.
            m_Center = point;
            if (m_LastPos != null)
            {
                m_LastPos = null;
            }
            SetRefScale(null);
            Refresh();
        }
        internal virtual void SetCurvePos(CTrendCurve pCurve, LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value)
        {
        }

        internal virtual int GetPixelExtent()
        {
            return (3);
        }

        internal virtual int GetMaxPointInRange()
        {
            return int.MaxValue;
        }


        internal virtual int HitTest(Point point, CRectEx rect)
        {
            // Returns -1 when the view is inactive or the point lies outside rect, else 0.
            if (!IsActive())
            {
                return -1;
            }
            if (!rect.PtInRect(point))
            {
                return -1;
            }
            return 0;
        }

        public virtual LANTAVIA.Libraries.Core.Generic.CVariantValue<double> GetScValue(CTrendScale pScale, ref bool bInRange, int index)
        {
            double x = 0;
            // The base returns 0 and leaves bInRange unchanged.
            return new CVariantValue<double>(x);
        }

        public virtual void SetScValue(CTrendScale pScale, LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value, int index)
        {
        }

        public virtual bool GetCurveValue(CTrendCurve pCurve, LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value, int index)
        {
            return false;
        }
        public virtual void SetCurveValue(CTrendCurve pCurve, LANTAVIA.Libraries.Core.Generic.CVariantValue<double> value, int index)
        {
        }

        public virtual int GetCurvePos(CTrendCurve pCurve)
        {
            return 0;
        }


        public virtual enumRulerStyle GetViewType()
        {
            return enumRulerStyle.rsNoRuler;
        }

        public virtual void SetViewType(enumRulerStyle type)
        {
        }
    }
}
