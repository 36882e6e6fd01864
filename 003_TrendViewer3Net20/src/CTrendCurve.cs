/*
 * Represents one trend curve: its points live in a curve array, and its style, scale and symbol
 * settings sit in a curve-data object. It draws itself into a region that is clipped for the
 * duration of the draw. Draw paints the legend first, then any flood or envelope fill, then the
 * line through a formatter picked from the curve type. The line follows either a moving-average
 * preparation, cached and rebuilt when the band width changes, or a fresh XY preparation. Create
 * must run before data is used, because it registers the array and styles and allocates storage.
 * Pixel-to-value conversion, hit testing and auxiliary lines all work from the same region and the
 * current X and Y scales.
 */
using System;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
    public partial class CTrendCurve : CTrendObiator
    {
        /// <summary>
        /// Initial point capacity handed to m_CurveArray.Create, together with cDefGrowRate, when
        /// the curve is created.
        /// </summary>
        private const int cDefCount = 4096;

        /// <summary>
        /// Results of HitTest, returned cast to Int32; chNone (-1) means nothing was hit.
        /// </summary>
        public enum eCurveHit
        {
            chNone = -1,
            chLegend = 0,
            chCurve = 1,
            chCurvePoint = 2,
            chAuxLine = 3,
            chBinary = 4
        }

        /// <summary>
        /// Bit positions inside m_RtState; rtFloodEnable is bit 0.
        /// </summary>
        private enum eRtState
        {
            rtFloodEnable = 0,
        }

        /// <summary>
        /// Starts invalid; SetBinary and ResetBinary overwrite it and rebuild m_pFormatter from the
        /// new value.
        /// </summary>
        private enumCurveTypes m_Type = enumCurveTypes.tcInvalid;
        /// <summary>
        /// Draws the curve line; while it is null, Draw stops after the legend.
        /// </summary>
        private CCurveFormatter m_pFormatter;
        /// <summary>
        /// Created on the first flood draw, as an envelope formatter or a plain flood formatter
        /// depending on the envelope setting, and reused afterwards.
        /// </summary>
        private CFloodFormatter m_pFloodFormatter;

        private CCurveAuxLine m_AuxLine = new CCurveAuxLine();
        /// <summary>
        /// Rectangle used for drawing, clipping, legend hit tests and pixel/value conversion.
        /// </summary>
        private CCurveRegion m_Region = new CCurveRegion();
        /// <summary>
        /// Optional legend; when null, no legend is drawn and HitTest never reports chLegend.
        /// </summary>
        private CLegendView m_pLegend;
        private CLineStyle m_LineStyle = new CLineStyle();
        private CFillStyle m_FillStyle = new CFillStyle();
        private CStateTable m_StateTable = new CStateTable();

        /// <summary>
        /// Per-curve settings: scales, enabled and visible flags, band width, flood style, symbol
        /// and envelope options.
        /// </summary>
        private CCurveData m_CurveData = new CCurveData();
        /// <summary>
        /// Point storage (X, Y and state values) that every data, range and drawing call delegates
        /// to.
        /// </summary>
        private CTrendArray m_CurveArray = new CTrendArray();

        private TrendViewer.tvGraphicMode m_GraphicMode;

        /// <summary>
        /// Runtime flags addressed by eRtState bit positions.
        /// </summary>
        private CBitmask m_RtState = new CBitmask();

        /// <summary>
        /// Tells the flood preparation whether its cached points must be recomputed. It is set when
        /// the envelope preparation is rebuilt and when a flood range is split in two.
        /// </summary>
        private bool m_bNewFlood;
        /// <summary>
        /// Band width the cached envelope preparation was built with. DataChanged sets it to -1 so
        /// the next draw rebuilds the preparation.
        /// </summary>
        private int m_OldEnvBand;
        /// <summary>
        /// Band width the cached average preparation was built with; it is reset to -1 by
        /// DataChanged, like m_OldEnvBand.
        /// </summary>
        private int m_OldAvgBand;
        /// <summary>
        /// Cached envelope preparation, replaced whenever the band width differs from m_OldEnvBand.
        /// </summary>
        private CPrepareFlood m_pCurvePrepareEnv;
        /// <summary>
        /// Cached moving-average preparation, replaced whenever the band width differs from
        /// m_OldAvgBand.
        /// </summary>
        private CCurvePrepare m_pCurvePrepare;
        private readonly int cDefGrowRate = CValueArray<int>.cDefGrowRate;

        /// <summary>
        /// Builds a curve with no formatter or legend and an invalid type; Create still has to size
        /// the point storage.
        /// </summary>
        internal CTrendCurve(TrendViewer.tvGraphicMode mode)
            : base(1)
        {
            m_Type = enumCurveTypes.tcInvalid;

            m_pFormatter = null;
            m_pFloodFormatter = null;
            m_pLegend = null;

            m_GraphicMode = mode;
        }

        /// <summary>
        /// Same as the other constructor, but passes an instance id to the base class.
        /// </summary>
        internal CTrendCurve(Int16 instId, TrendViewer.tvGraphicMode mode)
            : base(1, instId)
        {
            m_Type = enumCurveTypes.tcInvalid;

            m_pFormatter = null;
            m_pFloodFormatter = null;
            m_pLegend = null;

            m_GraphicMode = mode;
        }

        /// <summary>
        /// Drops the formatter, flood formatter and legend references; the point array and cached
        /// preparations are kept.
        /// </summary>
        internal void Dispose()
        {
            m_pFormatter = null;
            m_pFloodFormatter = null;
            m_pLegend = null;
        }

        /// <summary>
        /// Invalidates both cached band widths so the next Draw rebuilds the average and envelope
        /// preparations even if the band width is unchanged.
        /// </summary>
        internal void DataChanged()
        {
            m_OldAvgBand = -1;
            m_OldEnvBand = -1;
        }


        /// <summary>
        /// Delegates to the curve array and reports success regardless of what the array did.
        /// </summary>
        internal bool WriteXValueToArray()
        {
            m_CurveArray.WriteXValueToArray();

            return true;
        }

        internal bool WriteYValueToArray()
        {
            m_CurveArray.WriteYValueToArray();

            return true;
        }

        internal bool WriteStateValueToArray()
        {
            m_CurveArray.WriteStateValueToArray();

            return true;
        }

        /// <summary>
        /// Flood drawing requires this bit; Create switches it on.
        /// </summary>
        internal bool GetFloodEnabled()
        {
            return m_RtState.IsSet((Int32)eRtState.rtFloodEnable);
        }

        internal void SetFloodEnabled(bool enable)
        {
            m_RtState.Set((Int32)eRtState.rtFloodEnable, enable);
        }

        internal void SetRegion(CCurveRegion region)
        {
            m_Region = region;
        }

        /// <summary>
        /// Draws only the top edge of the region, as a solid line; a pen width of 0 gives GDI+'s
        /// thinnest line.
        /// </summary>
        internal void DrawRegion(CTrendGraphics pdc, Color lineColor)
        {
            Pen pen = new Pen(lineColor, 0);
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            // Works on a copy, so the stored region is not changed.
            CRectEx rect = m_Region.Clone();
            pdc.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Top);

            pen.Dispose();
        }

        // creation -----------------------------------------------------
        internal bool Create(enumCurveTypes type, TypeCode xType)
        {
            // The type is set first, then the array and both styles are registered with this
            // curve, flood is enabled, and the storage is allocated last; the allocation result is
            // what Create reports.
            SetTypeTrendCurve(type);

            m_CurveArray.Register(this);
            m_FillStyle.Register((CTrendObiator)this);
            m_LineStyle.Register((CTrendObiator)this);

            SetFloodEnabled(true);

            return m_CurveArray.Create(cDefCount, cDefGrowRate, xType);
        }

        /// <summary>
        /// Creates a curve of the same type and X value type as the given one, then adopts its data
        /// settings and region and hides both auxiliary lines. Point values are not copied here;
        /// Copy appends them.
        /// </summary>
        internal bool Create(CTrendCurve curve)
        {
            CValueArray<double> xa = curve.m_CurveArray.GetXValues();
            // The X value type is read from the source's X array so the new array stores the same
            // kind of X values.
            if (!Create(curve.GetTypeTrendCurve(), xa.GetTypeValueArray())) {
              return false;
            }
            m_CurveData = curve.m_CurveData;
            m_Region = curve.m_Region;
            m_AuxLine.SetVisible((Int16)CCurveAuxLine.eAuxLine.alHorizontal, false);
            m_AuxLine.SetVisible((Int16)CCurveAuxLine.eAuxLine.alVertical, false);

            return true;
        }

        /// <summary>
        /// Grows the point storage by count entries via the curve array.
        /// </summary>
        internal bool Increase(Int32 count)
        {
            return m_CurveArray.Increase(count);
        }

        /// <summary>
        /// Appends count points, starting at pos, from another curve's array.
        /// </summary>
        internal void Copy(CTrendCurve curve, Int32 pos, Int32 count)
        {
            m_CurveArray.AddArray(curve.m_CurveArray, pos, count);
        }

        internal void ResetState()
        {
        }
        // update -------------------------------------------------------
        internal void Update()
        {
            CTrendScale xScale = GetXScale();

            CVariantValueRange valueRange = xScale.GetCurRange();
            if (valueRange.IsValid()) {
                m_CurveArray.SetCurXRange(valueRange);
            }
        }

        /// <summary>
        /// Draws legend, flood, then the curve line and auxiliary lines. When pXYCurve is given,
        /// this curve is plotted against that curve's array and Y scale, and flood and average are
        /// skipped.
        /// </summary>
        internal void Draw(CTrendGraphics pdc, CTrendCurve pXYCurve)
        {
            CRectEx rect = m_Region.Clone();
            CTrendScale xScale = GetXScale();
            CTrendScale yScale = GetYScale();

            CScaleRegion scRegion = xScale.GetRegion();
            bool rotated = scRegion.GetRotated();
            CRectEx dataRect = scRegion.GetTrendRect();

            if (m_pLegend != null)
            {
                bool drawRuler = true;

                // With ruler view sync on, the legend is drawn only if the curve itself will be
                // drawn: a formatter exists, the curve is active and it has points.
                if (GetRulerViewSync())
                {
                    drawRuler = (m_pFormatter != null && IsActive() && !IsEmpty());
                }


                if (drawRuler)
                {
                    m_pLegend.SetRotated(rotated);
                    m_pLegend.Draw(pdc, rect, dataRect);
                }
            }

            // Empty or inactive curves, or those without a formatter, stop here after the legend,
            // so PreDrawCurve and PostDrawCurve are not called.
            if (IsEmpty()) {
                return;
            }

            if(m_pFormatter == null || !IsActive()) {
                return;
            }

            PreDrawCurve();

            CRectEx drawingRect = rect.Clone();
            drawingRect.Inflate(1, 1);

            Region formerClipRgn = null;
            Region newClipRgn = new System.Drawing.Region();

            // Keeps the caller's clip so it can be restored once the curve is drawn.
            newClipRgn = pdc.Clip;

            // set drawing area for the curve itself
            formerClipRgn = new Region(drawingRect.CloneAsRectangle());
            // Confines all curve, flood and auxiliary-line drawing to the enlarged curve
            // rectangle.
            pdc.Clip = formerClipRgn;

            CCurveSegments mySegments = new CCurveSegments();
            CCurveSegments xSegments = m_CurveArray.GetXSegments();

            // flood
            if (pXYCurve == null && IsFlood())
            {
                DrawFlood(pdc, rect);
            }
            // average
            if(pXYCurve == null && GetAverage() && GetDrawAverage())
            {
                bool dataChanged = false;

                // Rebuilds the preparation only when the band width changed. For example, going
                // from band 5 to 10 creates a CPrepareAverage for 10, stores 10 and passes
                // dataChanged = true; the next draw at 10 reuses it with false.
                if(m_OldAvgBand != m_CurveData.GetBandWidth())
                {
                    if(m_pCurvePrepare != null) {
                        m_pCurvePrepare = null;
                    }
                    m_pCurvePrepare = new CPrepareAverage(m_CurveArray, m_CurveData.GetBandWidth());
                    m_OldAvgBand = m_CurveData.GetBandWidth();
                    dataChanged = true;
                }

                CVariantValueRange xValueRange = xScale.GetCurRange();

                // Prepares the averaged points for the visible X range, then projects them into
                // the region without a second Y scale.
                m_pCurvePrepare.PrepareForDraw(xValueRange, dataChanged);
                m_pCurvePrepare.CalcProjection(rect, xScale, yScale, null);

                m_pFormatter.Draw(pdc, ref m_LineStyle, ref m_FillStyle, m_CurveData, m_pCurvePrepare, ref m_StateTable);

                // Auxiliary lines take the averaged projection, so they follow the averaged curve
                // rather than the raw points.
                m_AuxLine.Draw(pdc, rect, m_pCurvePrepare.GetProjection(), m_CurveData.GetSymbol());
            }
            // normal
            else {
                CCurvePrepare pPrepare = null;
                
                // A fresh XY preparation is built on every draw; unlike the average, nothing is
                // cached.
                CPrepareXY pPrepareXY = new CPrepareXY(m_CurveArray);
                pPrepare = pPrepareXY;


                CTrendScale pXYYScale = null;
                // In XY mode, the other curve's array is attached to the preparation and its Y
                // scale is passed as the extra scale for the projection.
                if(pXYCurve != null) {
                    CCurveArray pXYCurveArray = pXYCurve.GetCurveArray();
                    pPrepareXY.AttachXY(ref pXYCurveArray);
                    pXYYScale = pXYCurve.GetYScale();
                }

                pPrepare.CalcProjection(rect, xScale, yScale, pXYYScale);

                // When the envelope is being drawn (envelope on and more visible points than the
                // threshold), the raw line is left out and only the envelope from DrawFlood shows.
                // For example, with threshold 1000 and 5000 visible points, the line is skipped;
                // auxiliary lines are still drawn.
                if (!GetDrawEnvelope()) {
                    m_pFormatter.Draw(pdc, ref m_LineStyle, ref m_FillStyle, m_CurveData, pPrepare, ref m_StateTable);
                }

                m_AuxLine.Draw(pdc, rect, pPrepare.GetProjection(), m_CurveData.GetSymbol());

                pPrepare = null;
            }
            
            // Frees the temporary clip region and puts back the caller's clip.
            formerClipRgn.Dispose();

            pdc.Clip = newClipRgn;

            PostDrawCurve();
        }

        /// <summary>
        /// Takes the activity state from before a change. When activity really changed, it tells
        /// both scales whether a curve now refers to them (!oldActive equals the new state). It
        /// then triggers a visibility update if either scale has automatic visibility, or a plain
        /// refresh otherwise.
        /// </summary>
        internal void SetScaleRef(bool oldActive)
        {
            bool active = IsActive();
            if(oldActive == active) {
                return;
            }

            CTrendScale pXScale = m_CurveData.GetXScale();
            CTrendScale pYScale = m_CurveData.GetYScale();

            pXScale.SetCurveRef(!oldActive);
            pYScale.SetCurveRef(!oldActive);

            if(pXScale.GetAutoVisible() || pYScale.GetAutoVisible()) {
                ScVisibilityChanged();
            }
            else {
                Refresh();
            }
        }

        // set, get -----------------------------------------------------
        internal void SetActive(bool enable)
        {
            // Activity is read before the flags change so SetScaleRef can detect the transition.
            bool active = IsActive();
            m_CurveData.SetEnabled(enable);
            m_CurveData.SetVisible(enable);
            SetScaleRef(active);
        }

        /// <summary>
        /// Turns the curve into a binary curve. It installs a binary hysteresis on Y, marks the Y
        /// scale binary, disables moving, both auxiliary lines, envelope and average, and builds a
        /// step-right formatter for tcBinary.
        /// </summary>
        internal void SetBinary()
        {
            CBinaryHisterese binary = new CBinaryHisterese();
            CVariantValueHisterese hist = (CVariantValueHisterese)binary;
            m_CurveArray.SetYHisterese(ref hist);
            m_CurveData.SetYScaleBinary(true);
            SetMoveable(0);
            SetAuxVisible((Int16)CCurveAuxLine.eAuxLine.alHorizontal, false);
            SetAuxVisible((Int16)CCurveAuxLine.eAuxLine.alVertical, false);
            SetEnvelope(false);
            SetAverage(false);
            m_pFormatter = null;
            m_Type = enumCurveTypes.tcBinary;

            m_pFormatter = CreateFormatter(m_Type);
        }

        /// <summary>
        /// Undoes the binary setup: removes the hysteresis and calibration and switches to a linear
        /// formatter. The type becomes tcLinear whatever it was before, and the moving,
        /// auxiliary-line, envelope and average settings cleared by SetBinary stay cleared.
        /// </summary>
        internal void ResetBinary()
        {
            m_CurveArray.DeleteHisterese();
            m_CurveArray.ResetCalibrate();
            m_CurveData.SetYScaleBinary(false);
            m_pFormatter = null;
            m_Type = enumCurveTypes.tcLinear;
            m_pFormatter = CreateFormatter(m_Type);
        }

        /// <summary>
        /// A curve counts as active only when it is both enabled and visible.
        /// </summary>
        internal bool IsActive()
        {
            return GetEnabled() && GetVisible();
        }

        internal CCurveRegion GetRegion()
        {
            return m_Region;
        }

        internal bool IsEmpty()
        {
            return m_CurveArray.IsEmpty();
        }

        // auxiliary lines
        internal CCurveAuxLine GetAuxLine()
        {
            return m_AuxLine;
        }

        /// <summary>
        /// Converts the pixel position into curve values through the current projection and moves
        /// the given auxiliary line there.
        /// </summary>
        internal void SetAuxLine(Int32 lineId, Point point)
        {
            CVariantValue<double> xValue = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> yValue = new CVariantValue<double>(TypeCode.Empty);

            CalcCurveValue(point, ref xValue, ref yValue);

            CVariantValue<double> value2 = new CVariantValue<double>(yValue);
            m_AuxLine.SetValue(lineId, xValue, value2);
        }
        // data
        internal CCurveArray GetCurveArray()
        {
            return m_CurveArray;
        }

        /// <summary>
        /// A non-null curve makes this array use that curve's X values; null ends the sharing.
        /// </summary>
        internal void SetSharedX(ref CTrendCurve pCurve)
        {
            if(pCurve != null) {
                CCurveArray ca = pCurve.m_CurveArray;
                m_CurveArray.SetSharedX(ref ca);
            }
            else {
                m_CurveArray.FreeSharedX();
            }
        }

        internal bool GetXRange(ref CVariantValueRange xRange)
        {
            return m_CurveArray.GetXRange(ref xRange);
        }

        internal bool GetYRange(ref CVariantValueRange yRange)
        {
            return m_CurveArray.GetYRange(ref yRange);
        }

        internal bool GetXYRange(ref CVariantValueRange xRange, ref CVariantValueRange yRange)
        {
            return m_CurveArray.GetXYRange(ref xRange, ref yRange);
        }

        /// <summary>
        /// Fills the ranges with the data's X and Y extent, each intersected with the corresponding
        /// scale's current range, so only the visible part is reported.
        /// </summary>
        internal void GetIntersectXYRange(ref CVariantValueRange xRange, ref CVariantValueRange yRange)
        {
            CTrendScale pXScale = GetXScale();
            CTrendScale pYScale = GetYScale();

            CVariantValueRange xRangeCur = pXScale.GetCurRange();
            CVariantValueRange yRangeCur = pYScale.GetCurRange();

            m_CurveArray.GetXYRange(ref xRange, ref yRange);

            xRange.Intersect(xRangeCur);
            yRange.Intersect(yRangeCur);
        }


        // editing -----------------------------------------------------
        internal void Clear()
        {
            m_CurveArray.Clear();
        }

        /// <summary>
        /// Moves the curve without persisting the move.
        /// </summary>
        internal void Move(CVariantValue<double> xValue, CVariantValue<double> yValue)
        {
            Move(xValue, yValue, false);
        }

        internal void Move(CVariantValue<double> xValue, CVariantValue<double> yValue, bool persist)
        {
            m_CurveArray.Move(xValue, yValue, persist);
        }

        /// <summary>
        /// The array's result is narrowed to Int16.
        /// </summary>
        internal Int16 GetValue(Int32 pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<Int32> state)
        {
            return (Int16)m_CurveArray.GetValue(pos, ref xValue, ref yValue, ref state);
        }

        internal void SetValue(Int32 pos, CVariantValue<double> xValue, CVariantValue<double> yValue, CVariantValue<Int32> state)
        {
            m_CurveArray.SetValue(pos, xValue, yValue, state);
        }

        internal Int32 GetSyncCount()
        {
            return m_CurveArray.GetSyncCount();
        }

        internal void CreateTestData(ref CCurvePolynom polynom)
        {
            m_CurveArray.CreateTestData(ref polynom);
        }

        // sonstige
        internal bool IsScAssigned()
        {
            // True only when both an X scale and a Y scale are assigned in the curve data.
            return (m_CurveData.GetXScale() != null && m_CurveData.GetYScale() != null);
        }

        /// <summary>
        /// Checks, in order: the legend (only when it has a non-negative position), then the curve
        /// (only when it is moveable or binary), then any visible auxiliary line. data is reset to
        /// 0 and, for an auxiliary-line hit, receives the line's index.
        /// </summary>
        internal Int32 HitTest(Point point, ref Int32 data, ref Int32 pointsInRange, ref bool looseHit, uint nFlags)
        {
            data = 0;
            Point legendPos;
            if (m_pLegend != null)
            {
                legendPos = m_pLegend.GetPosition(-1);
                if(legendPos.X > -1 && legendPos.Y > -1)
                {
                    if (m_pLegend.HitTest(point, m_Region) != -1)
                    {
                        return (Int32)eCurveHit.chLegend;
                    }
                }
            }

            short moveable = GetMoveable();
            if (GetMoveable() > 0 || m_Type == enumCurveTypes.tcBinary)
            {
                CCurveHitHandler curveSearch = new CCurveHitHandler(this);
                int hit = (Int32)curveSearch.HitTest(point, ref data, ref pointsInRange, ref looseHit);

                // A plain curve hit becomes the Ctrl variant when MK_CONTROL is in nFlags, and the
                // Shift variant otherwise.
                if(hit > 0 && hit == (Int32)CCurveProjectionSegments.eHitPoint.hpCurve)
                {
                    hit = ((nFlags & CMouseHandler.MK_CONTROL) != 0) 
                        ? (Int32)CCurveProjectionSegments.eHitPoint.hpCurveCtrl 
                        : (Int32)CCurveProjectionSegments.eHitPoint.hpCurveShift;
                }

                // For a binary curve, any curve hit is reported as chBinary, whatever the move
                // mode.
                if(m_Type == enumCurveTypes.tcBinary)
                {
                    if (hit == (Int32)CCurveProjectionSegments.eHitPoint.hpCurveShift || hit == (Int32)CCurveProjectionSegments.eHitPoint.hpCurveCtrl)
                    {
                        return (Int32)eCurveHit.chBinary;
                    }
                }

                // Ctrl selects a single point only when points may be moved (mcAll or mcPoints).
                if (hit == (Int32)CCurveProjectionSegments.eHitPoint.hpCurveCtrl)
                {
                    if(moveable == (Int16)CCurveData.eCurveMove.mcAll || moveable == (Int16)CCurveData.eCurveMove.mcPoints)
                    {
                        return (Int32)eCurveHit.chCurvePoint;
                    }
                }

                // The whole curve is selected by a non-Ctrl hit under mcAll or mcCurve, or by a
                // Ctrl hit under mcCurve. Example: mode mcPoints without Ctrl matches neither
                // rule, so the test falls through to the auxiliary lines.
                if(hit == (Int32)CCurveProjectionSegments.eHitPoint.hpCurveShift && (moveable == (Int16)CCurveData.eCurveMove.mcAll || moveable == (Int16)CCurveData.eCurveMove.mcCurve)
                    || hit == (Int32)CCurveProjectionSegments.eHitPoint.hpCurveCtrl && moveable == (Int16)CCurveData.eCurveMove.mcCurve)
                {
                    return (Int32)eCurveHit.chCurve;
                }
            }

            if(GetAuxVisible((Int16)CCurveAuxLine.eAuxLine.alHorizontal) || GetAuxVisible((Int16)CCurveAuxLine.eAuxLine.alVertical)) {
                data = m_AuxLine.HitTest(point);
                if(data >= 0) {
                    return (Int32)eCurveHit.chAuxLine;
                }
            }

            return (Int32)eCurveHit.chNone;
    }

        /// <summary>
        /// Builds a projection from the region and current scales on every call and maps the pixel
        /// back to X and Y values; it always returns true.
        /// </summary>
        internal bool CalcCurveValue(Point point, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue)
        {
            CTrendScale pXScale = GetXScale();
            CTrendScale pYScale = GetYScale();
            CRectEx dataRect = m_Region;
            CCurveProjection projection = new CCurveProjection();
            projection.CalcProjection(dataRect, pXScale, pYScale, null);
            projection.PixelToValue(point, ref xValue, ref yValue);

            return true;
        }

        /// <summary>
        /// Wraps the value conversion and stores a copy of the Y value with X in curveValue.
        /// </summary>
        internal bool CalcCurveValue(Point point, ref CCurveValue curveValue)
        {
            CVariantValue<double> xValue = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> yValue = new CVariantValue<double>(TypeCode.Empty);

            bool success = CalcCurveValue(point, ref xValue, ref yValue);

            CVariantValue<double> holdy = new CVariantValue<double>(yValue);
            curveValue.Set(xValue, holdy);

            return success;
        }

        /// <summary>
        /// Inverse of CalcCurveValue: the values are projected to a pixel with a freshly built
        /// projection; it always returns true.
        /// </summary>
        internal bool CalcPixelValue(CVariantValue<double> xValue, CVariantValue<double> yValue, ref Point point)
        {
            CTrendScale pXScale = GetXScale();
            CTrendScale pYScale = GetYScale();
            CRectEx dataRect = m_Region;
            CCurveProjection projection = new CCurveProjection();
            projection.CalcProjection(dataRect, pXScale, pYScale, null);
            point = projection.ValueToPixel(xValue, yValue);

            return true;
        }

        /// <summary>
        /// The visible point count is idxLast - idxFirst over the current X range, or 0 when the
        /// array reports -1. For example, indices 100..1600 give 1500, and the envelope is drawn if
        /// it is enabled and 1500 exceeds the threshold.
        /// </summary>
        internal bool GetDrawEnvelope()
        {
            Int32 idxFirst = 0;
            Int32 idxLast = 0;
            Int32 count = 0;

            if (m_CurveArray.GetCurXValueRange(ref idxFirst, ref idxLast) == -1){
                count = 0;
            }
            else{
                count = idxLast-idxFirst;
            }

            return(GetEnvelope() && count > GetEnvelopeThreshold());
        }

        internal bool GetDrawAverage()
        {
            // Without the threshold option, an enabled average is always drawn.
            if(GetAverage() && !GetAverageWithThreshold()) {
                return true;
            }

            Int32 idxFirst = 0;
            Int32 idxLast = 0;
            Int32 count = 0;
            
            if(m_CurveArray.GetCurXValueRange(ref idxFirst, ref idxLast) == -1) {
                count = 0;
            }
            else {
                count = idxLast-idxFirst;
            }

            // With the threshold option, the average uses the envelope threshold, so both features
            // switch on at the same point count.
            return GetAverage() && count > GetEnvelopeThreshold();
        }

        internal CTrendScale GetOldXScale()
        {
            return m_CurveData.GetOldXScale();
        }

        internal void SetOldXScale(CTrendScale pScale)
        {
            m_CurveData.SetOldXScale(pScale);
        }

        internal CTrendScale GetOldYScale()
        {
            return m_CurveData.GetOldYScale();
        }

        internal void SetOldYScale(CTrendScale pScale)
        {
            m_CurveData.SetOldYScale(pScale);
        }

        internal bool IsFloodStyleCurve()
        {
            return m_CurveData.IsFloodStyleCurve;
        }

        internal bool IsFloodStyleValue()
        {
            return m_CurveData.IsFloodStyleValue;
        }

        internal bool IsFloodStyleNone()
        {
            return m_CurveData.IsFloodStyleNone;
        }

        internal enumCurveSymbols GetSymbolValue()
        {
            return m_CurveData.GetSymbolValue();
        }

        internal void SetSymbolValue(enumCurveSymbols symbolId)
        {
            m_CurveData.SetSymbolValue(symbolId);
        }

        internal string GetUserSymbol()
        {
            return m_CurveData.GetUserSymbol();
        }

        internal void SetUserSymbol(string strValue)
        {
            m_CurveData.SetUserSymbol(strValue);
        }

        internal bool GetDrawSymbolAlways()
        {
            return m_CurveData.GetDrawSymbolAlways();
        }

        internal void SetDrawSymbolAlways(bool bValue)
        {
            // The symbol options repaint immediately; SetRulerViewSync below does not.
            m_CurveData.SetDrawSymbolAlways(bValue);
            Refresh();
        }

        internal bool GetDrawSymbolWithCurveColor()
        {
            return m_CurveData.GetDrawSymbolWithCurveColor();
        }

        internal void SetDrawSymbolWithCurveColor(bool bValue)
        {
            m_CurveData.SetDrawSymbolWithCurveColor(bValue);
            Refresh();
        }

        internal bool GetRulerViewSync()
        {
            return m_CurveData.GetRulerViewSync();
        }

        internal void SetRulerViewSync(bool enable)
        {
            m_CurveData.SetRulerViewSync(enable);
        }

        internal void SetMousePoint(Point newValue)
        {
            m_CurveData.SetMousePoint(newValue);
        }

        internal void SetToolTipWindow(CTooltip toolTip)
        {
            m_CurveData.SetToolTipWindow(toolTip);
        }

        internal bool IsSetTempYValue()
        {
            return m_CurveArray.IsSetTempYValue();
        }

        /// <summary>
        /// Maps a curve type to its formatter. Linear and any unlisted type get a linear formatter
        /// built with the graphic mode; the step types get the matching step formatter, and binary
        /// uses the step-right one.
        /// </summary>
        private CCurveFormatter CreateFormatter(enumCurveTypes type)
        {
            CCurveFormatter pFormatter = null;

            switch(type) {
                case enumCurveTypes.tcLinear:
                    pFormatter = new CLinearFormatter(m_GraphicMode);
                    break;

                case enumCurveTypes.tcStepsLeft:
                    pFormatter = new CStepLeftFormatter();
                    break;

                case enumCurveTypes.tcStepsMiddle:
                    pFormatter = new CStepMidFormatter();
                    break;

                case enumCurveTypes.tcStepsRight:
                    pFormatter = new CStepRightFormatter();
                    break;

                case enumCurveTypes.tcBinary:
                    pFormatter = new CStepRightFormatter();
                    break;

                default:
                    pFormatter = new CLinearFormatter(m_GraphicMode);
                    break;
            }

            return pFormatter;
        }

        // flood --------------------------------------------------------
        private bool FloodCurveAllowed(CTrendCurve curve)
        {
            CTrendScale pYScale = curve.GetYScale();
            if(pYScale.GetStripCharts() != enumStripChartsStyle.scNoStripCharts && pYScale != GetYScale()) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Flood is active when the flood flag is set and either a flood style is chosen or the
        /// envelope is due. For curve-style flood with a partner curve, the partner must be active;
        /// without a partner, the style alone counts.
        /// </summary>
        private bool IsFlood()
        {
            bool flood = GetFloodStyle() != CCurveData.enumFloodStyle.fsNone;

            if(GetFloodStyle() == CCurveData.enumFloodStyle.fSCurve) {
                CTrendCurve pFloodCurve = GetFloodCurve();
                if(pFloodCurve != null) {
                    flood = pFloodCurve.IsActive();
                }
            }

            return GetFloodEnabled() && (flood || GetDrawEnvelope());
        }

        /// <summary>
        /// Chooses envelope, curve-to-curve or curve-to-value fill. It returns false only when
        /// curve-style flood has no partner curve; an empty partner is treated as nothing to draw.
        /// </summary>
        private bool DrawFlood(CTrendGraphics pdc, CRectEx curveRect)
        {
            if(!IsFlood()) {
                return true;
            }

            CTrendScale xScale = GetXScale();
            CVariantValueRange xValueRange = xScale.GetCurRange();

            if(GetEnvelope()) {
                if(m_pFloodFormatter == null) {
                    m_pFloodFormatter = new CEnvelopeFormatter();
                }
                m_pFloodFormatter.SetFormatter(m_pFormatter, null);

                // The envelope preparation is rebuilt only on a band-width change, and m_bNewFlood
                // passes that on so cached points are recomputed.
                if(m_OldEnvBand != m_CurveData.GetBandWidth()) {
                    m_pCurvePrepareEnv = new CPrepareEnvelope(m_CurveArray, m_CurveData.GetBandWidth());
                    m_OldEnvBand = m_CurveData.GetBandWidth();
                    m_bNewFlood = true;
                }
                else {
                    m_bNewFlood = false;
                }

                m_pCurvePrepareEnv.CalcProjection(curveRect, xScale, GetYScale());
                DrawFlood(pdc, xValueRange, ref m_pCurvePrepareEnv);
            }
            else {
                if(m_pFloodFormatter == null) {
                    m_pFloodFormatter = new CFloodFormatter();
                }

                if(GetFloodStyle() == CCurveData.enumFloodStyle.fSCurve) {
                    m_pFloodFormatter.SetFloodCurve(true);

                    CTrendCurve pFloodCurve = GetFloodCurve();
                    if(pFloodCurve == null) {
                        return false;
                    }
                    if(pFloodCurve.IsEmpty()) {
                        return true;
                    }

                    // Curve flood fills between this curve and the partner; each side uses its own
                    // formatter and scales, and only the X range both curves cover, as found by
                    // GetCurveRange, is filled.
                    m_pFloodFormatter.SetFormatter(m_pFormatter, pFloodCurve.m_pFormatter);

                    CPrepareFloodCurve prepareCurve = new CPrepareFloodCurve(m_CurveArray, pFloodCurve.m_CurveArray);
                    prepareCurve.CalcProjection(curveRect, xScale, GetYScale(), pFloodCurve.GetXScale(), pFloodCurve.GetYScale());

                    CVariantValueRange floodRange = new CVariantValueRange();
                    if(prepareCurve.GetCurveRange(xValueRange, ref floodRange)) {
                        CPrepareFlood pPrepare = prepareCurve;
                        DrawFlood(pdc, floodRange, ref pPrepare);
                    }
                }
                else {
                    // Value flood fills between the curve and the fixed Y value from
                    // GetFloodYValue, with a linear formatter drawing the baseline.
                    CLinearFormatter linearFormatter = new CLinearFormatter(m_GraphicMode);
                    m_pFloodFormatter.SetFloodCurve(false);
                    m_pFloodFormatter.SetFormatter(m_pFormatter, linearFormatter);

                    CPrepareFloodValue prepareValue = new CPrepareFloodValue(m_CurveArray, GetFloodYValue());
                    prepareValue.CalcProjection(curveRect, xScale, GetYScale());

                    CPrepareFlood pPrepare = prepareValue;
                    DrawFlood(pdc, xValueRange, ref pPrepare);
                }
            }

            return true;
        }

        /// <summary>
        /// Draws the fill in one piece if the formatter accepts the point count. Otherwise it
        /// halves the range and recurses on each half with recalculation forced, then restores the
        /// saved point count. For example, a range the formatter rejects is split in two, and each
        /// half is split again until every piece fits.
        /// </summary>
        private bool DrawFlood(CTrendGraphics pdc, CVariantValueRange range, ref CPrepareFlood curvePrepare)
        {
            if(m_pFloodFormatter == null) {
                return false;
            }

            int curvePoints = curvePrepare.GetCurvePoints(range, m_bNewFlood);
            if(m_pFloodFormatter.IsAllOfAPiece(curvePoints)) {
                curvePrepare.PrepareForDraw(range, m_bNewFlood);
                m_pFloodFormatter.Draw(pdc, ref m_LineStyle, ref m_FillStyle, m_CurveData, curvePrepare, m_CurveData.GetEnvelope());
            }
            else {
                int savedPoints = curvePrepare.GetCurvePoints(range, m_bNewFlood);

                CVariantValueRange firstRange = new CVariantValueRange();
                CVariantValueRange secondRange = new CVariantValueRange();
                range.Divide(ref firstRange, ref secondRange);

                m_bNewFlood = true;
                DrawFlood(pdc, firstRange, ref curvePrepare);
                DrawFlood(pdc, secondRange, ref curvePrepare);

                curvePrepare.SetCurvePoints(savedPoints);
            }

            return true;
        }

        internal void DefineSymbol(ref CVariantValue<double> pXPoints, ref  CVariantValue<double> pYPoints, ref CVariantValue<double> pNrPoints, int nrLines)
        {
            return;
        }

        internal Int32 DataExchange(CSubject pSubject, CEventData eventId)
        {
            return 0;
        }
    }
}
