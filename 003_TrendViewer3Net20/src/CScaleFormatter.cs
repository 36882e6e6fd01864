/*
 * Draws one axis of a trend chart: an optional overview bar, a legend line, and a baseline with
 * major and minor ticks and their labels, or a bare 0/1 scale when the data is binary. It then
 * shows any pending tooltip. Draw is the entry point. It sets the orientation flags in a shared
 * bitmask, derives the sub-rectangles, and calls DrawOverviewBar, DrawLegend and DrawScale (or
 * DrawBinScale), then DrawTooltip. DrawScale must run its steps in order: formats, then
 * InitRaster, then SetIntervall, CalcTicksSize, CalcTicks, DrawTicks, CalcTicksText and
 * DrawTicksText. Each step reads fields the one before it filled. Derived classes supply the
 * raster setup, the automatic text format and the value-to-text conversion.
 */
namespace TrendViewer3.Net20
{
    using LANTAVIA;
    using LANTAVIA.Libraries.Core;
    using LANTAVIA.Libraries.Core.Generic;
    using LANTAVIA.Libraries.TrendLib;
    using LANTAVIA.Libraries.TrendLib.MfcLib;
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;

    /// <summary>
    /// Abstract base for scale drawing. A derived class supplies InitRaster, SetTextFormat and
    /// GetFormattetText, and may override GetLegendEdgesText. Everything else works on the fields
    /// those overrides leave behind.
    /// </summary>
    internal abstract class CScaleFormatter
    {
        /// <summary>
        /// Relative raster sizes for the three tick levels. The same ratios 0.75 and 0.5 appear as
        /// literals in CalcTicksSize for the two sub-tick heights.
        /// </summary>
        internal const int MAIN_RASTER_SIZE = 1;
        internal const double DEVIDER_RASTER_SIZE = 0.5;
        internal const double BESIDE_RASTER_SIZE = 0.75;
        /// <summary>
        /// Value span that the scale width is mapped onto. SetIntervall divides the pixel width by
        /// it.
        /// </summary>
        private double m_DeltaRes;
        private double m_LowScaleVal;
        private double m_HighScaleVal;
        private double m_MainGrid;
        /// <summary>
        /// Pixels per value unit, or per decade on the logarithmic path of GetNextXPos, which
        /// multiplies a log10 difference by it.
        /// </summary>
        private double m_Intervall;
        /// <summary>
        /// Tick label container. CalcTicksText creates it on first use, DrawTicksText paints it,
        /// and DrawScale clears it after each draw so labels do not accumulate.
        /// </summary>
        private CTicksText m_pTTList;
        private int m_HTextAlign;
        protected LANTAVIA.Libraries.TrendLib.TimeZoneInfo m_TimeZoneInfo;
        /// <summary>
        /// Visible range ends. They bound which ticks are kept, anchor the value-to-pixel mapping
        /// and drive the tooltip interpolation.
        /// </summary>
        protected internal double m_MinRange;
        protected internal double m_MaxRange;
        protected internal bool m_bIsTimeScale;
    
        private CTrendObiator m_TrendObiator;

        /// <summary>
        /// Stays at -1 until AddTickArray places a tick exactly on the left edge of the bounds;
        /// that tick's value is then stored here.
        /// </summary>
        private double m_LeftTick = -1.0;
        /// <summary>
        /// Ticks of the current draw, each stored with coordinates relative to the scale rectangle.
        /// DrawScale and DrawBinScale clear it before rebuilding.
        /// </summary>
        private CTicksArray m_TicksArray = new CTicksArray();
        /// <summary>
        /// Flag bits read and written by the Get/Set pairs below. The bit indexes used there match
        /// the eState values.
        /// </summary>
        private LANTAVIA.Libraries.CBitmask m_State = new LANTAVIA.Libraries.CBitmask();
        private string m_TextFormat = string.Empty;
        private string m_TooltipFormat = string.Empty;
        protected internal CTicks m_Ticks = new CTicks();
        /// <summary>
        /// Full legend text when the drawn legend had to be shortened with "...". It is shown by
        /// the legend and scale-data tooltips.
        /// </summary>
        protected string m_LegendToolText = string.Empty;
    
        /// <summary>
        /// DrawScale calls this after the formats are set and before SetIntervall, which reads
        /// m_DeltaRes. Ticks are drawn only if a usable span is in place by then.
        /// </summary>
        protected internal abstract void InitRaster(CRectEx rcBound, CScaleRange range, CScaleData scaleData, CScalePosition position);
        protected internal abstract void SetTextFormat(CScaleRange range, CTrendStyle trendStyle);
        /// <summary>
        /// Used both for tick labels, with GetFormat, and for tooltip values, with
        /// GetTooltipFormat.
        /// </summary>
        protected internal abstract string GetFormattetText(double value, string formatString);

        protected LANTAVIA.Libraries.TrendLib.TimeZoneInfo GetTimeZoneInfo()
        {
            return this.m_TimeZoneInfo;
        }

        /// <summary>
        /// Draws one vertical stroke per stored tick. Each stored point is shifted back into
        /// absolute coordinates with rect.Left and rect.Top. The tick height carries a sign from
        /// CalcTicks, so strokes grow away from the baseline on either side.
        /// </summary>
        protected internal void DrawTicks(CTrendGraphics pdc, CRectEx rect, Color color, bool bIsOvBar)
        {
            Pen pen = new Pen(color);
            pen.DashStyle = DashStyle.Solid;
            // Consecutive ticks that round to the same pixel column are drawn only once. The first
            // of them decides the stroke length.
            int lastX = -1;
            for (int i = 0; i < this.m_TicksArray.Count; i++)
            {
                CTicksArray tick = this.m_TicksArray[i];
                Point point = tick.GetPoint();
                point.X += rect.Left;
                point.Y += rect.Top;
                // Without an overview bar the stroke starts one pixel off the baseline: above it
                // when side-shifted, where the baseline sits on Bottom, and below it otherwise,
                // where the baseline sits on Top.
                if (!bIsOvBar)
                {
                    if (this.GetSideShifted())
                    {
                        point.Y--;
                    }
                    else
                    {
                        point.Y++;
                    }
                }
                if (lastX != point.X)
                {
                    pdc.DrawLine(pen, point.X, point.Y, point.X, point.Y + tick.GetTickHeight());
                }
                lastX = point.X;
            }
        }

        /// <summary>
        /// Records a tick only when CheckDrawRange places its value inside m_MinRange..m_MaxRange.
        /// Ticks that CalcTicks generates below the first main tick or beyond the last are silently
        /// dropped here.
        /// </summary>
        protected internal void AddTickArray(CRectEx rcBounds, int yValue, double actTick, short tickID, int tickHeight)
        {
            if (this.CheckDrawRange(this.m_MinRange, this.m_MaxRange, actTick))
            {
                int nextXPos = this.GetNextXPos(rcBounds, actTick, this.GetLogarithmic(), this.GetMirrored());
                // A tick that maps exactly onto the left edge becomes the left tick. For a
                // mirrored scale that edge corresponds to the range end rather than its start.
                if (nextXPos == rcBounds.Left)
                {
                    this.SetLeftTick(actTick);
                }
                // Coordinates are stored relative to rcBounds, so DrawTicks and CalcTicksText can
                // re-add whatever rectangle they are given.
                CTicksArray item = new CTicksArray((nextXPos - rcBounds.Left), (yValue - rcBounds.Top), tickID, tickHeight, actTick);
                this.m_TicksArray.Add(item);
            }
        }

