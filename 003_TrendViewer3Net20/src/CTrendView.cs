/*
 * Builds and runs the whole trend chart. Create makes the X and Y scales, curves, buttons, ruler,
 * crosshair, aux lines and handlers, and registers all but the handlers with the view as their
 * mediator. DataExchange turns their notifications into list updates and events raised through
 * IFireEvent. Setters store a value, push it to the scales where needed, and then ask either for a
 * refresh or for a new layout. A layout request only marks the layout stale, and Draw recalculates
 * it before drawing. Mouse points are turned into the chart frame, which is the screen turned by
 * -90 degrees when rotated, and go to the attached handler or the first object hit.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// The view of the TrendViewer: owns scales, curves, buttons, ruler, crosshair and handlers,
    /// lays them out, draws them, dispatches the mouse and, as their mediator, turns the events
    /// of its colleagues into the events of the control (IFireEvent)
    /// </summary>
    internal class CTrendView : CSubiator
    {
        #region Member

        /// <summary>
        /// Counts Create starts with: one curve and one Y scale.
        /// </summary>
        private const int cDefCurves = 1;
        private const int cDefYScales = 1;

        /// <summary>
        /// Receives every control event and each refresh request.
        /// </summary>
        private IFireEvent m_pFireEvent;
        private CTrendGlobalData m_GlobalData;
        private CRegionData m_RegionData;
        /// <summary>
        /// Replaced as a whole by SetOrientation; every layout setter goes through the current one.
        /// </summary>
        private CRegionizer m_pRegionizer;
        /// <summary>
        /// rClassic at start; SetOrientation accepts only rClassic and rFixWindow.
        /// </summary>
        private CScaleRegionizer.rTypes m_Orientation = CScaleRegionizer.rTypes.rClassic;
        private CTrendScaleList m_ScaleList;
        private CTrendCurveList m_CurveList;
        private CButtonList m_ButtonList;
        private CTrendAuxLine m_AuxLine;
        private CRulerView m_pRuler;
        private CCrosshairView m_pCrosshair;
        private CTrendLegend m_TrendLegend;
        private CScaleHandlers m_ScaleHandlers;
        private CLegendHandler m_LegendHandler;
        private CCurveHandler m_pCurHandler;
        /// <summary>
        /// The button pressed in OnButtonDown, released again in OnButtonUp.
        /// </summary>
        private CTrendButton m_pPressedButton;
        /// <summary>
        /// Scale whose tooltip is shown, so HoverTest can take the tooltip off when the mouse
        /// leaves it.
        /// </summary>
        private CTrendScale m_pToolTipScale;
        private CTrendCurve m_pToolTipCurve;
        private CTooltip m_Tooltip;
        /// <summary>
        /// One slot per enumMouseCursor value up to mcLast; a null slot means no replacement cursor
        /// is set.
        /// </summary>
        private Cursor[] m_OverloadedCursors = new Cursor[(int)enumMouseCursor.mcLast + 1];
        /// <summary>
        /// Cursor chosen by the last mouse event, read by OnSetCursor and GetOverloadedCursor.
        /// </summary>
        private enumMouseCursor m_CurCursor = enumMouseCursor.mcUnknown;
        /// <summary>
        /// Unrotated screen rectangle of the last layout. Draw compares against it, and the point
        /// conversions turn around its edges.
        /// </summary>
        private CRectEx m_LastTrendRect = new CRectEx(0, 0, 0, 0);
        /// <summary>
        /// Set only while Draw runs, so the per-curve draw events raised in DataExchange have a
        /// graphics to pass.
        /// </summary>
        private CTrendGraphics m_pDrawDC;
        /// <summary>
        /// Starts true, so the first Draw lays the chart out.
        /// </summary>
        private bool m_bRecalcLayout = true;
        /// <summary>
        /// While set, refresh requests only set m_bPendingRefresh.
        /// </summary>
        private bool m_bLockUpdate;
        private bool m_bPendingRefresh;
        /// <summary>
        /// Only stored and returned here.
        /// </summary>
        private bool m_bOptimizePerformance;

        #endregion

        #region Construction

        internal CTrendView(IFireEvent pFireEvent)
        {
            // Only the global data is made here; Create must run before any other call, as the
            // lists and the regionizer are made there.
            m_pFireEvent = pFireEvent;
            m_GlobalData = new CTrendGlobalData();
            m_GlobalData.SetAutoScGrid(true);
        }

        internal bool Create()
        {
            // The static scale tables are filled before any scale is made.
            CTrendScale.InitBasicTable();
            CTrendScale.InitFormatList();

            m_RegionData = new CRegionData();
            m_pRegionizer = CreateRegionizer(m_Orientation);
            m_ScaleList = new CTrendScaleList();
            m_CurveList = new CTrendCurveList();
            m_ButtonList = new CButtonList();
            m_Tooltip = new CTooltip();

            // the two x scales, the second one disabled
            for (short i = 0; i < m_ScaleList.GetXScaleCount(); i++)
            {
                CTrendXScale xScale = new CTrendXScale(i);
                xScale.Create(enumScaleTypes.tsTime, new CScalePosition(CScalePosition.eScaleGroup.sgBottom, i, 0));
                xScale.SetEnabled(i == 0);
                xScale.SetVisible(true);
                m_ScaleList.Add(xScale, true);
            }
            // Registers the X scales with the view; SetYScales registers the Y scales it adds.
            m_ScaleList.Register(this);
            // Y scales come before curves, since each new curve is given one. Here the curve pass
            // finds no curves, and RebuildObjects returns early because m_AuxLine is still null.
            SetYScales(cDefYScales);

            m_pRuler = new CRulerView((int)CTrendObiator.eClassId.cidLegend);
            m_pRuler.Create(m_ScaleList, m_CurveList);
            m_pCrosshair = new CCrosshairView((int)CTrendObiator.eClassId.cidCrosshair);
            m_pCrosshair.Create(m_ScaleList, m_CurveList);
            m_pCrosshair.SetEnabled(false);
            m_AuxLine = new CTrendAuxLine();
            m_TrendLegend = new CTrendLegend();
            m_ScaleHandlers = new CScaleHandlers();
            m_LegendHandler = new CLegendHandler();
            // Ruler, crosshair and aux lines report to the view the way scales do.
            Register(m_pRuler);
            Register(m_pCrosshair);
            Register(m_AuxLine);

            // Runs last, once m_AuxLine exists, so its RebuildObjects builds the buttons and the
            // layout for the first time.
            SetCurves(cDefCurves);
            return true;
        }

        internal void InitTooltip(Control pClient)
        {
            m_Tooltip.Create(pClient);
        }

        internal void CreateTestData(int count)
        {
            // Each curve with test data is announced to the curve list before a new layout is
            // asked for.
            m_CurveList.CreateTestData(count);
            for (int i = 0; i < m_CurveList.GetCount(); i++)
            {
                CTrendCurve pCurve = m_CurveList.GetCurve(i);
                m_CurveList.DataChanged(ref pCurve);
            }
            RequestLayout();
        }

        private CRegionizer CreateRegionizer(CScaleRegionizer.rTypes type)
        {
            // rFixWindow gets a fixed window and every other type the classic one; both start with
            // an empty rectangle and are built on m_RegionData.
            if (type == CScaleRegionizer.rTypes.rFixWindow)
            {
                return new CFixWindow(new CRectEx(0, 0, 0, 0), m_RegionData);
            }
            return new CClassicWindow(new CRectEx(0, 0, 0, 0), m_RegionData);
        }

        #endregion

        #region Counts and objects

        internal int GetCurves()
        {
            return m_CurveList.GetCount();
        }

        internal void SetCurves(int count)
        {
            // Counts outside 0 to cnCurveMax are ignored.
            if (count < 0 || count > (int)enumCurves.cnCurveMax)
            {
                return;
            }
            int curves = m_CurveList.GetCount();
            CSubiator sub = this;
            if (count < curves)
            {
                m_CurveList.DeleteCurves(curves - count, ref sub);
            }
            // New curves get the next indexes, linear type with double values, X scale 0 and the Y
            // scale DefaultYScale picks; growing from 2 to 4 creates curves 2 and 3.
            for (int i = curves; i < count; i++)
            {
                CTrendCurve pCurve = new CTrendCurve((short)i, m_GlobalData.GetGraphicMode());
                pCurve.Create(enumCurveTypes.tcLinear, TypeCode.Double);
                pCurve.SetXScale(m_ScaleList.GetXScale(0));
                pCurve.SetYScale(DefaultYScale(i));
                m_CurveList.Add(pCurve, true);
                pCurve.SetActive(true);
            }
            // Only the new curves are registered, starting at the old count.
            if (count > curves)
            {
                m_CurveList.Register(this, curves);
            }
            // Buttons and priorities are rebuilt after every accepted call, even when the count is
            // unchanged.
            RebuildObjects();
        }

        internal int GetYScales()
        {
            return m_ScaleList.GetYScaleCount();
        }

        internal void SetYScales(int count)
        {
            // At least one Y scale is kept; counts above cMaxYScales are ignored.
            if (count < 1 || count > CTrendScaleList.cMaxYScales)
            {
                return;
            }
            int scales = m_ScaleList.GetYScaleCount();
            // Total scale count before adding, X scales included, and the index the new scales are
            // registered from. With two X scales and one Y scale it is 3.
            int first = m_ScaleList.GetCount();
            CSubiator sub = this;
            if (count < scales)
            {
                m_ScaleList.DeleteYScales(scales - count, ref sub);
            }
            for (int i = scales; i < count; i++)
            {
                CTrendYScale yScale = new CTrendYScale((short)i);
                yScale.Create(enumScaleTypes.tsDecimal, new CScalePosition(CScalePosition.eScaleGroup.sgLeft, 0, (short)i));
                yScale.SetEnabled(true);
                yScale.SetVisible(true);
                m_ScaleList.Add(yScale, true);
            }
            if (count > scales)
            {
                m_ScaleList.Register(this, first);
            }
            // Without a curve list there are no curves to reassign and nothing to rebuild.
            if (m_CurveList == null)
            {
                return;
            }
            // curves of deleted scales go to another one
            for (int i = 0; i < m_CurveList.GetCount(); i++)
            {
                CTrendCurve pCurve = m_CurveList.GetCurve(i);
                // A curve whose Y scale was deleted no longer finds it in the list.
                if (m_ScaleList.Find(pCurve.GetYScale()) < 0)
                {
                    pCurve.SetYScale(DefaultYScale(i));
                }
            }
            RebuildObjects();
        }

        private CTrendScale DefaultYScale(int curve)
        {
            // Curve i gets Y scale i when that scale exists, else scale 0. With three Y scales,
            // curve 2 gets scale 2 and curve 5 gets scale 0.
            int scales = m_ScaleList.GetYScaleCount();
            return m_ScaleList.GetYScale(curve < scales ? curve : 0);
        }

        // rebuilds the buttons and the priorities after curves or scales changed
        private void RebuildObjects()
        {
            // m_AuxLine is null until Create has made it, so the call from Create's SetYScales
            // does nothing.
            if (m_AuxLine == null)
            {
                return;
            }
            CSubiator sub = this;
            // All buttons are deleted and rebuilt, as their number follows the curves and scales.
            m_ButtonList.DeleteButtons(ref sub);
            BuildButtons();
            m_ScaleList.ClearPriority();
            m_CurveList.ClearPriority();
            m_ScaleList.ArrangeScales();
            ApplyGlobalSettings();
            RequestLayout();
        }

        private void BuildButtons()
        {
            // Builds one curve button per curve, one FM button per X scale, and a scale button and
            // a size button per Y scale.
            for (int i = 0; i < m_CurveList.GetCount(); i++)
            {
                CTrendCurveButton button = new CTrendCurveButton((short)i);
                button.SetTrendCurve(m_CurveList.GetCurve(i));
                AddButton(m_ButtonList.GetCurveButtonList(), button, CTrendButton.eTypes.tcCurveButton);
            }
            for (int i = 0; i < m_ScaleList.GetXScaleCount(); i++)
            {
                CTrendFMButton button = new CTrendFMButton((short)i);
                button.SetTrendScale(m_ScaleList.GetXScale(i));
                AddButton(m_ButtonList.GetFMButtonList(), button, CTrendButton.eTypes.tcFmButton);
            }
            for (int i = 0; i < m_ScaleList.GetYScaleCount(); i++)
            {
                CTrendScaleButton scaleButton = new CTrendScaleButton((short)i);
                scaleButton.SetTrendScale(m_ScaleList.GetYScale(i));
                AddButton(m_ButtonList.GetScaleButtonList(), scaleButton, CTrendButton.eTypes.tcScaleButton);
                CTrendSizeButton sizeButton = new CTrendSizeButton((short)i);
                sizeButton.SetTrendScale(m_ScaleList.GetYScale(i));
                AddButton(m_ButtonList.GetSizeButtonList(), sizeButton, CTrendButton.eTypes.tcSizeButton);
            }
            m_ButtonList.Update();
        }

        private void AddButton(CTrendButtonList list, CTrendButton button, CTrendButton.eTypes type)
        {
            // The type is set before CreateButton; registering lets the view receive the button's
            // events.
            button.SetTypeButton(type);
            button.CreateButton();
            list.Add(button, true);
            Register(button);
        }

        internal CTrendCurve GetTrendCurve(int index)
        {
            return m_CurveList.GetCurve(index);
        }

        internal CTrendScale GetTrendXScale(int index)
        {
            return m_ScaleList.GetXScale(index);
        }

        internal CTrendScale GetTrendYScale(int index)
        {
            return m_ScaleList.GetYScale(index);
        }

        internal CLegendView GetLegend()
        {
            return m_pRuler;
        }

        internal CLegendView GetCrosshair()
        {
            return m_pCrosshair;
        }

        internal CLineStyle GetAuxLineStyle()
        {
            return m_AuxLine.GetLineStyle();
        }

        #endregion

        #region Global settings

        internal void SetGraphicMode(TrendViewer.tvGraphicMode mode)
        {
            // Only stored: curves made later by SetCurves take the mode, while existing curves
            // keep theirs.
            m_GlobalData.SetGraphicMode(mode);
        }

        internal TrendViewer.tvGraphicMode GetGraphicMode()
        {
            return m_GlobalData.GetGraphicMode();
        }

        // hands the global settings to every scale
        private void ApplyGlobalSettings()
        {
            // Covers X and Y scales, as the list holds both kinds.
            for (int i = 0; i < m_ScaleList.GetCount(); i++)
            {
                ApplyGlobalSettings(m_ScaleList.GetScale(i));
            }
        }

        private void ApplyGlobalSettings(CTrendScale pScale)
        {
            pScale.SetDockingScale(m_GlobalData.GetDockingScales());
            pScale.SetStripCharts(m_GlobalData.GetStripChartsStyle());
            pScale.SetHorizontalText(m_GlobalData.GetHorizontalScText());
            pScale.SetHorizontalTextAlign(m_GlobalData.GetHorizontalScTextAlign());
            pScale.SetAutoGrid(m_GlobalData.GetAutoScGrid());
            pScale.SetBackColor(m_GlobalData.GetBackColor());
            pScale.SetOvBarBackColor(m_GlobalData.GetOvBarBackColor());
            pScale.SetOvBarRangeColor(m_GlobalData.GetOvBarRangeColor());
            Font font = m_GlobalData.GetLogFont();
            if (font != null)
            {   // each scale disposes its font when the size changes: it gets a copy
                pScale.SetLogFont(new Font(font, font.Style));
                // When the layout computes the font size, that size replaces the copied font's
                // own.
                if (m_RegionData.GetCalculateFont())
                {   // the size stays the one the layout calculated
                    pScale.SetFontSize(m_RegionData.GetFontSize());
                }
            }
            // These flags are read from m_RegionData, the region data every regionizer here is
            // built on.
            pScale.SetOverviewBar(m_RegionData.GetOverviewBars());
            pScale.SetScaleLegend(m_RegionData.GetScaleLegends());
            pScale.SetCurveButton(m_RegionData.GetCurveButtons());
        }

        internal bool GetDockingScales()
        {
            return m_GlobalData.GetDockingScales();
        }

        /// <summary>
        /// Setters of scale appearance push the value to every scale. Those that change sizes ask
        /// for a layout; colour and grid setters ask only for a refresh.
        /// </summary>
        internal void SetDockingScales(bool newValue)
        {
            m_GlobalData.SetDockingScales(newValue);
            ApplyGlobalSettings();
            RequestLayout();
        }

        internal bool GetScaleSizeButton()
        {
            return m_GlobalData.GetScaleSizeButton();
        }

        internal void SetScaleSizeButton(bool newValue)
        {
            m_GlobalData.SetScaleSizeButton(newValue);
            RequestLayout();
        }

        internal bool GetInteractive()
        {
            return m_GlobalData.GetInteractive();
        }

        internal void SetInteractive(bool newValue)
        {
            // Only stored; OnButtonDown and OnMouseMove read it on each event.
            m_GlobalData.SetInteractive(newValue);
        }

        internal enumTrendZoom GetZoom()
        {
            return m_GlobalData.GetZoom();
        }

        internal void SetZoom(enumTrendZoom newValue)
        {
            // Read when a drag in the curve region starts: tzZoom makes that drag zoom.
            m_GlobalData.SetZoom(newValue);
        }

        internal bool GetReleaseKey()
        {
            return m_GlobalData.GetReleaseKey();
        }

        internal void SetReleaseKey(bool newValue)
        {
            // Read at each press and handed to the handlers as their release mode.
            m_GlobalData.SetReleaseKey(newValue);
        }

        internal enumStripChartsStyle GetStripChartsStyle()
        {
            return m_GlobalData.GetStripChartsStyle();
        }

        internal void SetStripChartsStyle(enumStripChartsStyle newValue)
        {
            m_GlobalData.SetStripChartsStyle(newValue);
            ApplyGlobalSettings();
            RequestLayout();
        }

        internal bool GetHorizontalScText()
        {
            return m_GlobalData.GetHorizontalScText();
        }

        internal void SetHorizontalScText(bool newValue)
        {
            m_GlobalData.SetHorizontalScText(newValue);
            ApplyGlobalSettings();
            RequestLayout();
        }

        internal int GetHorizontalScTextAlign()
        {
            return m_GlobalData.GetHorizontalScTextAlign();
        }

        internal void SetHorizontalScTextAlign(int newValue)
        {
            m_GlobalData.SetHorizontalScTextAlign(newValue);
            ApplyGlobalSettings();
            RequestLayout();
        }

        internal bool GetAutoScaleVisibility()
        {
            return m_GlobalData.GetAutoScVisible();
        }

        internal void SetAutoScaleVisibility(bool newValue)
        {
            m_GlobalData.SetAutoScVisible(newValue);
            // Sets each scale directly instead of going through ApplyGlobalSettings.
            for (int i = 0; i < m_ScaleList.GetCount(); i++)
            {
                m_ScaleList.GetScale(i).SetAutoVisible(newValue);
            }
            RequestLayout();
        }

        internal bool GetAutoScaleGrid()
        {
            return m_GlobalData.GetAutoScGrid();
        }

        internal void SetAutoScaleGrid(bool newValue)
        {
            m_GlobalData.SetAutoScGrid(newValue);
            ApplyGlobalSettings();
            RequestRefresh();
        }

        internal bool GetDataWindows()
        {
            return m_GlobalData.GetDataWindows();
        }

        internal void SetDataWindows(bool newValue)
        {
            m_GlobalData.SetDataWindows(newValue);
        }

        internal Color GetBackColor()
        {
            return m_GlobalData.GetBackColor();
        }

        internal void SetBackColor(Color newValue)
        {
            m_GlobalData.SetBackColor(newValue);
            ApplyGlobalSettings();
            RequestRefresh();
        }

        internal Color GetOvBarBackColor()
        {
            return m_GlobalData.GetOvBarBackColor();
        }

        internal void SetOvBarBackColor(Color newValue)
        {
            m_GlobalData.SetOvBarBackColor(newValue);
            ApplyGlobalSettings();
            RequestRefresh();
        }

        internal Color GetOvBarRangeColor()
        {
            return m_GlobalData.GetOvBarRangeColor();
        }

        internal void SetOvBarRangeColor(Color newValue)
        {
            m_GlobalData.SetOvBarRangeColor(newValue);
            ApplyGlobalSettings();
            RequestRefresh();
        }

        internal Bitmap GetTrendPicture()
        {
            return m_GlobalData.GetBackground();
        }

        internal void SetTrendPicture(Bitmap newValue)
        {
            m_GlobalData.SetBackground(newValue);
            RequestRefresh();
        }

        internal Font GetLogFont()
        {
            return m_GlobalData.GetLogFont();
        }

        internal void SetLogFont(Font newValue)
        {
            m_GlobalData.SetLogFont(newValue);
            // With a fixed font, the regionizer takes the rounded point size. Math.Round takes
            // halves to even, so 10.5 gives 10 and 9.75 gives 10.
            if (m_RegionData.GetFixedFont() && newValue != null)
            {
                m_pRegionizer.SetFixedFontSize((int)Math.Round(newValue.Size));
            }
            ApplyGlobalSettings();
            RequestLayout();
        }

        #endregion

        #region Layout settings

        internal bool GetFixedFont()
        {
            return m_pRegionizer.GetFixedFont();
        }

        internal void SetFixedFont(bool newValue)
        {
            m_pRegionizer.SetFixedFont(newValue);
            Font font = m_GlobalData.GetLogFont();
            // Switching on takes the current font's rounded size; switching off leaves the stored
            // size.
            if (newValue && font != null)
            {
                m_pRegionizer.SetFixedFontSize((int)Math.Round(font.Size));
            }
            RequestLayout();
        }

        internal bool GetOverviewBars()
        {
            return m_pRegionizer.GetOverviewBars();
        }

        internal void SetOverviewBars(bool newValue)
        {
            m_pRegionizer.SetOverviewBars(newValue);
            ApplyGlobalSettings();
            RequestLayout();
        }

        internal bool GetScaleLegends()
        {
            return m_pRegionizer.GetScaleLegends();
        }

        internal void SetScaleLegends(bool newValue)
        {
            m_pRegionizer.SetScaleLegends(newValue);
            ApplyGlobalSettings();
            RequestLayout();
        }

        internal bool GetRotated()
        {
            return m_pRegionizer.GetRotated();
        }

        internal void SetRotated(bool newValue)
        {
            m_pRegionizer.SetRotated(newValue);
            m_pRuler.SetRotated(newValue);
            m_pCrosshair.SetRotated(newValue);
            RequestLayout();
        }

        internal double GetFontScaleFactor()
        {
            return m_pRegionizer.GetFontScaleFactor();
        }

        internal void SetFontScaleFactor(double newValue)
        {
            m_pRegionizer.SetFontScaleFactor(newValue);
            RequestLayout();
        }

        internal double GetScaleWidthFactor()
        {
            return m_pRegionizer.GetScaleWidthFactor();
        }

        internal void SetScaleWidthFactor(double newValue)
        {
            m_pRegionizer.SetScaleWidthFactor(newValue);
            RequestLayout();
        }

        internal double GetMarginFactor(short margin)
        {
            return m_pRegionizer.GetMarginFactor(margin);
        }

        internal void SetMarginFactor(short margin, double newValue)
        {
            m_pRegionizer.SetMarginFactor(margin, newValue);
            RequestLayout();
        }

        internal enumCurveButtons GetCurveButtons()
        {
            return m_pRegionizer.GetCurveButtons();
        }

        internal void SetCurveButtons(enumCurveButtons newValue)
        {
            m_pRegionizer.SetCurveButtons(newValue);
            // The curve buttons change the button set, so everything is rebuilt rather than only
            // laid out.
            RebuildObjects();
        }

        internal CRectEx GetCurveRect()
        {
            return m_pRegionizer.GetCurveRect();
        }

        internal bool SetCurveRect(int left, int top, int width, int height)
        {
            // A rectangle the regionizer refuses leaves the layout untouched and returns false.
            if (!m_pRegionizer.SetCurveRect(left, top, width, height))
            {
                return false;
            }
            RequestLayout();
            return true;
        }

        internal CScaleRegionizer.rTypes GetOrientation()
        {
            return m_Orientation;
        }

        internal void SetOrientation(CScaleRegionizer.rTypes type)
        {
            // Only rClassic and rFixWindow are accepted.
            if (type != CScaleRegionizer.rTypes.rClassic && type != CScaleRegionizer.rTypes.rFixWindow)
            {
                return;
            }
            // The curve rectangle is read before the swap and given to the new regionizer.
            CRectEx curveRect = m_pRegionizer.GetCurveRect();
            m_Orientation = type;
            m_pRegionizer = CreateRegionizer(type);
            m_pRegionizer.SetCurveRect(curveRect.Left, curveRect.Top, curveRect.Width, curveRect.Height);
            RequestLayout();
        }

        #endregion

        #region Owned by the view

        internal Color GetTrendBackColor()
        {
            return m_CurveList.GetBackColor();
        }

        internal void SetTrendBackColor(Color newValue)
        {
            m_CurveList.SetBackColor(newValue);
            RequestRefresh();
        }

        internal Color GetForeColor()
        {
            return m_CurveList.GetForeColor();
        }

        internal void SetForeColor(Color newValue)
        {
            m_CurveList.SetForeColor(newValue);
            RequestRefresh();
        }

        internal short GetAuxLineStart()
        {
            return m_AuxLine.GetStart();
        }

        internal void SetAuxLineStart(short newValue)
        {
            m_AuxLine.SetStart(newValue);
            RequestRefresh();
        }

        internal short GetAuxLineCount()
        {
            return m_AuxLine.GetCount();
        }

        internal void SetAuxLineCount(short newValue)
        {
            m_AuxLine.SetCount(newValue);
            RequestRefresh();
        }

        internal short GetAuxLineStep()
        {
            return m_AuxLine.GetStep();
        }

        internal void SetAuxLineStep(short newValue)
        {
            m_AuxLine.SetStep(newValue);
            RequestRefresh();
        }

        internal bool GetLockUpdate()
        {
            return m_bLockUpdate;
        }

        internal void SetLockUpdate(bool newValue)
        {
            m_bLockUpdate = newValue;
            // Unlocking makes one refresh for all requests made while locked; locking alone
            // changes nothing visible.
            if (!m_bLockUpdate && m_bPendingRefresh)
            {
                m_bPendingRefresh = false;
                m_pFireEvent.RefreshTrendViewer();
            }
        }

        internal bool OptimizePerformance
        {
            get { return m_bOptimizePerformance; }
            set { m_bOptimizePerformance = value; }
        }

        internal string[] GetSystemTimeZones()
        {
            // Ids are returned in the order the framework lists the zones.
            System.Collections.ObjectModel.ReadOnlyCollection<System.TimeZoneInfo> zones = System.TimeZoneInfo.GetSystemTimeZones();
            string[] names = new string[zones.Count];
            for (int i = 0; i < zones.Count; i++)
            {
                names[i] = zones[i].Id;
            }
            return names;
        }

        #endregion

        #region Refresh and layout

        private void RequestLayout()
        {
            // Only marks the layout stale; Draw recalculates it.
            m_bRecalcLayout = true;
            RequestRefresh();
        }

        private void RequestRefresh()
        {
            // A locked view remembers the request instead of refreshing.
            if (m_bLockUpdate)
            {
                m_bPendingRefresh = true;
                return;
            }
            m_pFireEvent.RefreshTrendViewer();
        }

        internal void OnSize(uint nType, int cx, int cy)
        {
            // Lays out at once for the new client size and then asks for a redraw.
            RecalcLayout(new CRectEx(0, 0, cx, cy));
            RequestRefresh();
        }

        private void RecalcLayout(CRectEx trendRect)
        {
            // the shown rulers and the crosshair keep their values on their scales
            List<KeyValuePair<CLegendView, CTrendScale>> legends = GetLegendScales();
            // Values are taken before the scales are rearranged and written back after the
            // regionizer has run.
            List<CVariantValue<double>> values = legends.ConvertAll(l => l.Key.GetLayoutValue(l.Value));
            m_ScaleList.Update();
            m_ScaleList.ArrangeScales();
            CBitmask mask = m_GlobalData.GetStripChartsGroupMask();
            // The regionizer lays out the frame, which has the swapped size when rotated.
            CRectEx rect = ToFrame(trendRect);
            CButtonList buttonList = m_ButtonList;
            m_pRegionizer.Calculate(ref rect, mask, m_CurveList, m_ScaleList, ref buttonList);
            for (int i = 0; i < legends.Count; i++)
            {
                legends[i].Key.SetLayoutValue(legends[i].Value, values[i]);
            }
            // The unrotated rectangle is kept, since Draw compares against the screen rectangle.
            m_LastTrendRect = trendRect.Clone();
            m_bRecalcLayout = false;
        }

        // each shown ruler, the view's and the curves', and the crosshair with the scales it stands on
        private List<KeyValuePair<CLegendView, CTrendScale>> GetLegendScales()
        {
            List<KeyValuePair<CLegendView, CTrendScale>> legends = new List<KeyValuePair<CLegendView, CTrendScale>>();
            legends.Add(new KeyValuePair<CLegendView, CTrendScale>(m_pRuler, GetRulerScale()));
            for (int i = 0; i < m_CurveList.GetCount(); i++)
            {
                CTrendCurve pCurve = m_CurveList.GetCurve(i);
                // GetRuler creates a curve's ruler on first use.
                CLegendView pRuler = pCurve.GetRuler();
                bool vertical = pRuler.GetViewType() == enumRulerStyle.rsVerticalRuler;
                // Without a reference scale, a vertical ruler stands on the curve's X scale and a
                // horizontal one on its Y scale.
                legends.Add(new KeyValuePair<CLegendView, CTrendScale>(pRuler, pRuler.GetRefScale() ?? (vertical ? pCurve.GetXScale() : pCurve.GetYScale())));
            }
            // The crosshair appears twice, once with X scale 0 and once with Y scale 0, so both of
            // its values are kept.
            legends.Add(new KeyValuePair<CLegendView, CTrendScale>(m_pCrosshair, m_ScaleList.GetXScale(0)));
            legends.Add(new KeyValuePair<CLegendView, CTrendScale>(m_pCrosshair, m_ScaleList.GetYScale(0)));
            // Inactive entries and entries without a scale are dropped.
            legends.RemoveAll(l => !l.Key.IsActive() || l.Value == null);
            return legends;
        }

        // Rotated, the chart is laid out in a frame of the swapped size at 0,0 and turned by -90
        // degrees onto the screen: its x runs up from the bottom, its y to the right
        private CRectEx ToFrame(CRectEx rect)
        {
            // Rotated, an 800 by 600 screen rectangle becomes a 600 by 800 frame at 0,0.
            return GetRotated() ? new CRectEx(0, 0, rect.Height, rect.Width) : rect.Clone();
        }

        private void TurnFrame(CTrendGraphics pdc, CRectEx rect)
        {
            if (GetRotated())
            {
                // The origin moves to the bottom left corner of the screen rectangle; after
                // turning by -90 degrees, frame x points up and frame y to the right.
                pdc.TranslateTransform(rect.Left, rect.Bottom);
                pdc.RotateTransform(-90);
            }
        }

        private Point ToFrame(Point point)
        {
            // With the last layout at 0,0,800,600 and rotation on, screen 100,500 becomes frame
            // 600-500, 100-0, that is 100,100.
            return GetRotated() ? new Point(m_LastTrendRect.Bottom - point.Y, point.X - m_LastTrendRect.Left) : point;
        }

        private Point ToScreen(Point point)
        {
            // Inverse of ToFrame: frame 100,100 goes back to screen 0+100, 600-100, that is
            // 100,500.
            return GetRotated() ? new Point(m_LastTrendRect.Left + point.Y, m_LastTrendRect.Bottom - point.X) : point;
        }

        #endregion

        #region Drawing

        internal void Draw(CTrendGraphics pdc, CRectEx rect, bool isPrinting, bool drawInteraction)
        {
            // Lays out when asked to or when the rectangle differs from the last one, always from
            // the unrotated screen rectangle.
            if (m_bRecalcLayout || !rect.Equals(m_LastTrendRect))
            {
                RecalcLayout(rect);
            }
            // Lets DataExchange raise the per-curve draw events with this graphics while the
            // curves draw.
            m_pDrawDC = pdc;
            // The state is saved before turning, so the caller's transform is back afterwards,
            // also after an exception.
            System.Drawing.Drawing2D.GraphicsState state = pdc.Save();
            try
            {
                TurnFrame(pdc, rect);
                rect = ToFrame(rect);
                m_CurveList.Update();
                m_ButtonList.Update();

                // Drawn back to front: chart background, curve region, background picture, aux
                // lines, curves between the two draw events, then scales, ruler and crosshair.
                pdc.FillRectangle(new SolidBrush(m_GlobalData.GetBackColor()), rect.CloneAsRectangle());
                CRectEx cr = m_pRegionizer.GetCurveRegion();
                pdc.FillRectangle(new SolidBrush(m_CurveList.GetBackColor()), cr.CloneAsRectangle());
                if (m_GlobalData.IsBackground())
                {
                    Bitmap picture = m_GlobalData.GetBackground();
                    // The picture is stretched from its full size to the curve region.
                    pdc.DrawImage(picture, cr.CloneAsRectangle(), new Rectangle(0, 0, picture.Width, picture.Height), GraphicsUnit.Pixel);
                }

                CBitmask mask = m_GlobalData.GetStripChartsGroupMask();
                m_AuxLine.Draw(pdc, cr);
                m_ScaleList.DrawAuxLines(pdc, cr, mask);

                m_pFireEvent.FirePreDrawCurves(pdc, cr.Left, cr.Top, cr.Width, cr.Height);
                m_CurveList.Draw(pdc);
                m_pFireEvent.FirePostDrawCurves(pdc, cr.Left, cr.Top, cr.Width, cr.Height);

                m_ScaleList.Draw(pdc);

                bool rotated = GetRotated();
                m_pRuler.SetRotated(rotated);
                m_pRuler.Draw(pdc, cr, rect);
                m_pCrosshair.SetRotated(rotated);
                m_pCrosshair.Draw(pdc, cr, rect);

                // Buttons and handler feedback appear only on screen, never in print.
                if (drawInteraction && !isPrinting)
                {
                    m_ButtonList.GetCurveButtonList().Draw(pdc, m_Tooltip);
                    m_ButtonList.GetFMButtonList().Draw(pdc, m_Tooltip);
                    m_ButtonList.GetScaleButtonList().Draw(pdc, m_Tooltip);
                    // Size buttons appear only when enabled.
                    if (m_GlobalData.GetScaleSizeButton())
                    {
                        m_ButtonList.GetSizeButtonList().Draw(pdc, m_Tooltip);
                    }
                    if (m_ScaleHandlers.Count > 0)
                    {
                        m_ScaleHandlers.Draw(pdc);
                    }
                    if (m_pCurHandler != null)
                    {
                        m_pCurHandler.Draw(pdc);
                    }
                }
            }
            finally
            {
                pdc.Restore(state);
                // Cleared so that draw events arriving outside Draw are not raised.
                m_pDrawDC = null;
            }
        }

        #endregion

        #region Printing

        internal void PrintTrend(System.Drawing.Printing.PrintDocument printDoc, int left, int top, int width, int height, bool rotated, enumPrintLegendStyles legendStyle)
        {
            // Prints one page through the Graphics overload with the area and settings given.
            System.Drawing.Printing.PrintPageEventHandler handler = delegate(object sender, System.Drawing.Printing.PrintPageEventArgs e)
            {
                Graphics g = e.Graphics;
                PrintTrend(ref g, left, top, width, height, rotated, legendStyle);
                e.HasMorePages = false;
            };
            printDoc.PrintPage += handler;
            try
            {
                printDoc.Print();
            }
            finally
            {
                // Removed afterwards, so a reused document does not run this page handler again.
                printDoc.PrintPage -= handler;
            }
        }

        internal void PrintTrend(ref Graphics graphics, int left, int top, int width, int height, bool rotated, enumPrintLegendStyles legendStyle)
        {
            CGDIGraphics pdc = new CGDIGraphics(graphics);
            // Every setting changed for printing is saved here and restored in finally.
            bool lockUpdate = m_bLockUpdate;
            bool wasRotated = GetRotated();
            enumPrintLegendStyles legendPos = m_pRegionizer.GetLegendPos();
            Point printOffset = m_pRegionizer.GetPrintOffset();
            bool calculateFont = m_pRegionizer.GetCalculateFont();
            CRectEx screenRect = m_LastTrendRect.Clone();

            // Locked so that refresh requests made while printing are held back.
            m_bLockUpdate = true;
            System.Drawing.Drawing2D.GraphicsState state = pdc.Save();
            try
            {
                m_pRegionizer.SetRotated(rotated);
                m_pRegionizer.SetLegendPos(legendStyle);
                m_pRegionizer.SetPrintOffset(new Point(0, 0));
                m_pRegionizer.SetCalculateFont(true);
                // laid out at 0,0 like the screen, moved to left,top as a whole
                CRectEx printRect = new CRectEx(0, 0, width, height);
                // Draw then skips its own layout, since the rectangle matches this one.
                RecalcLayout(printRect);
                // The translation lies outside the state Draw saves, so it is still in force after
                // Draw restores.
                pdc.TranslateTransform(left, top);
                Draw(pdc, printRect, true, false);
                if (legendStyle != enumPrintLegendStyles.plNoLegend)
                {
                    Font font = GetLogFont() ?? Control.DefaultFont;
                    // Draw restored the state from before its own turn, so the legend needs the
                    // frame turned again.
                    TurnFrame(pdc, printRect);
                    m_TrendLegend.Draw(pdc, font, GetBackColor(), m_CurveList, m_pRegionizer);
                }
            }
            finally
            {
                pdc.Restore(state);
                m_pRegionizer.SetRotated(wasRotated);
                m_pRegionizer.SetLegendPos(legendPos);
                m_pRegionizer.SetPrintOffset(printOffset);
                m_pRegionizer.SetCalculateFont(calculateFont);
                // The screen layout is recalculated from the saved rectangle once the settings are
                // back.
                RecalcLayout(screenRect);
                m_bLockUpdate = lockUpdate;
            }
            // Runs after the lock is restored, so a view that is still locked only marks the
            // refresh pending; an exception skips it.
            RequestRefresh();
        }

        #endregion

        #region Mouse

        private bool IsAttached()
        {
            // True while any of the handlers follows a drag.
            return m_ScaleHandlers.IsAttached() || m_LegendHandler.IsAttached() || (m_pCurHandler != null && m_pCurHandler.IsAttached());
        }

        internal void OnButtonDown(uint nFlags, Point point)
        {
            // All hit tests below work in frame coordinates.
            point = ToFrame(point);
            if (!GetInteractive())
            {
                return;
            }
            // A press during a drag cancels the scale handlers and the curve handler and starts
            // nothing new.
            if (IsAttached())
            {
                m_ScaleHandlers.Cancel();
                if (m_pCurHandler != null)
                {
                    m_pCurHandler.Cancel();
                    m_pCurHandler = null;
                }
                RequestRefresh();
                return;
            }

            bool useRelease = m_GlobalData.GetReleaseKey();
            CRectEx cr = m_pRegionizer.GetCurveRegion();
            int item = 0;
            int data = 0;

            // Hits are tried in the order buttons, scales, ruler, crosshair, curves, curve region;
            // the first hit takes the press.
            CTrendButton pButton = m_ButtonList.OnHitTest(point, ref item);
            if (pButton != null)
            {
                m_pPressedButton = pButton;
                pButton.ClickButtonDown();
                CTrendScale pButtonScale = pButton.GetTrendScale();
                // Scale and size buttons also start a scale drag, passing 3 for size buttons and 1
                // for the others, with release mode on; FM buttons start none.
                if (pButtonScale != null && !(pButton is CTrendFMButton))
                {
                    short button = (short)((pButton is CTrendSizeButton) ? 3 : 1);
                    m_ScaleHandlers.Attach(nFlags, point, ref pButtonScale, m_ScaleList, button, true);
                }
                m_ButtonList.Update();
                RequestRefresh();
                return;
            }

            CScaleData.eToolTipType ttType = CScaleData.eToolTipType.ttInvalid;
            CTrendScale pScale = m_ScaleList.HitTest(point, ref ttType);
            if (pScale != null)
            {
                // A scale hit starts a scale drag with 0 and the release key setting.
                m_ScaleHandlers.Attach(nFlags, point, ref pScale, m_ScaleList, 0, useRelease);
                return;
            }

            if (m_pRuler.HitTest(point, cr) != -1)
            {
                m_LegendHandler.Attach(point, m_pRuler, useRelease);
                return;
            }
            if (m_pCrosshair.HitTest(point, cr) != -1)
            {
                m_LegendHandler.Attach(point, m_pCrosshair, useRelease);
                return;
            }

            CTrendCurve pCurve = m_CurveList.HitTest(point, ref item, ref data, nFlags);
            if (pCurve != null)
            {
                CCurveHandler pHandler = null;
                // Other hit kinds get no handler and fall through to the curve region test.
                switch ((CTrendCurve.eCurveHit)item)
                {
                    case CTrendCurve.eCurveHit.chLegend:
                        m_LegendHandler.Attach(point, pCurve, useRelease);
                        return;
                    case CTrendCurve.eCurveHit.chCurve:
                        pHandler = new CCurveDragHandler();
                        break;
                    case CTrendCurve.eCurveHit.chCurvePoint:
                        pHandler = new CCurvePointDragHandler();
                        break;
                    case CTrendCurve.eCurveHit.chAuxLine:
                        pHandler = new CCurveAuxLineHandler();
                        break;
                }
                if (pHandler != null)
                {
                    pHandler.Attach(point, pCurve, data, useRelease);
                    // The handler is kept only if Attach took hold; otherwise the press falls
                    // through as well.
                    if (pHandler.IsAttached())
                    {
                        m_pCurHandler = pHandler;
                        return;
                    }
                }
            }

            CTrendScaleList scaleList = new CTrendScaleList(false);
            // Any scales under the point share one drag, which zooms when the zoom setting is
            // tzZoom.
            if (m_CurveList.HitTest(point, ref scaleList) > 0)
            {
                m_ScaleHandlers.SetCursorRegion(cr);
                m_ScaleHandlers.Attach(nFlags, point, scaleList, useRelease, GetZoom() == enumTrendZoom.tzZoom);
            }
        }

        internal void OnButtonUp(uint nFlags, Point point)
        {
            point = ToFrame(point);
            // GetInteractive is not tested here, so a drag still ends if interactivity was
            // switched off meanwhile.
            if (m_ScaleHandlers.IsAttached())
            {
                m_ScaleHandlers.CaptureCursorPreMove(ref point);   // the point held inside the plot
                m_ScaleHandlers.Detach(nFlags, point);
            }
            if (m_LegendHandler.IsAttached())
            {
                m_LegendHandler.Detach(nFlags, point);
            }
            if (m_pCurHandler != null)
            {
                m_pCurHandler.Detach(nFlags, point);
                m_pCurHandler = null;
            }
            if (m_pPressedButton != null)
            {
                m_pPressedButton.ClickButtonUp();
                m_pPressedButton = null;
                m_ButtonList.Update();
            }
            // A layout is asked for after every release, since a drag may have changed the scales.
            RequestLayout();
        }

        internal void OnMouseMove(uint nFlags, Point point)
        {
            point = ToFrame(point);
            CRectEx cr = m_pRegionizer.GetCurveRegion();
            CInteractionHandler pHandler = null;
            // Scale drags take precedence over ruler and curve handlers.
            if (m_ScaleHandlers.IsAttached() && m_ScaleHandlers.Count > 0)
            {
                Point moved = point;
                // The handler may move the point; a moved point is sent back to the screen cursor
                // through ToScreen.
                m_ScaleHandlers.CaptureCursorPreMove(ref moved);
                m_ScaleHandlers.Move(nFlags, moved, cr);
                m_ScaleHandlers.CaptureCursorPostMove(ref moved);
                if (moved != point)
                {
                    m_pFireEvent.SetCursorPos(ToScreen(moved));
                }
                m_CurCursor = m_ScaleHandlers.GetCurCursor(m_CurCursor);
                RequestRefresh();
                return;
            }
            if (m_LegendHandler.IsAttached())
            {
                pHandler = m_LegendHandler;
            }
            else if (m_pCurHandler != null && m_pCurHandler.IsAttached())
            {
                pHandler = m_pCurHandler;
            }
            if (pHandler != null)
            {
                Point moved = point;
                pHandler.CaptureCursorPreMove(ref moved);
                pHandler.Move(nFlags, moved, cr);
                pHandler.CaptureCursorPostMove(ref moved);
                if (moved != point)
                {
                    m_pFireEvent.SetCursorPos(ToScreen(moved));
                }
                // A handler that reports mcUnknown keeps the previous cursor.
                if (pHandler.m_CurCursor != enumMouseCursor.mcUnknown)
                {
                    m_CurCursor = pHandler.m_CurCursor;
                }
                RequestRefresh();
                return;
            }
            // Hover feedback is given only when interactive and no handler is attached.
            if (GetInteractive())
            {
                HoverTest(point);
            }
        }

        // hover state, tooltips and cursor while no handler is attached
        private void HoverTest(Point point)
        {
            int item = 0;
            int data = 0;
            CTrendButton pButton = m_ButtonList.OnHitTest(point, ref item);
            // When no button is hit, every hover flag is cleared.
            SetHover(pButton);
            if (pButton != null)
            {
                m_CurCursor = enumMouseCursor.mcDefault;
                return;
            }

            CScaleData.eToolTipType ttType = CScaleData.eToolTipType.ttInvalid;
            CTrendScale pScale = m_ScaleList.HitTest(point, ref ttType);
            // Leaving a scale, or moving onto another one, takes the tooltip off the old scale.
            if (pScale != m_pToolTipScale && m_pToolTipScale != null)
            {
                m_ScaleList.SetToolTipWindow(ref m_pToolTipScale, null, CScaleData.eToolTipType.ttInvalid);
            }
            m_pToolTipScale = pScale;
            if (pScale != null)
            {
                ClearCurveTooltip();
                // While over the same scale, the tooltip is filled again on each move with data at
                // the point.
                m_ScaleList.SetToolTipWindow(ref pScale, m_Tooltip, ttType);
                m_ScaleList.SetToolTipDatas(ref pScale, point);
                CScalePosition.eScaleGroup group = pScale.GetPosition().GetGroup();
                // Right and left scales get their own cursors; every other group gets the bottom
                // one.
                m_CurCursor = (group == CScalePosition.eScaleGroup.sgRight) ? enumMouseCursor.mcScaleR
                    : (group == CScalePosition.eScaleGroup.sgLeft) ? enumMouseCursor.mcScaleL : enumMouseCursor.mcScaleB;
                RequestRefresh();
                return;
            }

            CRectEx cr = m_pRegionizer.GetCurveRegion();
            bool rotated = GetRotated();
            CLegendView legend = (m_pRuler.HitTest(point, cr) != -1) ? m_pRuler
                : (m_pCrosshair.HitTest(point, cr) != -1) ? (CLegendView)m_pCrosshair : null;
            if (legend != null)
            {
                ClearCurveTooltip();
                bool horiz = legend.GetViewType() == enumRulerStyle.rsHorizontalRuler;
                // Rotation turns a horizontal ruler upright on screen, so the cursor flips: a
                // horizontal ruler in a rotated view gives mcRulerVert.
                m_CurCursor = (horiz != rotated) ? enumMouseCursor.mcRulerHoriz : enumMouseCursor.mcRulerVert;
                return;
            }

            CTrendCurve pCurve = m_CurveList.HitTest(point, ref item, ref data, 0);
            // A negative item from HitTest does not count as a curve hit.
            if (pCurve != null && item >= 0)
            {
                if (pCurve != m_pToolTipCurve)
                {
                    ClearCurveTooltip();
                }
                m_pToolTipCurve = pCurve;
                m_CurveList.SetToolTipWindow(pCurve, m_Tooltip);
                pCurve.SetMousePoint(point);
                switch ((CTrendCurve.eCurveHit)item)
                {
                    case CTrendCurve.eCurveHit.chLegend:
                        bool horiz = pCurve.GetRuler().GetViewType() == enumRulerStyle.rsHorizontalRuler;
                        m_CurCursor = (horiz != rotated) ? enumMouseCursor.mcCurveRulerHoriz : enumMouseCursor.mcCurveRulerVert;
                        break;
                    case CTrendCurve.eCurveHit.chCurvePoint:
                        m_CurCursor = enumMouseCursor.mcCurvePoint;
                        break;
                    case CTrendCurve.eCurveHit.chAuxLine:
                        m_CurCursor = enumMouseCursor.mcAuxline;
                        break;
                    default:
                        m_CurCursor = enumMouseCursor.mcCurve;
                        break;
                }
                RequestRefresh();
                return;
            }
            // With nothing hit, the tooltips go away and the default cursor returns.
            ClearCurveTooltip();
            m_Tooltip.Hide();
            m_CurCursor = enumMouseCursor.mcDefault;
        }

        private void ClearCurveTooltip()
        {
            if (m_pToolTipCurve != null)
            {
                m_CurveList.SetToolTipWindow(m_pToolTipCurve, null);
                m_pToolTipCurve = null;
            }
        }

        private void SetHover(CTrendButton pHover)
        {
            CTrendButtonList[] lists = { m_ButtonList.GetCurveButtonList(), m_ButtonList.GetFMButtonList(),
                                         m_ButtonList.GetScaleButtonList(), m_ButtonList.GetSizeButtonList() };
            // Only flags that differ are changed, and a redraw is asked for only if one did, so
            // plain moves redraw nothing.
            bool changed = false;
            foreach (CTrendButtonList list in lists)
            {
                for (int i = 0; i < list.GetCount(); i++)
                {
                    CTrendButton pButton = list.GetButton(i);
                    bool hover = (pButton == pHover);
                    if (pButton.GetHover() != hover)
                    {
                        pButton.SetHover(hover);
                        changed = true;
                    }
                }
            }
            if (changed)
            {
                RequestRefresh();
            }
        }

        internal enumMouseCursor OnSetCursor()
        {
            return m_CurCursor;
        }

        internal Cursor GetOverloadedCursor()
        {
            // Values outside the array give null, as does a slot without a cursor.
            if (m_CurCursor < 0 || (int)m_CurCursor >= m_OverloadedCursors.Length)
            {
                return null;
            }
            return m_OverloadedCursors[(int)m_CurCursor];
        }

        internal bool SetOverloadedCursor(enumMouseCursor index, Cursor cursor)
        {
            // Indexes out of range are refused with false; a null cursor empties the slot.
            if (index < 0 || (int)index >= m_OverloadedCursors.Length)
            {
                return false;
            }
            m_OverloadedCursors[(int)index] = cursor;
            return true;
        }

        #endregion

        #region Mediator

        // every Update of a registered colleague arrives here
        protected internal override int DataExchange(CObsleague pColleague, CEventData eventData)
        {
            // Each cast is null when the colleague is of another kind, so each event reads only
            // the variable its sender fills.
            CTrendScale pScale = pColleague as CTrendScale;
            CTrendCurve pCurve = pColleague as CTrendCurve;
            CLegendView pLegend = pColleague as CLegendView;

            switch ((CTrendObiator.eEventId)eventData.EventId)
            {
                case CTrendObiator.eEventId.xScaleChanged:
                    m_pFireEvent.FireXScaleChanged(ref pScale);
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.yScaleChanged:
                    m_pFireEvent.FireYScaleChanged(ref pScale);
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.curveChanged:
                    // A curve button reports for its curve, which is taken from the button.
                    if (pCurve == null && pColleague is CTrendCurveButton)
                    {
                        pCurve = ((CTrendCurveButton)pColleague).GetTrendCurve();
                    }
                    m_ButtonList.Update();
                    m_pFireEvent.FireCurveChanged(ref pCurve);
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.rulerPosChanged:
                    if (pLegend != null)
                    {
                        // The owning curve is null for the view's own ruler.
                        CTrendCurve pOwner = FindRulerCurve(pLegend);
                        m_pFireEvent.FireRulerPosChanged(ref pLegend, ref pOwner);
                    }
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.crosshairPosChanged:
                    if (pLegend != null)
                    {
                        m_pFireEvent.FireCrosshairPosChanged(ref pLegend);
                    }
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.xScalePosChanged:
                case CTrendObiator.eEventId.yScalePosChanged:
                    m_ScaleList.ArrangeScales();
                    // The first XY scale goes to the curve list only while it is active; otherwise
                    // the curve list gets null.
                    CTrendXYScale xy = m_ScaleList.GetXYScale(0);
                    m_CurveList.SetXYScale(xy != null && xy.IsActive() ? xy.GetScale() : null);
                    // Only an X scale raises the X event; anything else, a null scale included,
                    // raises the Y event.
                    if (pScale != null && pScale.GetScClass() == CTrendScale.eClass.xScale)
                    {
                        m_pFireEvent.FireXScalePosChanged(ref pScale);
                    }
                    else
                    {
                        m_pFireEvent.FireYScalePosChanged(ref pScale);
                    }
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.xScActualRangeChanged:
                case CTrendObiator.eEventId.yScActualRangeChanged:
                    {
                        CVariantData d = (CVariantData)eventData;
                        // The curves are updated at once so they follow the new range.
                        m_CurveList.Update();
                        if (m_pRuler.IsActive() && pScale == GetRulerScale())
                        {   // the shown ruler keeps its value on its own scale
                            m_pRuler.SetLastPos(pScale);
                        }
                        if (eventData.EventId == (int)CTrendObiator.eEventId.xScActualRangeChanged)
                            m_pFireEvent.FireXScActualRangeChanged(ref pScale, d.GetValue1(), d.GetValue2());
                        else
                            m_pFireEvent.FireYScActualRangeChanged(ref pScale, d.GetValue1(), d.GetValue2());
                        RequestRefresh();
                    }
                    break;
                case CTrendObiator.eEventId.xScActualRangeChanging:
                case CTrendObiator.eEventId.yScActualRangeChanging:
                    {
                        CVariantData d = (CVariantData)eventData;
                        // While a range is still changing, the events pass on without updating the
                        // curves.
                        if (eventData.EventId == (int)CTrendObiator.eEventId.xScActualRangeChanging)
                            m_pFireEvent.FireXScActualRangeChanging(ref pScale, d.GetValue1(), d.GetValue2());
                        else
                            m_pFireEvent.FireYScActualRangeChanging(ref pScale, d.GetValue1(), d.GetValue2());
                        RequestRefresh();
                    }
                    break;
                case CTrendObiator.eEventId.curveMoved:
                    {
                        CVariantDoubleData d = (CVariantDoubleData)eventData;
                        pCurve.DataChanged();
                        m_CurveList.DataChanged(ref pCurve);
                        // The five moved values pass to the event unchanged.
                        m_pFireEvent.FireCurveMoved(ref pCurve, d.GetValue1(), d.GetValue2(), d.GetValue3(), d.GetValue4(), d.GetValue5());
                        RequestRefresh();
                    }
                    break;
                case CTrendObiator.eEventId.curveAuxChanged:
                    m_pFireEvent.FireCurveAuxChanged(ref pCurve);
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.refresh:
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.curveXScaleChanged:
                    m_CurveList.DataChanged(ref pCurve);
                    m_CurveList.CheckYScaleAsXY(pCurve.GetYScale());
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.curveYScaleChanged:
                    m_CurveList.CurveYScaleChanged(ref pCurve);
                    m_CurveList.DataChanged(ref pCurve);
                    m_pFireEvent.FireCurveYScaleChanged(ref pCurve);
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.prioCurveChanged:
                    m_CurveList.PriorityChanged(ref pCurve);
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.curveTypeChanged:
                    m_CurveList.CurveTypeChanged(ref pCurve);
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.moveScale:
                    {
                        CScalePosition pos = ((CMoveScaleData)eventData).GetPosition();
                        m_ScaleList.MoveSizedScale(ref pScale, ref pos);
                        RequestLayout();
                    }
                    break;
                case CTrendObiator.eEventId.scVisibility:
                case CTrendObiator.eEventId.scaleTypeChanged:
                    RequestLayout();
                    break;
                case CTrendObiator.eEventId.scaleSharedX:
                    m_CurveList.SetSharedX(pScale, pScale.GetShared());
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.prioScaleChanged:
                    m_ScaleList.PriorityChanged(pScale);
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.dataChanged:
                case CTrendObiator.eEventId.dataSyncChanged:
                    if (pCurve != null)
                    {
                        pCurve.DataChanged();
                        m_CurveList.DataChanged(ref pCurve);
                        // Synchronous data also tells the curve list that a value was added,
                        // before the X scale handles its follow mode.
                        if (eventData.EventId == (int)CTrendObiator.eEventId.dataSyncChanged)
                        {
                            m_CurveList.CurveValueAdded(pCurve);
                        }
                        if (pCurve.GetXScale() != null)
                        {
                            pCurve.GetXScale().HandleFollowMode();
                        }
                    }
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.setCurveValue:
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.preDrawCurve:
                case CTrendObiator.eEventId.postDrawCurve:
                    // Raised only while Draw runs, with the curve's region as bounds.
                    if (m_pDrawDC != null && pCurve != null)
                    {
                        CCurveRegion r = pCurve.GetRegion();
                        if (eventData.EventId == (int)CTrendObiator.eEventId.preDrawCurve)
                            m_pFireEvent.FirePreDrawCurve(m_pDrawDC, pCurve, r.Left, r.Top, r.Width, r.Height);
                        else
                            m_pFireEvent.FirePostDrawCurve(m_pDrawDC, pCurve, r.Left, r.Top, r.Width, r.Height);
                    }
                    break;
                case CTrendObiator.eEventId.scTimeZoneChanged:
                    m_CurveList.XScaleTimeZoneChanged(pScale);
                    RequestRefresh();
                    break;
                case CTrendObiator.eEventId.scaleDrawTickText:
                    {
                        CTickTextData d = (CTickTextData)eventData;
                        string text = d.GetValue2();
                        if (pScale.GetScClass() == CTrendScale.eClass.xScale)
                            m_pFireEvent.FireXScaleTickText(pScale, d.GetValue1(), ref text);
                        else
                            m_pFireEvent.FireYScaleTickText(pScale, d.GetValue1(), ref text);
                        // The text goes to the handler by ref, and the text that comes back is
                        // written into the event data, so the scale draws what the handler
                        // returned.
                        d.SetValue2(text);
                    }
                    break;
                case CTrendObiator.eEventId.scaleMerge:
                    MergeScale(pScale);
                    RequestLayout();
                    break;
            }
            // Returns 0 for every event.
            return 0;
        }

        // the scale along the view's ruler: its reference scale, else the first X or Y scale across it
        private CTrendScale GetRulerScale()
        {
            if (m_pRuler.GetRefScale() != null)
            {
                return m_pRuler.GetRefScale();
            }
            bool vertical = m_pRuler.GetViewType() == enumRulerStyle.rsVerticalRuler;
            return vertical ? m_ScaleList.GetXScale(0) : m_ScaleList.GetYScale(0);
        }

        // a curve ruler belongs to its curve, the view's ruler to none
        private CTrendCurve FindRulerCurve(CLegendView pLegend)
        {
            // The view's ruler belongs to no curve; a ruler that matches no curve gives null as
            // well.
            if (pLegend == m_pRuler)
            {
                return null;
            }
            for (int i = 0; i < m_CurveList.GetCount(); i++)
            {
                CTrendCurve pCurve = m_CurveList.GetCurve(i);
                if (pCurve.GetRuler() == pLegend)
                {
                    return pCurve;
                }
            }
            return null;
        }

        // the curves of a scale dropped onto another scale move to that one
        private void MergeScale(CTrendScale pScale)
        {
            CTrendScale pMergeScale = pScale.GetMergeScale();
            // Nothing moves without a merge scale of the same class.
            if (pMergeScale == null || pMergeScale.GetScClass() != pScale.GetScClass())
            {
                return;
            }
            for (int i = 0; i < m_CurveList.GetCount(); i++)
            {
                CTrendCurve pCurve = m_CurveList.GetCurve(i);
                // A curve whose Y scale matches is moved there and not checked against X.
                if (pCurve.GetYScale() == pScale)
                {
                    pCurve.SetYScale(pMergeScale);
                }
                else if (pCurve.GetXScale() == pScale)
                {
                    pCurve.SetXScale(pMergeScale);
                }
            }
        }

        #endregion
    }
}