        /// <summary>
        /// Maps a value to an x pixel by scaling its distance from m_MinRange by m_Intervall and
        /// rounding half up. For example, Left 100, MinRange 0, Intervall 2.5 and tick 10 give 100
        /// + (int)(25.5) = 125. Mirrored with Right 300, the same tick gives 300 - 25 = 275.
        /// </summary>
        protected internal int GetNextXPos(CRectEx rcBounds, double actTick, bool isLogarithmic, bool isMirrored)
        {
            int origin = rcBounds.Left;
            int direction = 1;
            if (isMirrored)
            {
                direction = -1;
                origin = rcBounds.Right;
            }
            // On the logarithmic path the distance is measured in decades (log10). Non-positive
            // ticks, for which log10 is undefined, fall through to the linear formula.
            if (isLogarithmic & (actTick > 0.0))
            {
                return (origin + (direction * ((int) (((Math.Log10(actTick) - Math.Log10(this.m_MinRange)) * this.m_Intervall) + 0.5))));
            }
            return (origin + (direction * ((int) (((actTick - this.m_MinRange) * this.m_Intervall) + 0.5))));
        }

        /// <summary>
        /// Builds one label object for the tick text style: style 0 gives a modulo-style label,
        /// style 1 and any unknown value give the classic label.
        /// </summary>
        protected internal CTicksText CreateTicksText(CTrendGraphics pdc, CRectEx rcBound, int x, int y, ref CTrendStyle style, string text)
        {
            CTicksText ticksText = null;
            switch (((short) style.GetTTStyle()))
            {
                case 0:
                    // When a trend obiator is attached it receives the text in a CTickTextData and
                    // may replace it. The label is built from whatever GetValue2 returns.
                    if (m_TrendObiator != null)
                    {
                        CTickTextData data = new CTickTextData(34, 0, text);
                        m_TrendObiator.ScaleDrawTickText(data);
                        text = data.GetValue2();
                    }
                    ticksText = new CTextModulo(pdc, rcBound, x, y, ref style, text);
                    break;

                case 1:
                    ticksText = new CTextClassic(pdc, rcBound, x, y, ref style, text);
                    break;

                default:
                    ticksText = new CTextClassic(pdc, rcBound, x, y, ref style, text);
                    break;
            }
            return ticksText;
        }

        /// <summary>
        /// Creates a label for every main tick (ID 2) in m_TicksArray. Each label is anchored at
        /// the free end of its tick stroke, y plus the signed tick height, so labels sit beyond the
        /// ticks on either side.
        /// </summary>
        protected internal void CalcTicksText(CTrendGraphics pdc, CRectEx rect, int lMargin, int rMargin, ref CTrendStyle style)
        {
            // The text area is widened by the margin widths, so labels for ticks at the very edges
            // may extend into the neighbouring margins.
            CRectEx rcText = rect.Clone();
            rcText.Left -= lMargin;
            rcText.Right += rMargin;
            for (int i = 0; i < this.m_TicksArray.Count; i++)
            {
                string text;
                CTicksArray tick = this.m_TicksArray[i];
                if (tick.GetTickID() == 2)
                {
                    text = this.GetFormattetText(tick.GetValue(), this.GetFormat());
                    Point point = tick.GetPoint();
                    point.X += rect.Left;
                    point.Y += rect.Top;
                    int tickHeight = tick.GetTickHeight();
                    if (this.m_pTTList == null)
                    {
                        this.m_pTTList = new CTextModulo();
                        this.m_pTTList.Add(this.CreateTicksText(pdc, rcText, point.X, point.Y + tickHeight, ref style, text));
                    }
                    else
                    {
                        this.m_pTTList.Add(this.CreateTicksText(pdc, rcText, point.X, point.Y + tickHeight, ref style, text));
                    }
                }
            }
        }

        /// <summary>
        /// Counts the main ticks needed to cover the scale values, including both ends. For
        /// example, Low 0, High 100 and MainGrid 20 give ceil(5) + 1 = 6. A grid of zero or less
        /// yields 0.
        /// </summary>
        protected internal int CalcMainTicks()
        {
            if (this.m_MainGrid > 0.0)
            {
                return (((int) Math.Ceiling(((double) (this.GetHighScaleVal() - this.GetLowScaleVal())) / this.m_MainGrid)) + 1);
            }
            return 0;
        }

        /// <summary>
        /// Paints the collected labels only when text drawing is enabled and at least one label
        /// exists. Labels are rotated only when the scale is both rotated and vertical.
        /// </summary>
        protected internal void DrawTicksText(CTrendGraphics pdc, ref CTrendStyle style, Color foreColor)
        {
            if (this.GetDrawText() && ((this.m_pTTList != null) && (this.m_pTTList.Count > 0)))
            {
                this.m_pTTList.DrawText(pdc, this.GetHorizontalTextAlign(), this.GetRotated() & this.GetVertical(), this.GetMirrored(), this.GetHorizontal(), this.GetSideShifted(), ref style, foreColor);
            }
        }

        protected internal void DrawAdditionalText(CTrendGraphics pdc, CRectEx rcBound, CScaleData scaleData, ref CTrendStyle style)
        {
        }

        private void CreateTextFont(Font pFont, CTrendStyle trendStyle)
        {
        }

        /// <summary>
        /// Converts the mouse position into a scale value by linear interpolation across the
        /// rectangle. The offset is taken from the Left edge, or from the Right edge when mirrored.
        /// </summary>
        protected internal double GetToolTipValue(CRectEx rcBound, CScaleData scaleData)
        {
            CMathLib mathLib = new CMathLib();
            Point mousePoint = scaleData.GetMousePoint();
            int offset = 0;
            double extent = 0.0;
            // A horizontal scale measures along the width; a vertical scale measures along the
            // height, counting from the bottom unless mirrored.
            if (!this.GetVertical())
            {
                if (this.GetMirrored())
                {
                    offset = mathLib.roundup((double) (rcBound.Right - mousePoint.X));
                }
                else
                {
                    offset = mathLib.roundup((double) (mousePoint.X - rcBound.Left));
                }
                extent = rcBound.Width;
            }
            else
            {
                if (this.GetMirrored())
                {
                    offset = mathLib.roundup((double) ((rcBound.Height + mousePoint.Y) - rcBound.Bottom));
                }
                else
                {
                    offset = mathLib.roundup((double) ((rcBound.Top + rcBound.Height) - mousePoint.Y));
                }
                extent = rcBound.Height;
            }
            double result = 0.0;
            // Logarithmic scales interpolate between the safelog values of the range ends and pass
            // the result through Math.Exp.
            if (this.GetLogarithmic())
            {
                double logMin = mathLib.safelog(this.m_MinRange);
                double logMax = mathLib.safelog(this.m_MaxRange);
                result = logMin + ((offset / extent) * (logMax - logMin));
                result = Math.Exp(result);
                return result;
            }
            // For example, width 200, offset 50, MinRange 0 and MaxRange 100 give 0 + (50 / 200) *
            // 100 = 25. The division is done in double because extent is a double.
            result = this.m_MinRange + (((offset / extent) * (this.m_MaxRange - this.m_MinRange)));
            return result;
        }

        /// <summary>
        /// Shows a pending tooltip request once: it builds the text for the request type, shows it
        /// at the mouse point, then clears the request on scaleData. Nothing happens when no
        /// tooltip window is set.
        /// </summary>
        protected internal void DrawTooltip(CTrendScale scale, CRectEx rcBound, CScaleRange range, CScaleData scaleData)
        {
            CTooltip tooltip = scaleData.GetToolTipWindow();
            if (tooltip != null)
            {
                CScaleRegion region = scale.GetRegion();
                CRectEx scaleRect = region.GetScaleRect();
                // Horizontal scales lose one pixel of width, matching the Width decrement Draw
                // applies to the horizontal scale rectangle.
                if (!this.GetVertical())
                {
                    scaleRect.Width--;
                }
                double tooltipValue = 0.0;
                string tooltipText = string.Empty;
                switch (scaleData.GetToolTipType())
                {
                    case CScaleData.eToolTipType.ttLegend:
                        tooltipText = this.m_LegendToolText;
                        break;

                    // Binary scales have no value mapping, so the scale-data tooltip falls back to
                    // the legend text.
                    case CScaleData.eToolTipType.ttScaleData:
                        if (scaleData.GetBinary())
                        {
                            tooltipText = this.m_LegendToolText;
                            break;
                        }
                        tooltipValue = this.GetToolTipValue(scaleRect, scaleData);
                        tooltipText = this.GetFormattetText(tooltipValue, this.GetTooltipFormat());
                        break;

                    // The overview tooltip lists data min/max and range min/max as four
                    // tab-aligned lines. For a time scale with zone info, each value is first
                    // converted from local time to UTC.
                    case CScaleData.eToolTipType.ttOverview:
                        if (scaleData.GetBinary())
                        {
                            tooltipText = "";
                        }
                        else
                        {
                            CVariantValue<double> minValue;
                            CTimeZoneValue timeZoneValue = null;
                            if ((this.m_bIsTimeScale && (this.m_TimeZoneInfo != null)))
                            {
                                timeZoneValue = new CTimeZoneValue(this.m_TimeZoneInfo);
                            }
                            double convertedValue = 0.0;
                            minValue = range.GetDataMin();
                            CVariantValue<double> maxValue = range.GetDataMax();
                            minValue.GetConvertValue(ref convertedValue);
                            if ((timeZoneValue != null))
                            {
                                convertedValue = timeZoneValue.ConvertLocalToUTC(convertedValue);
                            }
                            tooltipText = "Data min\t :" + this.GetFormattetText(convertedValue, this.GetTooltipFormat());
                            maxValue.GetConvertValue(ref convertedValue);
                            if ((timeZoneValue != null))
                            {
                                convertedValue = timeZoneValue.ConvertLocalToUTC(convertedValue);
                            }
                            tooltipText = tooltipText + "\nData max\t :" + this.GetFormattetText(convertedValue, this.GetTooltipFormat());
                            minValue = range.GetMin();
                            maxValue = range.GetMax();
                            minValue.GetConvertValue(ref convertedValue);
                            if ((timeZoneValue != null))
                            {
                                convertedValue = timeZoneValue.ConvertLocalToUTC(convertedValue);
                            }
                            tooltipText = tooltipText + "\nRange min\t :" + this.GetFormattetText(convertedValue, this.GetTooltipFormat());
                            maxValue.GetConvertValue(ref convertedValue);
                            if ((timeZoneValue != null))
                            {
                                convertedValue = timeZoneValue.ConvertLocalToUTC(convertedValue);
                            }
                            tooltipText = tooltipText + "\nRange max\t :" + this.GetFormattetText(convertedValue, this.GetTooltipFormat());
                        }
                        break;
                }
                // Clearing the window reference after showing it prevents the same tooltip from
                // being shown again on the next draw until a new request is set.
                tooltip.SetPosition(scaleData.GetMousePoint());
                tooltip.SetTextColor(scale.GetForeColor());
                tooltip.Enabled = true;
                tooltip.ShowToolTip(tooltipText);
                scaleData.SetToolTipWindow(null, CScaleData.eToolTipType.ttInvalid);
            }
        }

        protected internal string GetTooltipFormat()
        {
            return this.m_TooltipFormat;
        }

        protected internal void SetTooltipFormat(string newValue)
        {
            this.m_TooltipFormat = newValue;
        }

        /// <summary>
        /// Derives the three tick heights from the text height. For example, text height 12 with
        /// text drawing on gives main 8, sub0 (int)(8 * 0.75) = 6 and sub1 4. With text drawing
        /// off, the factor of 2 scales all three up. A result of zero or less leaves the previous
        /// heights unchanged.
        /// </summary>
        protected internal void CalcTicksSize(CRectEx rcBounds, double textHeight)
        {
            double factor = this.GetDrawText() ? 1.0 : 2.0;
            int tickHeight = ((int) ((textHeight * 2.0) / 3.0)) * ((int) factor);
            if (tickHeight > 0)
            {
                this.m_Ticks.SetHeight(tickHeight);
                this.m_Ticks.SetHeightSub0((int) ((tickHeight * 0.75) * factor));
                this.m_Ticks.SetHeightSub1((int) ((tickHeight * 0.5) * factor));
            }
        }

        /// <summary>
        /// Same as the full overload, with bAddMillis true.
        /// </summary>
        protected internal string FormatTimeString(double dValue, string strFormat, double dataMin, bool absoluteTime)
        {
            return this.FormatTimeString(dValue, strFormat, dataMin, absoluteTime, true);
        }

        /// <summary>
        /// Formats an OLE Automation date, in days, either as an absolute local time or, when
        /// absoluteTime is false, as the elapsed time since dataMin. Milliseconds come from the
        /// fractional day part and replace the "ms" token before the other tokens are substituted.
        /// </summary>
        protected internal string FormatTimeString(double dValue, string strFormat, double dataMin, bool absoluteTime, bool bAddMillis)
        {
            DateTime time;
            string result = string.Empty;
            string millis = string.Empty;
            time = DateTime.FromOADate(dValue);
            // Without zone info the current zone is filled in. The field then keeps that value
            // until Draw assigns a new one.
            if (this.m_TimeZoneInfo == null)
            {
                this.m_TimeZoneInfo = LANTAVIA.Libraries.TrendLib.TimeZoneInfo.CurrentTimeZone;
            }
            time = this.m_TimeZoneInfo.ToLocalTime(time);
            // Relative mode builds the result by plain text substitution of ms, ss, mm, HH and dd.
            // The format is treated as a token template, not as a .NET format string.
            if (!absoluteTime)
            {
                DateTime startTime;
                double diff;
                bool negative;
                TimeSpan span;
                long milliseconds;
                startTime = DateTime.FromOADate(dataMin);
                diff = time.ToOADate() - startTime.ToOADate();
                negative = false;
                // If the value lies before dataMin, the operands are swapped so the span is
                // positive, and a minus sign is prefixed at the end.
                if (diff < 0.0)
                {
                    negative = true;
                    diff = dataMin - dValue;
                    startTime = time;
                    time = DateTime.FromOADate(dataMin);
                }
                span = new TimeSpan(time.ToFileTime() - startTime.ToFileTime());
                // Takes the fractional day of the difference, converts it to milliseconds with
                // rounding, and keeps the last three digits. For example, a fraction of 0.5 gives
                // 43,200,000 ms, which becomes "000".
                milliseconds = (long) ((((diff - ((long) diff)) * 86400.0) * 1000.0) + 0.5);
                millis = string.Format("{0:d3}", milliseconds % 1000L);
                strFormat = strFormat.Replace("ms", millis);
                strFormat = strFormat.Replace("ss", span.Seconds.ToString("00"));
                strFormat = strFormat.Replace("mm", span.Minutes.ToString("00"));
                strFormat = strFormat.Replace("HH", span.Hours.ToString("00"));
                // Days are written unpadded, while seconds, minutes and hours are padded to two
                // digits.
                strFormat = strFormat.Replace("dd", span.Days.ToString());
                result = strFormat;
                if (negative)
                {
                    result = "-" + result;
                }
                return result;
            }
            // In absolute mode the milliseconds come from the fractional part of dValue itself.
            // They are inserted before string.Format, so the format must use a {0:...} placeholder
            // for the DateTime.
            int absoluteMillis = (int) ((((dValue - ((int) dValue)) * 86400.0) * 1000.0) + 0.5);
            millis = string.Format("{0:d3}", absoluteMillis % 1000);
            strFormat = strFormat.Replace("ms", millis);
            return string.Format(strFormat, time);
        }

        protected internal double GetLowScaleVal()
        {
            return this.m_LowScaleVal;
        }

        protected internal void SetLowScaleVal(double value)
        {
            this.m_LowScaleVal = value;
        }

        protected internal double GetHighScaleVal()
        {
            return this.m_HighScaleVal;
        }

        protected internal void SetHighScaleVal(double value)
        {
            this.m_HighScaleVal = value;
        }

        protected internal double GetMainGrid()
        {
            return this.m_MainGrid;
        }

        protected internal void SetMainGrid(double value)
        {
            this.m_MainGrid = value;
        }

        protected internal double GetLeftTick()
        {
            return this.m_LeftTick;
        }

        protected internal void SetLeftTick(double value)
        {
            this.m_LeftTick = value;
        }

        protected internal double GetIntervall()
        {
            return this.m_Intervall;
        }

        /// <summary>
        /// Sets pixels per value unit as boundWidth / m_DeltaRes. For example, width 250 and
        /// DeltaRes 100 give 2.5. A DeltaRes of zero keeps the previous interval. The false return,
        /// for a result of zero or less, makes DrawScale skip all tick drawing.
        /// </summary>
        protected internal bool SetIntervall(double boundWidth)
        {
            if (this.m_DeltaRes != 0.0)
            {
                this.m_Intervall = ((double) boundWidth) / this.m_DeltaRes;
            }
            if (this.m_Intervall <= 0.0)
            {
                return false;
            }
            return true;
        }

        protected internal string GetFormat()
        {
            return this.m_TextFormat;
        }

        protected internal void SetFormat(string value)
        {
            this.m_TextFormat = value;
        }

        protected internal double GetDeltaRes()
        {
            return this.m_DeltaRes;
        }

        protected internal void SetDeltaRes(double scaleRes, double deltaRange)
        {
            this.m_DeltaRes = deltaRange;
        }
		
		/// <summary>
		/// All three values are rounded to 10 decimals before comparing, so accumulated floating
		/// error does not drop a boundary tick. For example, 0.1 + 0.2 = 0.30000000000000004 still
		/// counts as inside a range ending at 0.3.
		/// </summary>
		protected internal bool CheckDrawRange(double minRange, double maxRange, double tick)
		{
            tick = Math.Round(tick, 10);
            minRange = Math.Round(minRange, 10);
            maxRange = Math.Round(maxRange, 10);
			if (!((tick >= minRange) & (tick <= maxRange)))
			{
				return false;
			}
			return true;
		}

        /// <summary>
        /// Paints the overview bar: the background and outline, then the currently visible part of
        /// the range as a filled band. For non-time scales it also draws a data-range marker.
        /// Nothing is drawn when the overview bar flag is off.
        /// </summary>
        protected internal void DrawOverviewBar(CTrendGraphics pdc, CRectEx rcBound, CScaleRange range, CScaleData scaleData, ref CTrendStyle style)
        {
            if (this.GetOvBar())
            {
                int leftOffset;
                int rightOffset;
                int right;
                SolidBrush brush = new SolidBrush(scaleData.GetOvBarBackColor());
                Pen pen = new Pen(scaleData.GetForeColor());
                pen.DashStyle = DashStyle.Solid;
                CRectEx rcOrigin = rcBound.Clone();
                pdc.FillRectangle(brush, rcOrigin.X, rcOrigin.Y, rcOrigin.Width, rcOrigin.Height);
                pdc.DrawRectangle(pen, rcOrigin.X, rcOrigin.Y, rcOrigin.Width, rcOrigin.Height);
                double rangeDiff = 0.0;
                CVariantValue<double> rangeDiffValue = range.GetRangeDiff();
                rangeDiffValue.GetValue(ref rangeDiff);
                // A zero range difference leaves only the empty bar. Time scales also stop early
                // when their data range difference is zero.
                if (rangeDiff != 0.0)
                {
                    double dataRangeDiff;
                    CRectEx rectangle = rcOrigin.Clone();
                    CMathLib locLib = new CMathLib();
                    if (this.m_bIsTimeScale)
                    {
                        dataRangeDiff = 0.0;
                        range.GetDataRangeDiff().GetConvertValue(ref dataRangeDiff);
                        if (dataRangeDiff == 0.0)
                        {
                            return;
                        }
                        // Offsets are fractions times the bar width. The left offset is clamped to
                        // be at least 0 and the right offset at most 0, because the right offset
                        // is added to the right edge and so must pull it inward.
                        leftOffset = locLib.roundup(range.GetDataActRangeMin() * rcOrigin.Width);
                        if (leftOffset < 0)
                        {
                            leftOffset = 0;
                        }
                        rightOffset = locLib.roundup(range.GetDataActRangeMax() * rcOrigin.Width);
                        if (rightOffset > 0)
                        {
                            rightOffset = 0;
                        }
                    }
                    else
                    {
                        leftOffset = locLib.roundup(range.GetActualRangeMin() * rcOrigin.Width);
                        rightOffset = locLib.roundup(range.GetActualRangeMax() * rcOrigin.Width);
                    }
                    // For example, width 200, a left fraction of 0.25 and a right fraction of -0.1
                    // give Left = L + 50 and Right = R - 20 - 1. The mirrored branch swaps which
                    // edge each offset is applied to.
                    if (!this.GetMirrored())
                    {
                        right = (rightOffset + rcOrigin.Right) - 1;
                        rectangle.Left = leftOffset + rcOrigin.Left;
                        rectangle.Right = right;
                    }
                    else
                    {
                        rectangle.Left = rcOrigin.Left - rightOffset;
                        rectangle.Right = (rcOrigin.Right - leftOffset) - 1;
                    }
                    // The band is shifted one pixel inside the outline: at the top always, and at
                    // the left only for horizontal bars.
                    if (!this.GetVertical())
                    {
                        rectangle.Left++;
                    }
                    rectangle.Top++;
                    // A band that has collapsed to zero or negative width is drawn as a single
                    // vertical line instead. The line goes near the end of the bar that the band
                    // is closer to, so a tiny visible range stays visible.
                    if (rectangle.Right > rectangle.Left)
                    {
                        pdc.FillRectangle(new SolidBrush(scaleData.GetOvBarRangeColor()), rectangle.CloneAsRectangle());
                    }
                    else
                    {
                        int x;
                        Pen pen2 = new Pen(scaleData.GetOvBarRangeColor());
                        x = ((rectangle.Left - rcBound.Left) > (rcBound.Right - rectangle.Left)) ? rectangle.Right : (rectangle.Left + 1);
                        if ((x >= rectangle.Left) && (x <= (rectangle.Left + rectangle.Width)))
                        {
                            pdc.DrawLine(pen2, x, rectangle.Top, x, rectangle.Bottom - 1);
                        }
                    }
                    CVariantValueRange value = range.GetDataRange();
                    // Draws the data extent as a horizontal line at mid-height with 5-pixel end
                    // caps. The caps are left out when both ends fall on the same pixel. Time
                    // scales never get this marker.
                    if ((scaleData.GetDataRangeEnabled() && !value.IsNull()) && !this.m_bIsTimeScale)
                    {
                        int dataEnd;
                        int middleY;
                        Pen pen4 = new Pen(Color.Black);
                        int dataStart = locLib.roundup(range.GetDataRangeMin() * rcOrigin.Width);
                        dataEnd = locLib.roundup(range.GetDataRangeMax() * rcOrigin.Width);
                        if (!this.GetMirrored())
                        {
                            dataStart += rcOrigin.Left;
                            dataEnd += rcOrigin.Right;
                        }
                        else
                        {
                            dataStart = rcOrigin.Right - dataStart;
                            dataEnd = rcOrigin.Left - dataEnd;
                        }
                        middleY = rcOrigin.Top + ((rcOrigin.Bottom - rcOrigin.Top) / 2);
                        pdc.DrawLine(pen4, dataStart, middleY, dataEnd, middleY);
                        if (dataStart != dataEnd)
                        {
                            pdc.DrawLine(pen4, dataStart, middleY - 2, dataStart, middleY + 2);
                            pdc.DrawLine(pen4, dataEnd, middleY - 2, dataEnd, middleY + 2);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Draws the legend text centred in its rectangle, shortening it with "..." until it fits.
        /// For time scales with the legend date visible, it also draws the edge texts from
        /// GetLegendEdgesText at the left and right ends. Runs only when the legend is enabled and
        /// the font is large enough for text.
        /// </summary>
        protected internal void DrawLegend(CTrendGraphics pdc, CRectEx rcBound, CScaleRange range, CScaleData scaleData, CScalePosition position, ref CTrendStyle style)
        {
            if (scaleData.GetScaleLegendEnabled())
            {
                int edgeY;
                Font logFont = style.GetLogFont();
                SolidBrush brush = new SolidBrush(scaleData.GetForeColor());
                if (this.GetDrawText())
                {
                    CTrendStyle style2 = style;
                    StringFormat format = new StringFormat(StringFormatFlags.NoWrap);
                    if (this.GetSideShifted())
                    {
                        format.LineAlignment = StringAlignment.Far;
                    }
                    else
                    {
                        format.LineAlignment = StringAlignment.Near;
                    }
                    format.Alignment = StringAlignment.Center;
                    string pLeftString = string.Empty;
                    string pRightString = string.Empty;
                    SizeF leftSize = new SizeF(0f, 0f);
                    SizeF rightSize = new SizeF(0f, 0f);
                    Rectangle rect = new Rectangle();
                    MathMethods methods = new MathMethods();
                    int textX = 0;
                    edgeY = 0;
                    // Despite its name, hide being true means edge texts are fetched, measured and
                    // possibly drawn. When mirrored, the left and right strings are swapped so
                    // each matches its visual side.
                    bool hide = this.m_bIsTimeScale & scaleData.GetLegendDateVisible();
                    if (hide)
                    {
                        if (!this.GetMirrored())
                        {
                            this.GetLegendEdgesText(ref pLeftString, ref pRightString, range, style2, scaleData);
                        }
                        else
                        {
                            this.GetLegendEdgesText(ref pRightString, ref pLeftString, range, style2, scaleData);
                        }
                        leftSize = pdc.MeasureString(pLeftString, logFont);
                        rightSize = pdc.MeasureString(pRightString, logFont);
                    }
                    SizeF legendSize = new SizeF(0f, 0f);
                    string pLegendText = scaleData.GetText();
                    this.m_LegendToolText = "";
                    legendSize = pdc.MeasureString(pLegendText, logFont);
                    // Trims the legend from the end, three characters before its full length and
                    // then one more each pass, until the legend plus both edge widths fit or the
                    // index reaches 0. For example, a 10-character legend first becomes its first
                    // 7 characters plus "...".
                    for (int i = pLegendText.Length - 3; (((legendSize.Width + leftSize.Width) + rightSize.Width) > rcBound.Width) & (i > 0); i--)
                    {
                        pLegendText = pLegendText.Substring(0, i) + "...";
                        legendSize = pdc.MeasureString(pLegendText, logFont);
                    }
                    if (hide)
                    {
                        // If even the shortened legend leaves no room for the edge texts, the
                        // edges are not drawn and the legend is re-shortened against the full
                        // width alone.
                        if (((legendSize.Width + leftSize.Width) + rightSize.Width) < rcBound.Width)
                        {
                            rect = new Rectangle();
                            edgeY = methods.RoundUp((double) (rcBound.Top + ((rcBound.Height / 2) - (leftSize.Height / 2f))));
                            rect.X = rcBound.Left;
                            rect.Y = edgeY;
                            rect.Height = methods.RoundUp((double) leftSize.Height);
                            rect.Width = methods.RoundUp((double) leftSize.Width);
                            pdc.DrawString(pLeftString, logFont, brush, rect, format);
                            rect.X = rcBound.Right - methods.RoundUp((double) rightSize.Width);
                            rect.Width = methods.RoundUp((double) rightSize.Width);
                            pdc.DrawString(pRightString, logFont, brush, rect, format);
                        }
                        else
                        {
                            pLegendText = scaleData.GetText();
                            legendSize = pdc.MeasureString(pLegendText, logFont);
                            for (int j = pLegendText.Length - 3; (legendSize.Width > rcBound.Width) & (j > 0); j--)
                            {
                                pLegendText = pLegendText.Substring(0, j) + "...";
                                legendSize = pdc.MeasureString(pLegendText, logFont);
                            }
                        }
                    }
                    // When any shortening happened, the full text is kept for the legend tooltip.
                    // Otherwise the tooltip text stays empty.
                    if (pLegendText.Contains("..."))
                    {
                        this.m_LegendToolText = scaleData.GetText();
                    }
                    // Left and right alignment pad from the edge by the edge text height plus half
                    // the legend height. The default case centres the text horizontally.
                    switch (scaleData.GetTextAlign())
                    {
                        case enumTextAlign.taLeft:
                            textX = (int) ((rcBound.Left + leftSize.Height) + ((int) (legendSize.Height / 2f)));
                            break;

                        case enumTextAlign.taRight:
                            textX = (int) ((rcBound.Right - rightSize.Height) - ((int) (legendSize.Height / 2f)));
                            break;

                        default:
                            textX = (int) ((rcBound.Left + (rcBound.Width / 2)) - (legendSize.Width / 2f));
                            break;
                    }
                    rect.X = textX;
                    rect.Height = methods.RoundUp((double) legendSize.Height);
                    rect.Width = methods.RoundUp((double) legendSize.Width);
                    rect.Y = methods.RoundUp((double) (rcBound.Top + ((rcBound.Height / 2) - (legendSize.Height / 2f))));
                    float angle = 0f;
                    // The text is rotated 180 degrees about its own centre only on a rotated
                    // vertical scale. The saved transform is restored afterwards, so later drawing
                    // is not affected.
                    if (this.GetRotated() & this.GetVertical())
                    {
                        angle = 180f;
                    }
                    Matrix transform = pdc.Transform;
                    pdc.TranslateTransform((float) (rect.X + (rect.Width / 2)), (float) (rect.Y + (rect.Height / 2)));
                    pdc.RotateTransform(angle);
                    pdc.TranslateTransform((float) (-rect.X - (rect.Width / 2)), (float) (-rect.Y - (rect.Height / 2)));
                    pdc.DrawString(pLegendText, logFont, brush, rect, format);
                    pdc.Transform = transform;
                }
            }
        }

        /// <summary>
        /// Draws the baseline on the side facing the chart, then rebuilds and paints the ticks and
        /// labels. Formats come from scaleData when the grid is manual, or from SetTextFormat when
        /// it is automatic.
        /// </summary>
        protected internal void DrawScale(CTrendGraphics pdc, CRectEx rcBound, CScaleRange range, CRectEx lMargin, CRectEx rMargin, CScaleData scaleData, CScalePosition position, ref CTrendStyle style)
        {
            CRectEx rcOrigin = rcBound.Clone();
            if (!this.GetOvBar())
            {
                Pen pen = new Pen(scaleData.GetForeColor());
                pen.DashStyle = DashStyle.Solid;
                if (this.GetSideShifted())
                {
                    pdc.DrawLine(pen, rcOrigin.Left, rcOrigin.Bottom, rcOrigin.Right, rcOrigin.Bottom);
                }
                else
                {
                    pdc.DrawLine(pen, rcOrigin.Left, rcOrigin.Top, rcOrigin.Right, rcOrigin.Top);
                }
            }
            this.m_TicksArray.Clear();
            if (!this.GetAutoGrid())
            {
                this.SetFormat(scaleData.GetGridTextFormat());
                this.SetTooltipFormat(scaleData.GetToolTipFormat());
            }
            else
            {
                this.SetTextFormat(range, style);
            }
            // InitRaster must run before SetIntervall and CalcTicks, which read the scale values,
            // grid and span it is expected to set.
            this.InitRaster(rcOrigin, range, scaleData, position);
            if (this.SetIntervall(rcOrigin.Width))
            {
                this.CalcTicksSize(rcBound, Math.Abs(style.GetTextStyle().GetHeight()));
                this.CalcTicks(pdc, rcOrigin, scaleData);
                this.DrawTicks(pdc, rcOrigin, scaleData.GetForeColor(), scaleData.GetOvBarEnabled());
                this.CalcTicksText(pdc, rcOrigin, lMargin.Width, rMargin.Width, ref style);
                this.DrawTicksText(pdc, ref style, scaleData.GetForeColor());
                // Labels are cleared after painting so the next draw starts with an empty label
                // list.
                if (this.m_pTTList != null)
                {
                    this.m_pTTList.Clear();
                }
            }
        }

        /// <summary>
        /// Binary scale: a baseline plus a "0" label at the left end and a "1" label at the right
        /// end. Each sits in a 12x12 box at the bottom (side-shifted) or top, and is rotated about
        /// its own centre by 90 degrees, or 180 when rotated.
        /// </summary>
        private void DrawBinScale(CTrendGraphics pdc, CRectEx rcBound, CScaleRange range, CRectEx lMargin, CRectEx rMargin, CScaleData scaleData, CScalePosition position, ref CTrendStyle style)
        {
            // The graphics state is saved and restored around the transforms, so the rotations do
            // not leak into later drawing.
            GraphicsState gstate = pdc.Save();
            StringFormat format = new StringFormat(StringFormatFlags.NoWrap);
            format.LineAlignment = StringAlignment.Far;
            format.Alignment = StringAlignment.Center;
            CRectEx rcOrigin = rcBound.Clone();
            if (!this.GetOvBar())
            {
                Pen pen = new Pen(scaleData.GetForeColor());
                pen.DashStyle = DashStyle.Solid;
                if (this.GetSideShifted())
                {
                    pdc.DrawLine(pen, rcOrigin.Left, rcOrigin.Bottom - 1, rcOrigin.Right, rcOrigin.Bottom - 1);
                }
                else
                {
                    pdc.DrawLine(pen, rcOrigin.Left, rcOrigin.Top + 1, rcOrigin.Right, rcOrigin.Top + 1);
                }
            }
            this.m_TicksArray.Clear();
            Font font = new Font(style.GetLogFont().FontFamily, 8f);
            SolidBrush brush = new SolidBrush(scaleData.GetForeColor());
            Rectangle rect = new Rectangle(rcOrigin.Left - 4, rcOrigin.Bottom - 13, 12, 12);
            Rectangle rectangle2 = new Rectangle(rcOrigin.Right - 12, rcOrigin.Bottom - 13, 12, 12);
            if (!this.GetSideShifted())
            {
                rect = new Rectangle(rcOrigin.Left - 4, rcOrigin.Top, 12, 12);
                rectangle2 = new Rectangle(rcOrigin.Right - 12, rcOrigin.Top, 12, 12);
            }
            Matrix transform = pdc.Transform;
            int angle = this.GetRotated() ? 180 : 90;
            pdc.TranslateTransform((float) (rect.X + (rect.Width / 2)), (float) (rect.Y + (rect.Height / 2)));
            pdc.RotateTransform((float) angle);
            pdc.TranslateTransform((float) (-rect.X - (rect.Width / 2)), (float) (-rect.Y - (rect.Height / 2)));
            pdc.DrawString("0", font, brush, rect, format);
            pdc.Transform = transform;
            pdc.TranslateTransform((float) (rectangle2.X + (rectangle2.Width / 2)), (float) (rectangle2.Y + (rectangle2.Height / 2)));
            pdc.RotateTransform((float) angle);
            pdc.TranslateTransform((float) (-rectangle2.X - (rectangle2.Width / 2)), (float) (-rectangle2.Y - (rectangle2.Height / 2)));
            pdc.DrawString("1", font, brush, rectangle2, format);
            pdc.Transform = transform;
            pdc.Restore(gstate);
            // Binary scales always use the full legend text for their tooltip.
            this.m_LegendToolText = scaleData.GetText();
        }

        /// <summary>
        /// Default supplies no edge texts. Derived time scales can override it to fill the left and
        /// right strings used by DrawLegend.
        /// </summary>
        protected internal virtual void GetLegendEdgesText(ref string pLeftString, ref string pRightString, CScaleRange range, CTrendStyle trendStyle, CScaleData scaleData)
        {
        }

        /// <summary>
        /// Starts with all spans and the grid at zero, so SetIntervall fails and no ticks are drawn
        /// until InitRaster provides values.
        /// </summary>
        internal CScaleFormatter()
        {
            this.m_DeltaRes = 0.0;
            this.m_LowScaleVal = 0.0;
            this.m_HighScaleVal = 0.0;
            this.m_MainGrid = 0.0;
            this.m_Intervall = 0.0;
            this.m_bIsTimeScale = false;
            this.m_pTTList = null;
        }
        /// <summary>
        /// Empties the label and tick lists; the formatter itself can be reused afterwards.
        /// </summary>
        internal void Dispose()
        {
            if (this.m_pTTList != null)
            {
                this.m_pTTList.Clear();
            }
            this.m_TicksArray.Clear();
        }
        /// <summary>
        /// The obiator, when set, can rewrite modulo-style tick texts in CreateTicksText.
        /// </summary>
        internal void SetTrendObiator(CTrendObiator trendObiator)
        {
            this.m_TrendObiator = trendObiator;
        }

        /// <summary>
        /// Generates all ticks into m_TicksArray. Main ticks (ID 2) step by m_MainGrid from
        /// m_LowScaleVal. Before each main tick, the gap back to the previous main tick is filled
        /// with besideRaster mid ticks (ID 1), each followed by deviderRaster - 1 small ticks (ID
        /// 0). AddTickArray drops any tick outside the range.
        /// </summary>
        internal void CalcTicks(CTrendGraphics pdc, CRectEx rcBounds, CScaleData scaleData)
        {
            int yValue = rcBounds.Top;
            int direction = 1;
            double actTick = this.m_LowScaleVal;
            // Side-shifted scales grow their ticks upward from the bottom edge via a negative
            // signed height; otherwise ticks grow downward from the top edge.
            if (this.GetSideShifted())
            {
                direction = -1;
                yValue = rcBounds.Bottom;
            }
            // The virtual previous tick lies one grid step below the start, so minor ticks are
            // generated below the first main tick too. Those outside m_MinRange are then
            // discarded.
            double prevTick = actTick - this.m_MainGrid;
            int mainTicks = 0;
            if (this.m_MainGrid > 0.0)
            {
                mainTicks = (((int) Math.Ceiling(((double) (this.GetHighScaleVal() - this.GetLowScaleVal())) / this.m_MainGrid)) + 1);
            }
            int deviderRaster = this.m_Ticks.GetDeviderRaster();
            int besideRaster = this.m_Ticks.GetBesideRaster();
            // If the minor tick count would exceed the pixel width, the mid-tick count is set to
            // the width and the small ticks to one per gap (2 - 1).
            if ((besideRaster * deviderRaster) > rcBounds.Width)
            {
                besideRaster = rcBounds.Width;
                deviderRaster = 2;
            }
            int loopStep = 1;
            bool isLogarithmic = false;
            double exponent = 0.0;
            // The decade layout is used only on logarithmic scales whose span exceeds 3500 times
            // the minimum. For example, min 1 and max 10000 give a threshold of 3500 and a span of
            // 9999, so it qualifies.
            double logThreshold = this.m_MinRange * 3.5 * 1000.0;
            double rangeDiff = this.m_MaxRange - this.m_MinRange;
            if (this.GetLogarithmic() & (rangeDiff > logThreshold))
            {
                double powValue;
                double powExponent;
                exponent = Math.Floor(Math.Log10(this.m_MinRange));
                // When the span in decades exceeds log10 of the current grid, the grid is
                // overwritten with 10. This value stays in m_MainGrid after the call.
                if ((Math.Log10(this.m_MaxRange) - Math.Log10(this.m_MinRange)) > Math.Log10(this.m_MainGrid))
                {
                    isLogarithmic = true;
                    this.m_MainGrid = 10.0;
                }
                // The main tick count becomes the number of powers of the grid, starting at
                // 10^exponent, needed to reach m_MaxRange, plus one. For min 1 and max 10000 this
                // gives 6.
                if (!(!isLogarithmic || (this.m_MainGrid == 1.0)))
                {
                    prevTick = actTick - Math.Pow(this.GetMainGrid(), exponent);
                    powValue = actTick;
                    powExponent = exponent;
                    mainTicks = 1;
                    while (powValue < this.m_MaxRange)
                    {
                        powValue = Math.Pow(this.GetMainGrid(), powExponent);
                        powExponent += 1.0;
                        mainTicks++;
                    }
                    loopStep = 1;
                }
            }
            double tickDiff = 0.0;
            int tickIndex = 0;
            while (tickIndex < mainTicks)
            {
                tickDiff = actTick - prevTick;
                this.AddTickArray(rcBounds, yValue, actTick, 2, direction * this.m_Ticks.GetHeight());
                // For example, gap 10, besideRaster 2 and deviderRaster 5 give steps of 5 and 1.
                // Before main tick 20, a mid tick is added at 15 with small ticks at 16 to 19,
                // then a mid tick at 10 with small ticks at 11 to 14.
                double besideStep = (besideRaster > 0) ? (tickDiff / ((double) besideRaster)) : 0.0;
                double deviderStep = (deviderRaster > 0) ? (besideStep / ((double) deviderRaster)) : 0.0;
                for (int i = 0; i < besideRaster; i++)
                {
                    double subTick;
                    this.AddTickArray(rcBounds, yValue, actTick - besideStep, 1, direction * this.m_Ticks.GetHeightSub0());
                    subTick = (actTick - besideStep) + deviderStep;
                    for (int j = 0; j < (deviderRaster - 1); j++)
                    {
                        this.AddTickArray(rcBounds, yValue, subTick, 0, direction * this.m_Ticks.GetHeightSub1());
                        subTick += deviderStep;
                    }
                    besideStep += (besideRaster > 0) ? (tickDiff / ((double) besideRaster)) : 0.0;
                }
                prevTick = actTick;
                // On the decade layout, each following main tick is the next power of the grid.
                // Otherwise the tick steps linearly by one grid.
                if (this.GetLogarithmic() & isLogarithmic)
                {
                    actTick = Math.Pow(this.GetMainGrid(), exponent);
                    exponent += 1.0;
                }
                else
                {
                    actTick += this.m_MainGrid * loopStep;
                }
                tickIndex += loopStep;
            }
        }

        internal CTicksArray GetTickList()
        {
            return this.m_TicksArray;
        }

        /// <summary>
        /// Each Get/Set pair below reads or writes one bit of m_State. The indexes 0 to 8
        /// correspond to the eState members.
        /// </summary>
        internal bool GetLogarithmic()
        {
            return this.m_State.IsSet(0);
        }

        internal void SetLogarithmic(bool value)
        {
            this.m_State.Set(0, value);
        }

        internal bool GetSideShifted()
        {
            return this.m_State.IsSet(1);
        }

        internal void SetSideShifted(bool value)
        {
            this.m_State.Set(1, value);
        }

        internal bool GetRotated()
        {
            return this.m_State.IsSet(2);
        }

        internal void SetRotated(bool value)
        {
            this.m_State.Set(2, value);
        }

        internal bool GetHorizontal()
        {
            return this.m_State.IsSet(3);
        }

        internal void SetHorizontal(bool value)
        {
            this.m_State.Set(3, value);
        }

        internal int GetHorizontalTextAlign()
        {
            return this.m_HTextAlign;
        }

        internal void SetHorizontalTextAlign(int value)
        {
            this.m_HTextAlign = value;
        }

        internal bool GetMirrored()
        {
            return this.m_State.IsSet(4);
        }

        internal void SetMirrored(bool value)
        {
            this.m_State.Set(4, value);
        }

        internal bool GetVertical()
        {
            return this.m_State.IsSet(5);
        }

        internal void SetVertical(bool value)
        {
            this.m_State.Set(5, value);
        }

        internal bool GetDrawText()
        {
            return this.m_State.IsSet(6);
        }

        internal void SetDrawText(bool value)
        {
            this.m_State.Set(6, value);
        }

        internal bool GetOvBar()
        {
            return this.m_State.IsSet(7);
        }

        internal void SetOvBar(bool value)
        {
            this.m_State.Set(7, value);
        }

        internal bool GetAutoGrid()
        {
            return this.m_State.IsSet(8);
        }

        internal void SetAutoGrid(bool value)
        {
            this.m_State.Set(8, value);
        }

        /// <summary>
        /// Entry point for one scale. It stores the zone info, derives the scale, overview and
        /// legend rectangles and the margins from the region, and sets the orientation flags. It
        /// then draws the overview bar, the legend and either the normal or the binary scale, and
        /// finally any pending tooltip. Regions of 2 pixels or less in either dimension draw
        /// nothing.
        /// </summary>
        internal void Draw(CTrendScale scale, CTrendGraphics pdc, CScaleRegion region, CScaleRange range, CScaleData scaleData, CScalePosition position, LANTAVIA.Libraries.TrendLib.TimeZoneInfo timeZoneInfo, ref CTrendStyle style)
        {
            CRectEx rcOrigin = region.GetRectOrigin();
            m_TimeZoneInfo = timeZoneInfo;
            if ((rcOrigin.Width > 2) && (rcOrigin.Height > 2))
            {
                CRectEx rcScale = region.GetScaleRectOrigin();
                CRectEx rcOverview = region.GetOverviewRectOrigin();
                // The overview bar is drawn only when its rectangle has height and it is enabled
                // in scaleData.
                this.SetOvBar((rcOverview.Height > 0) && scaleData.GetOvBarEnabled());
                CRectEx rcLegend = region.GetLegendRectOrigin();
                CRectEx rcLMargin = region.GetLMarginRectOrigin();
                CRectEx rcRMargin = region.GetRMarginRectOrigin();
                // For vertical scales the left and right margins are swapped. All rectangles are
                // one pixel narrower in both orientations, and the horizontal overview bar is also
                // one pixel shorter.
                if (position.IsVertical())
                {
                    rcLMargin = region.GetRMarginRectOrigin().Clone();
                    rcRMargin = region.GetLMarginRectOrigin().Clone();
                    rcScale.Width--;
                    rcOverview.Width--;
                    rcLegend.Width--;
                }
                else
                {
                    rcScale.Width--;
                    rcOverview.Width--;
                    rcLegend.Width--;
                    rcOverview.Height--;
                }
                // The tooltip bound is the scale rectangle inset by the margin sizes on the top,
                // bottom and left.
                CRectEx rcBound = region.GetScaleRectOrigin();
                rcBound.Top += rcRMargin.Height;
                rcBound.Bottom -= rcLMargin.Height;
                rcBound.Left += rcLMargin.Width;
                // Scales in the left or first group are side-shifted: the baseline is on the
                // bottom edge and ticks point upward.
                this.SetSideShifted((position.GetGroup() == CScalePosition.eScaleGroup.sgLeft) || (position.GetGroup() == CScalePosition.eScaleGroup.sgFirst));
                this.SetRotated(region.GetRotated());
                this.SetHorizontal(scaleData.GetHorizontalText());
                this.SetMirrored(scaleData.GetMirrored());
                this.SetHorizontalTextAlign(scaleData.GetHorizontalTextAlign());
                this.SetAutoGrid(scaleData.GetAutoGrid());
                // On a rotated region, vertical scales invert the mirrored flag they got from
                // scaleData.
                if (region.GetRotated() && position.IsVertical())
                {
                    this.SetMirrored(!this.GetMirrored());
                }
                // Vertical scales are drawn in horizontal coordinates. Every sub-rectangle is
                // rotated by 90 degrees using the region height.
                if (position.IsVertical())
                {
                    int height;
                    this.SetVertical(true);
                    height = region.Height;
                    rcScale.RotateTrans(90, height, 0);
                    rcOverview.RotateTrans(90, height, 0);
                    rcLegend.RotateTrans(90, height, 0);
                    rcLMargin.RotateTrans(90, height, 0);
                    rcRMargin.RotateTrans(90, height, 0);
                }
                else
                {
                    this.SetVertical(false);
                }
                // Text of 6 pixels or less is suppressed. This also doubles the tick heights in
                // CalcTicksSize and disables the legend.
                bool drawText = Math.Abs(style.GetTextStyle().GetHeight()) > 6;
                this.SetDrawText(drawText);
                this.DrawOverviewBar(pdc, rcOverview, range, scaleData, ref style);
                if (!scaleData.GetBinary())
                {
                    this.DrawLegend(pdc, rcLegend, range, scaleData, position, ref style);
                    this.DrawScale(pdc, rcScale, range, rcLMargin, rcRMargin, scaleData, position, ref style);
                }
                else
                {
                    this.DrawBinScale(pdc, rcScale, range, rcLMargin, rcRMargin, scaleData, position, ref style);
                }
                this.DrawTooltip(scale, rcBound, range, scaleData);
            }
        }

        /// <summary>
        /// Names for the m_State bit indexes used by the flag accessors.
        /// </summary>
        private enum eState
        {
            sfLogarithmic = 0,
            sfSideShifted = 1,
            sfRotated = 2,
            sfHorizontal = 3,
            sfMirrored = 4,
            sfVertical = 5,
            sfDrawText = 6,
            sfDrawOVBar = 7,
            sfAutoGrid = 8
        }
    }
}
