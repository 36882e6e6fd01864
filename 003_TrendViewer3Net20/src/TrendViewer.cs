using System;
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using System.ComponentModel;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Reflection;
using System.IO;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// The Trendviewer Component
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    [LicenseProvider(typeof(CLicProvider))]
    public class TrendViewer : UserControl, IFireEvent
    {
        #region Enums

        public enum tvGraphicMode : int
        {
            gGDI,				// mit dem GDI+ rendern existierende libraries\RendererGDI20\RendererGDI.dll
            gD3D				// mit DirectX9.0 rendern, libraries\RendererD3D90\RendererD3D.dll; es wird nur testweise unterstützt
        };

        #endregion

        #region Private Member

        CTrendView m_TrendView;
        CTrendGraphics m_TrendGraphics;

        uint m_ButtonFlags = 0;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label1;
        #endregion

        /// <summary>
        /// Constructor of TrendViewer
        /// </summary>
        public TrendViewer()
        {
            InitializeComponent();
            var trendLicense = (CLicClass)LicenseManager.Validate(typeof(TrendViewer), this);
            m_TrendView = new CTrendView(this);
            m_TrendGraphics = new CGDIGraphics(null);

            m_TrendView.SetGraphicMode(tvGraphicMode.gGDI);

            m_TrendView.Create();
        }

        /// <summary>
        /// Number of curve windows (default 1)
        /// </summary>
        /// <seealso cref="YScales"/> <seealso cref="TrendAuxLinesStart"/>
        public int Curves
        {
            get { return m_TrendView.GetCurves(); }
            set { m_TrendView.SetCurves(value); }
        }
        /// <summary>
        /// Docking/Undocking of scales  (default false) (?Professional version only)
        /// </summary>
        /// <seealso cref="ScaleSizeButton"/>
        public bool DockingScales
        {
            get
            { return m_TrendView.GetDockingScales(); }

            set
            {
                var license = new CTrendLicense();
                if (license.IsProfessional() == false)
                    return;
                m_TrendView.SetDockingScales(value);
            }
        }
        /// <summary>
        /// Show resize triangle on scales (default true)
        /// </summary>
        /// <seealso cref="DockingScales"/>
        public bool ScaleSizeButton
        {
            get
            {
                return m_TrendView.GetScaleSizeButton();
            }

            set
            {
                m_TrendView.SetScaleSizeButton(value);
            }
        }
        /// <summary>
        /// Interactiv use of control (default true)
        /// </summary>
        public bool Interactive
        {
            get
            {
                return m_TrendView.GetInteractive();
            }

            set
            {

                m_TrendView.SetInteractive(value);
            }
        }
        /// <summary>
        /// Use zooming function  (default zNone)
        /// </summary>
        /// <seealso cref="enumTrendZoom"/>
        public enumTrendZoom Zoom
        {
            get
            {
                return m_TrendView.GetZoom();
            }

            set
            {

                m_TrendView.SetZoom(value);
            }
        }
        /// <summary>
        /// Releasing of Mouse capture (only if Zoom is zMouse)  (default false) (?Professional version only)
        /// </summary>
        public bool ReleaseKey
        {
            get
            {
                return m_TrendView.GetReleaseKey();
            }

            set
            {
                var license = new CTrendLicense();
                if (license.IsProfessional() == false)
                    return;
                m_TrendView.SetReleaseKey(value);
            }
        }
        /// <summary>
        /// Show overview bar on scale (only if Zoom is zMouse or zVKeys) (default false) (?Professional version only)
        /// </summary>
        public bool OverviewBars
        {
            get
            {
                return m_TrendView.GetOverviewBars();
            }

            set
            {

                m_TrendView.SetOverviewBars(value);
            }
        }
        /// <summary>
        /// Exchange true type font with fixed font (when fixed font is missed)  (default false)
        /// </summary>
        public bool FixedFont
        {
            get
            {
                return m_TrendView.GetFixedFont();
            }

            set
            {

                m_TrendView.SetFixedFont(value);
            }
        }
        /// <summary>
        /// Scrolling strip charts or  sliding strip charts (default sscScroll)
        /// </summary>
        /// <seealso cref="enumStripChartsStyle"/>
        public enumStripChartsStyle StripChartsStyle
        {
            get
            {
                return m_TrendView.GetStripChartsStyle();
            }

            set
            {

                m_TrendView.SetStripChartsStyle(value);
            }
        }
        /// <summary>
        /// Align robin texts horizontal
        /// </summary>
        /// <seealso cref="HorizontalScTextAlign"/>
        public bool HorizontalScText
        {
            get
            {
                return m_TrendView.GetHorizontalScText();
            }

            set
            {

                m_TrendView.SetHorizontalScText(value);
            }
        }
        /// <summary>
        /// Show buttons which are assigned to function Set/ResetButtonMask
        /// </summary>
        /// <seealso cref="enumCurveButtons"/>
        public enumCurveButtons CurveButtons
        {
            get
            {
                return m_TrendView.GetCurveButtons();
            }

            set
            {

                m_TrendView.SetCurveButtons(value);
            }

        }
        /// <summary>
        /// Scale width factor
        /// </summary>
        /// <seealso cref="slcScaleWidthFactor"/>
        public double ScaleWidthFactor
        {
            get
            {
                return m_TrendView.GetScaleWidthFactor();
            }

            set
            {

                m_TrendView.SetScaleWidthFactor(value);
            }
        }
        /// <summary>
        /// Background color of TrendViewer
        /// </summary>
        /// <seealso cref="TrendBackColor"/>
        public Color BackColor
        {
            get
            {
                return m_TrendView.GetBackColor();
            }

            set
            {

                m_TrendView.SetBackColor(value);
            }
        }
        /// <summary>
        /// ForeColor of TrendViewer
        /// </summary>
        /// <seealso cref="TrendBackColor"/>
        public Color ForeColor
        {
            get
            {
                return m_TrendView.GetForeColor();
            }

            set
            {

                m_TrendView.SetForeColor(value);
            }
        }
        /// <summary>
        /// Background color of Curves window
        /// </summary>
        /// <seealso cref="ForeColor"/>
        public Color TrendBackColor
        {
            get
            {
                return m_TrendView.GetTrendBackColor();
            }

            set
            {

                m_TrendView.SetTrendBackColor(value);
            }
        }
        /// <summary>
        /// Backgorund color of overview bar
        /// </summary>
        public Color OvBarsBackColor {
            get {
                return m_TrendView.GetOvBarBackColor();
            }
            set {
                m_TrendView.SetOvBarBackColor(value);
            }
        }
        /// <summary>
        /// Background color of time range in overview bar
        /// </summary>
        public Color OvBarsRangeColor
        {
            get
            {
                return m_TrendView.GetOvBarRangeColor();
            }

            set
            {

                m_TrendView.SetOvBarRangeColor(value);
            }
        }
        /// <summary>
        /// Auto scaling scale when visibility changing
        /// </summary>
        /// <seealso cref="Scale.ActualRange"/>
        public bool AutoScaleVisibility
        {
            get
            { return m_TrendView.GetAutoScaleVisibility(); }
            set { m_TrendView.SetAutoScaleVisibility(value); }
        }
        /// <summary>
        /// Rotate all scales
        /// </summary>
        public bool Rotated
        {
            get { return m_TrendView.GetRotated(); }
            set { m_TrendView.SetRotated(value); }
        }
        /// <summary>
        /// Crosshair in curves
        /// </summary>
        public CTVCrosshair Crosshair
        {
            get
            {

                CLegendView crosshair = m_TrendView.GetCrosshair();
                if (crosshair != null)
                {
                    CTVCrosshair tvLegend = new CTVCrosshair(ref crosshair);
                    return tvLegend;
                }
                return null;
            }
            private set { }
        }
        /// <summary>
        /// License level of CTrendViewer
        /// </summary>
        public short LicLevel
        {
            get
            {
                CTrendLicense license = new CTrendLicense();
                return license.LicLevel();
            }
        }
        /// <summary>
        /// Number of the first aux line drawing index
        /// </summary>
        /// <seealso cref="TrendAuxLinesCount"/> <seealso cref="TrendAuxLinesStep"/>
        public short TrendAuxLinesStart
        {
            get { return m_TrendView.GetAuxLineStart(); }
            set { m_TrendView.SetAuxLineStart(value); }
        }
        /// <summary>
        /// Number of aux lines (default 0)
        /// </summary>
        /// <seealso cref="TrendAuxLinesStart"/> <seealso cref="TrendAuxLinesStep"/>
        public short TrendAuxLinesCount
        {
            get { return m_TrendView.GetAuxLineCount(); }
            set { m_TrendView.SetAuxLineCount(value); }
        }
        /// <summary>
        /// Stepping value aux lines (default 0)
        /// </summary>
        /// <seealso cref="TrendAuxLinesStart"/> <seealso cref="TrendAuxLinesCount"/> 
        public short TrendAuxLinesStep
        {
            get { return m_TrendView.GetAuxLineStep(); }
            set { m_TrendView.SetAuxLineStep(value); }
        }
        /// <summary>
        /// Scale factor for font
        /// </summary>
        /// <seealso cref="Font"/>
        public double FontScaleFactor
        {
            get { return m_TrendView.GetFontScaleFactor(); }
            set { m_TrendView.SetFontScaleFactor(value); }
        }
        /// <summary>
        /// Accumulate y scales in curve windows
        /// </summary>
        /// <seealso cref="Curves"/> <seealso cref="CTVYScale"/>
        public int YScales
        {
            get { return m_TrendView.GetYScales(); }
            set { m_TrendView.SetYScales(value); }
        }
        /// <summary>
        /// Lock updating on Draw method
        /// </summary>
        public bool LockUpdate
        {
            get { return m_TrendView.GetLockUpdate(); }
            set
            {
                m_TrendView.SetLockUpdate(value);
            }
        }
        /// <summary>
        /// Automatic calculation of grid dependency by scale range (default true)
        /// </summary>
        /// <seealso cref="Zoom"/>
        public bool AutoScaleGrid
        {
            get
            {
                return m_TrendView.GetAutoScaleGrid();
            }

            set
            {
                m_TrendView.SetAutoScaleGrid(value);
            }
        }
        /// <summary>
        /// Accumulate ruler and legend data in curves windows (default false)
        /// </summary>
        public bool ScaleLegends
        {
            get
            {
                return m_TrendView.GetScaleLegends();
            }

            set
            {
                m_TrendView.SetScaleLegends(value);
            }
        }
        /// <summary>
        /// Show data window in rulers and legends (default false)
        /// </summary>
        /// <seealso cref="Ruler.DataWindow"/> <seealso cref="CTVCrosshair.DataWindow"/>
        public bool DataWindows
        {
            get
            {
                return m_TrendView.GetDataWindows();
            }

            set
            {
                m_TrendView.SetDataWindows(value);
            }
        }
        /// <summary>
        /// Align horizont scale texts (default ST_ALIGN_CENTER)<br/>
        /// All values defined by <b><i>TextAlignmentFormatFlags</i></b>
        /// </summary>
        /// <seealso cref="HorizontalScText"/>
        public int HorizontalScTextAlign
        {
            get
            {
                return m_TrendView.GetHorizontalScTextAlign();
            }

            set
            {
                m_TrendView.SetHorizontalScTextAlign(value);
            }
        }
        /// <summary>
        /// Scale position in conjunction with <see cref="Rotated"/> (default rtLeftTop)
        /// </summary>
        /// <seealso cref="CScaleRegionizer.rTypes"/>
        public short Orientation
        {
            get
            { return (short) m_TrendView.GetOrientation();}
            set
            {
                var type = (CScaleRegionizer.rTypes)value;
                m_TrendView.SetOrientation(type);
            }
        }
        /// <summary>
        /// System time zones which found on the local machine.
        /// </summary>
        /// <seealso cref="CTVXScale.SetTimeZone"/> <seealso cref="CTVXScale.GetTimeZone"/>
        public string[] SystemTimeZones
        {
            get
            {
                return m_TrendView.GetSystemTimeZones();
            }
        }
        /// <summary>
        /// When set, TrendWindow optimized for many points count.
        /// </summary>
        public bool  OptimizePerformance
        {
            get
            {
                return m_TrendView.OptimizePerformance;
            }
            set
            {
                m_TrendView.OptimizePerformance = value;
            }
        }
        /// <summary>
        /// Background bitmap picture 
        /// </summary>
        public Bitmap TrendPicture
        {
            get { return m_TrendView.GetTrendPicture(); }
            set { m_TrendView.SetTrendPicture(value); }
        }
        /// <summary>
        /// Ruler of TrendViewer
        /// </summary>
        /// <seealso cref="Crosshair"/>
        public CTVRuler Ruler
        {
            get
            {
                CLegendView ruler = m_TrendView.GetLegend();
                if (ruler != null)
                {
                    CTVRuler tvRuler = new CTVRuler(ref ruler);
                    return tvRuler;
                }
                return null;
            }
            private set { }
        }
        /// <summary>
        /// Handling of aux lines
        /// </summary>
        public CTVLineStyle TrendAuxLineStyle
        {
            get
            {
                var lineStyle = m_TrendView.GetAuxLineStyle();
                if (lineStyle != null)
                {
                    CTVLineStyle tvLineStyle = new CTVLineStyle(ref lineStyle);
                    return tvLineStyle;
                }
                return null;
            }
            private set { }
        }
        /// <summary>
        /// Using the windows font
        /// </summary>
        /// <seealso cref="FontScaleFactor"/>
        new public Font Font
        {
            get
            { return m_TrendView.GetLogFont();}
            set
            {
                m_TrendView.SetLogFont(value);
                // Force OnFontChanged:
                EventArgs e = new EventArgs();
                base.OnFontChanged(e);
            }
        }
        /// <summary>
        /// Returns bitmap of current control
        /// </summary>
        public System.Drawing.Bitmap SnapShot
        {
            get
            {
                var bmp = new System.Drawing.Bitmap(Width, Height);
                DrawToBitmap(bmp, System.Drawing.Rectangle.FromLTRB(0, 0, Width, Height));
                return bmp;
            }
            private set
            {
                ;
            }

        }

        /// <summary>
        /// Create test data
        /// </summary>
        internal void CreateTestData(int count)
        {
            m_TrendView.CreateTestData(count);
        }
        /// <summary>
        /// Trend window create by scales in <c>rtNull</c> region
        /// </summary>
        /// <param name="top"></param>
        /// <param name="left"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        public void GetTrendWindow(ref int left, ref int top, ref int width, ref int height)
        {
            CRectEx rt = m_TrendView.GetCurveRect();
            var rotated = m_TrendView.GetRotated();
            left = rotated ? rt.Top : rt.Left;
            top = rotated ? Height - rt.Right : rt.Top;
            width = rotated ? rt.Height : rt.Width;
            height = rotated ? rt.Width : rt.Height;
        }
        /// <summary>
        /// Sets trend window create by scales in <c>rtNull</c> region
        /// </summary>
        /// <param name="top"></param>
        /// <param name="left"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <returns>returns true on success</returns>
        public bool SetTrendWindow(int left, int top, int width, int height)
        {
            return m_TrendView.SetCurveRect(left, top, width, height);
        }

        /// <summary>
        /// Prints the TrendViewer with <see cref="System.Drawing.Printing.PrintDocument"/>
        /// </summary>
        public void PrintTrend(System.Drawing.Printing.PrintDocument printDoc, int Left, int Top, int Width, int Height,
            bool Rotated, enumPrintLegendStyles LegendStyle)
        {
            m_TrendView.PrintTrend(printDoc, Left, Top, Width, Height, Rotated, LegendStyle);
        }

        /// <summary>
        /// Prints the TrendViewer with <see cref="Image"/>
        /// </summary>
        public void PrintTrend(ref Graphics aGraphics, int Left, int Top, int Width, int Height, bool Rotated, enumPrintLegendStyles LegendStyle)
        {
            m_TrendView.PrintTrend(ref aGraphics, Left, Top, Width, Height, Rotated, LegendStyle);
        }

        /// <summary>
        /// Return the factor to the margin
        /// </summary>
        /// <param name="margin"><see cref="enumMargins"/></param>
        /// <returns>Factor to margins</returns>
        public double GetMarginFactor(enumMargins margin)
        {
            return m_TrendView.GetMarginFactor((short)margin);
        }
        /// <summary>
        /// Sets the factor to the margin  (0 - 1)
        /// </summary>
        /// <param name="margin"><see cref="enumMargins"/></param>
        /// <param name="newValue"></param>
        public void SetMarginFactor(enumMargins margin, double newValue)
        {
            m_TrendView.SetMarginFactor((short)margin, newValue);
        }
        // X-SCALE

        /// <summary>
        /// Return the CTrendScale by its index, always the first XScale is returned via Scale[0];
        /// </summary>
        /// <example>Scale[0] // return the first Xscale object</example>
        /// <param name="index">X-Scale index</param>
        /// <returns><see cref="CTVXScale"/></returns>
        public CTVXScale GetXScale(int index)
        {
            CTrendScale trendScale = m_TrendView.GetTrendXScale(index);
            if (trendScale == null)
                return null;

            CTVXScale tvXScale = new CTVXScale(ref trendScale);
            return tvXScale;
        }

        /// <summary>
        /// Return the CTrendScale by its index
        /// </summary>
        /// <example>Scale[0] // return the first Yscale object</example>
        /// <param name="index">Y-Scale index (if YScale > 0 you must be specifying the scale)</param>
        /// <returns><see cref="CTVYScale"/></returns>
        public CTVYScale GetYScale(int index)
        {
            CTrendScale trendScale = m_TrendView.GetTrendYScale(index);
            if (trendScale == null)
                return null;

            CTVYScale tvYScale = new CTVYScale(ref trendScale);
            return tvYScale;
        }
        /// <summary>
        /// Returns pointer to the CTrendCurve object
        /// </summary>
        /// <param name="index">Curve index</param>
        /// <returns><see cref="CTVCurve"/> </returns>
        public CTVCurve GetCurve(short index)
        {
            int t = m_TrendView.GetCurves();
            if (index < 0 || index > t - 1)
                return null;

            CTrendCurve trendCurve = m_TrendView.GetTrendCurve(index);
            if (trendCurve == null)
                return null;

            CTVCurve tvCurve = new CTVCurve(ref trendCurve);
            return tvCurve;
        }

        /// <summary>
        /// Enabling overwritten cursor
        /// </summary>
        /// <param name="cursorIndex"></param>
        /// <param name="hNewCursor"></param>
        /// <returns>Success</returns>
        public bool SetTrendCursor(enumMouseCursor cursorIndex, Cursor hNewCursor)
        {
            return m_TrendView.SetOverloadedCursor(cursorIndex, hNewCursor);
        }

        void IFireEvent.RefreshTrendViewer()
        {
            Invalidate();
        }
        void IFireEvent.SetCursorPos(System.Drawing.Point point)
        {
            System.Windows.Forms.Cursor.Position = PointToScreen(point);
        }

        /// <summary>
        /// Returns a CTrendScale pointer with changed range
        /// </summary>
        void IFireEvent.FireXScaleChanged(ref CTrendScale pScale)
        {
            if (XScaleChanged == null)
                return;

            CTVXScale tvXScale = new CTVXScale(ref pScale);
            XScaleChanged(tvXScale);
        }
        /// <summary>
        /// Returns a CTrendScale pointer with changed range
        /// </summary>
        void IFireEvent.FireYScaleChanged(ref CTrendScale pScale)
        {
            if (YScaleChanged == null)
                return;

            CTVYScale tvYScale = new CTVYScale(ref pScale);
            YScaleChanged(tvYScale);
        }
        /// <summary>
        ///  Notifies the application that a CTrendCurve object changed
        /// </summary>
        /// <param name="pCurve"></param>
        void IFireEvent.FireCurveChanged(ref CTrendCurve pCurve)
        {
            if (CurveChanged == null)
                return;

            CTVCurve tvCurve = new CTVCurve(ref pCurve);
            CurveChanged(tvCurve);
        }
        /// <summary>
        /// Notifies the application that a Ruler object changed
        /// </summary>
        /// <param name="pLegend"></param>
        void IFireEvent.FireRulerPosChanged(ref CLegendView pLegend, ref CTrendCurve pCurve)
        {
            if (RulerPosChanged == null)
                return;

            CTVRuler tvRuler = new CTVRuler(ref pLegend);
            RulerPosChanged(tvRuler);
        }
        /// <summary>
        /// Notifies the application that a Crosshair object changed
        /// </summary>
        /// <param name="pLegend"></param>
        void IFireEvent.FireCrosshairPosChanged(ref CLegendView pLegend)
        {
            if (CrosshairPosChanged == null)
                return;

            CTVCrosshair tvCrosshair = new CTVCrosshair(ref pLegend);
            CrosshairPosChanged(tvCrosshair);
        }
        /// <summary>
        /// Notifies the application that a pScale object changed
        /// </summary>
        void IFireEvent.FireXScalePosChanged(ref CTrendScale pScale)
        {
            if (XScalePosChanged == null)
                return;

            CTVXScale tvXScale = new CTVXScale(ref pScale);
            XScalePosChanged(tvXScale);
        }
        /// <summary>
        /// Notifies the application that a pScale object changed
        /// </summary>
        void IFireEvent.FireYScalePosChanged(ref CTrendScale pScale)
        {
            if (YScalePosChanged == null)
                return;

            CTVYScale tvYScale = new CTVYScale(ref pScale);
            YScalePosChanged(tvYScale);
        }

        void IFireEvent.FireXScActualRangeChanged(ref CTrendScale pScale, CVariantValue<double> min, 
            CVariantValue<double> max)
        {
            if (XScActualRangeChanged == null)  
                return;

            CTVXScale tvXScale = new CTVXScale(ref pScale);
            
            double minConverted = 0;
            min.GetConvertValue(ref minConverted);
            double maxConverted = 0;
            max.GetConvertValue(ref maxConverted);

            XScActualRangeChanged(tvXScale, minConverted, maxConverted);
        }
        void IFireEvent.FireXScActualRangeChanging(ref CTrendScale pScale, CVariantValue<double>  min, 
            CVariantValue<double>  max)
        {
            if (XScActualRangeChanging == null)
                return;

            CTVXScale tvXScale = new CTVXScale(ref pScale);
            double minConverted = 0;
            min.GetConvertValue(ref minConverted);
            double maxConverted = 0;
            max.GetConvertValue(ref maxConverted);
            CLegendView legend = m_TrendView.GetLegend();
            XScActualRangeChanging(tvXScale, minConverted, maxConverted);
        }
        void IFireEvent.FireYScActualRangeChanged(ref CTrendScale pScale, CVariantValue<double> min, 
            CVariantValue<double> max)
        {
            if (YScActualRangeChanged == null)
                return;

            CTVYScale tvYScale = new CTVYScale(ref pScale);

            double minConverted = 0;
            min.GetConvertValue(ref minConverted);
            double maxConverted = 0;
            max.GetConvertValue(ref maxConverted);
            CLegendView legend = m_TrendView.GetLegend();
            YScActualRangeChanged(tvYScale, minConverted, maxConverted);
        }
        /// <summary>
        /// Notify the child of its YScActualRangeChangin
        /// </summary>
        void IFireEvent.FireYScActualRangeChanging(ref CTrendScale pScale, CVariantValue<double>  min,
            CVariantValue<double>  max)
        {
            CLegendView legend = m_TrendView.GetLegend();
            if (legend != null)
            {
                CTrendScale s = legend.GetRefScale();
                if (s == pScale) // make sure that the legend is not using the original!
                    legend.SetRefScale(null);
            }
            if (YScActualRangeChanging == null)
                return;

            CTVYScale tvYScale = new CTVYScale(ref pScale);

            double minConverted = 0;
            min.GetConvertValue(ref minConverted);
            double maxConverted = 0;
            max.GetConvertValue(ref maxConverted);

            YScActualRangeChanging(tvYScale, minConverted, maxConverted);
        }

        /// <summary>
        /// Notifies the application that a Pcurve object moved
        /// </summary>
        void IFireEvent.FireCurveMoved(ref CTrendCurve pCurve, CVariantValue<double>  oldX, CVariantValue<double>  oldY,
            CVariantValue<double>  actualX, CVariantValue<double>  actualY, CVariantValue<double>  movePoint)
        {
            if (CurveMoved == null)
                return;

            double oldXConverted = 0;
            oldX.GetConvertValue(ref oldXConverted);
            double oldYConverted = 0;
            oldY.GetConvertValue(ref oldYConverted);
            double actualXConverted = 0;
            actualX.GetConvertValue(ref actualXConverted);
            double actualYConverted = 0;
            actualY.GetConvertValue(ref actualYConverted);
            int movePointConverted = 0;
            movePoint.GetConvertValue(ref movePointConverted);

            CTVCurve tvCurve = new CTVCurve(ref pCurve);
            CurveMoved(tvCurve, oldXConverted, oldYConverted, actualXConverted, actualYConverted, movePointConverted);
        }

        /// <summary>
        /// Notifies the application that a pCurve object changed
        /// </summary>
        void IFireEvent.FireCurveAuxChanged(ref CTrendCurve pCurve)
        {
            if (CurveAuxChanged == null)
                return;

            CTVCurve tvCurve = new CTVCurve(ref pCurve);
            CurveAuxChanged(tvCurve);
        }
        /// <summary>
        /// Fires before all window curves will be drawn
        /// </summary>
        void IFireEvent.FirePreDrawCurves(CTrendGraphics trendDC, int left, int top, int width, int height)
        {
            if (PreDrawCurves == null)
                return;

            PreDrawCurves(trendDC, left, top, width, height);
        }
        /// <summary>
        /// Fires after all window curves drawn
        /// </summary>
        void IFireEvent.FirePostDrawCurves(CTrendGraphics trendDC, int left, int top, int width, int height)
        {
            if (PostDrawCurves == null)
                return;

            PostDrawCurves(trendDC, left, top, width, height);
        }
        /// <summary>
        /// Fires before the curve will be drawn
        /// </summary>
        void IFireEvent.FirePreDrawCurve(CTrendGraphics hDC, CTrendCurve pCurve, int left, int top, int width, int height)
        {

            if (PreDrawCurve == null)
                return;

            CTVCurve tvCurve = new CTVCurve(ref pCurve);
            PreDrawCurve(hDC, tvCurve, left, top, width, height);
        }
        /// <summary>
        /// Fires after the curve drawn
        /// </summary>
        void IFireEvent.FirePostDrawCurve(CTrendGraphics hDC, CTrendCurve pCurve, int left, int top, int width, int height)
        {

            if (PostDrawCurve == null)
                return;

            CTVCurve tvCurve = new CTVCurve(ref pCurve);
            PostDrawCurve(hDC, tvCurve, left, top, width, height);
        }

        /// <summary>
        /// Overloading of dynamic X scale texts
        /// </summary>
        void IFireEvent.FireXScaleTickText(CTrendScale pScale, int pos, ref string strText)
        {
            if (XScaleTickText == null)
                return;

            CTVXScale tvXScale = new CTVXScale(ref pScale);
            XScaleTickText(tvXScale, pos, ref strText);
        }
        /// <summary>
        /// Overloading of dynamic Y scale texts
        /// </summary>
        void IFireEvent.FireYScaleTickText(CTrendScale pScale, int pos, ref string strText)
        {
            if (YScaleTickText == null)
                return;

            CTVYScale tvYScale = new CTVYScale(ref pScale);
            YScaleTickText(tvYScale, pos, ref strText);
        }
        /// <summary>
        /// Fires when curve change it's yscale
        /// </summary>
        void IFireEvent.FireCurveYScaleChanged(ref CTrendCurve pCurve)
        {
            if (CurveYScaleChanged == null)
                return;

            CTVCurve tvCurve = new CTVCurve(ref pCurve);
            CurveYScaleChanged(tvCurve);
        }
        #region Delegates
        public delegate void XScaleChangedHandler(object xScale);
        public delegate void YScaleChangedHandler(object yScale);
        public delegate void CurveChangedHandler(object curve);
        public delegate void RulerPosChangedHandler(object ruler);
        public delegate void CrosshairPosChangedHandler(object crosshair);
        public delegate void XScalePosChangedHandler(object xScale);
        public delegate void YScalePosChangedHandler(object yScale);

        public delegate void XScActualRangeChangedHandler(object xScale, double min, double max);
        public delegate void YScActualRangeChangedHandler(object yScale, double min, double max);
        public delegate void XScActualRangeChangingHandler(object xScale, double min, double max);
        public delegate void YScActualRangeChangingHandler(object yScale, double min, double max);

        /// <summary>
        /// Fires when curve move hes curve line
        /// </summary>
        /// <param name="Curve"></param>
        /// <param name="oldX"></param>
        /// <param name="oldY"></param>
        /// <param name="actualX"></param>
        /// <param name="actualY"></param>
        /// <param name="movePoint"></param>
        public delegate void CurveMovedHandler(object Curve, double oldX, double oldY, double actualX, double actualY, int movePoint);

        /// <summary>
        /// Fires when curve get change on its aux lines
        /// </summary>
        /// <param name="curve"></param>
        public delegate void CurveAuxChangedHandler(object curve);

        /// <summary>
        /// Fires before all window curves will be drawn
        /// </summary>
        /// <param name="trendDC"></param>
        /// <param name="left"></param>
        /// <param name="top"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        public delegate void PreDrawCurvesHandler(CTrendGraphics trendDC, int left, int top, int width, int height);
        /// <summary>
        /// Fires after all window curves drawn
        /// </summary>
        /// <param name="trendDC"></param>
        /// <param name="left"></param>
        /// <param name="top"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        public delegate void PostDrawCurvesHandler(CTrendGraphics trendDC, int left, int top, int width, int height);
        /// <summary>
        /// Fires before the curve will be drawn
        /// </summary>
        /// <param name="trendDC"></param>
        /// <param name="pCurve"></param>
        /// <param name="left"></param>
        /// <param name="top"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        public delegate void PreDrawCurveHandler(CTrendGraphics trendDC, object pCurve, int left, int top, int width, int height);
        /// <summary>
        /// Fires after the curve drawn
        /// </summary>
        /// <param name="trendDC"></param>
        /// <param name="pCurve"></param>
        /// <param name="left"></param>
        /// <param name="top"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        public delegate void PostDrawCurveHandler(CTrendGraphics trendDC, object pCurve, int left, int top, int width, int height);
        /// <summary>
        /// Fires when XScale is requesting it's tick text
        /// </summary>
        /// <param name="xScale"></param>
        /// <param name="pos"></param>
        /// <param name="text"></param>
        public delegate void XScaleTickTextHandler(object xScale, int pos, ref string text);
        /// <summary>
        /// Fires when YScale is requesting it's tick text
        /// </summary>
        /// <param name="yScale"></param>
        /// <param name="pos"></param>
        /// <param name="text"></param>
        public delegate void YScaleTickTextHandler(object yScale, int pos, ref string text);
        /// <summary>
        /// Fires when curve change it's yscale
        /// </summary>
        /// <param name="Curve"></param>
        public delegate void CurveYScaleChangedHandler(object Curve);
        #endregion

        #region Event's

        /// <summary>
        /// Fires when x scale change its parameter, such as font, legends, etc
        /// </summary>
        public event XScaleChangedHandler XScaleChanged;
        /// <summary>
        /// Fires when y scale change its parameter, such as font, legends, etc
        /// </summary>
        public event YScaleChangedHandler YScaleChanged;
        /// <summary>
        /// Fires when curve change its parameter, such as font, legends, etc
        /// </summary>
        public event CurveChangedHandler CurveChanged;
        /// <summary>
        /// Fires when ruler position has been changed
        /// </summary>
        public event RulerPosChangedHandler RulerPosChanged;
        public event CrosshairPosChangedHandler CrosshairPosChanged;

        /// <summary>
        /// Fires when xscale visible area change
        /// </summary>
        public event XScalePosChangedHandler XScalePosChanged;
        /// <summary>
        /// Fires when yscale visible area change
        /// </summary>
        public event YScalePosChangedHandler YScalePosChanged;

        /// <summary>
        /// Notify the child of its ScActualRangeChanged
        /// </summary>
        public event XScActualRangeChangedHandler XScActualRangeChanged;
        /// <summary>
        /// Notify the child of its ScActualRangeChanged
        /// </summary>
        public event YScActualRangeChangedHandler YScActualRangeChanged;

        /// <summary>
        /// Notify the child of its ScActualRangeChangin
        /// </summary>
        public event XScActualRangeChangingHandler XScActualRangeChanging;
        /// <summary>
        /// Notify the child of its ScActualRangeChangin
        /// </summary>
        public event YScActualRangeChangingHandler YScActualRangeChanging;
        /// <summary>
        /// Fires when curve move hes curve line
        /// </summary>
        public event CurveMovedHandler CurveMoved;
        /// <summary>
        /// Fires when curve get change on its aux lines
        /// </summary>
        public event CurveAuxChangedHandler CurveAuxChanged;

        /// <summary>
        /// Fires before all window curves will be drawn
        /// </summary>
        public event PreDrawCurvesHandler PreDrawCurves;
        /// <summary>
        /// Fires after all window curves drawn
        /// </summary>
        public event PostDrawCurvesHandler PostDrawCurves;
        /// <summary>
        /// Fires before the curve will be drawn
        /// </summary>
        public event PreDrawCurveHandler PreDrawCurve;
        /// <summary>
        /// Fires after the curve drawn
        /// </summary>
        public event PostDrawCurveHandler PostDrawCurve;
        /// <summary>
        /// Overloading of dynamic X scale texts
        /// </summary>
        public event XScaleTickTextHandler XScaleTickText;
        /// <summary>
        /// Overloading of dynamic Y scale texts
        /// </summary>
        public event YScaleTickTextHandler YScaleTickText;
        /// <summary>
        /// Fires when curve change it's yscale
        /// </summary>
        public event CurveYScaleChangedHandler CurveYScaleChanged;
        #endregion


        #region Event Handler
        private void CTrendViewer_Load(Object sender, EventArgs e)
        {
            label1.Visible = false;
            ResizeRedraw = true;
            DoubleBuffered = true;
            m_TrendView.InitTooltip(this);  // after the first resizing firing
        }

        private void CTrendViewer_Paint(Object sender, PaintEventArgs e)
        {
            var rt = new Rectangle();
            rt.Height = ClientSize.Height;
            rt.Width = ClientSize.Width;
            CRectEx trendRT = new CRectEx(rt);
            if (trendRT.Height == 0 && trendRT.Width == 0)
                return;

            try
            {
                switch (m_TrendView.GetGraphicMode())
                {
                    case tvGraphicMode.gGDI:
                        m_TrendGraphics.SetDC(e.Graphics);
                        break;
                    case tvGraphicMode.gD3D:
                        break;  //unterstützt noch nicht, wird für die nächste Version getestet.
                    default:
                        m_TrendGraphics.SetDC(e.Graphics);
                        break;
                }
                m_TrendView.Draw(m_TrendGraphics, trendRT, false, true);
            }
            catch (System.Exception)
            { }
        }

        private void CTrendViewer_MouseDown(object sender, MouseEventArgs e)
        {
            var mouseHandler = new CMouseHandler();
            System.Drawing.Point point = new System.Drawing.Point(e.X, e.Y);
            mouseHandler.SetButtonFlags(ref m_ButtonFlags, e.Button);
            m_TrendView.OnButtonDown((uint)m_ButtonFlags, point);
        }

        private void CTrendViewer_MouseUp(object sender, MouseEventArgs e)
        {
            var mouseHandler = new CMouseHandler();
            System.Drawing.Point point = new System.Drawing.Point(e.X, e.Y);
            mouseHandler.ResetButtonFlags(ref m_ButtonFlags, e.Button);

            m_TrendView.OnButtonUp((uint)m_ButtonFlags, point);
        }
        private void CTrendViewer_MouseMove(object sender, MouseEventArgs e)
        {
            var mouseHandler = new CMouseHandler();
            System.Drawing.Point point = new System.Drawing.Point(e.X, e.Y);
            mouseHandler.SetButtonFlags(ref m_ButtonFlags, e.Button);
            m_TrendView.OnMouseMove((uint)m_ButtonFlags, point);
            OnSetCursor(0, 0);
        }

        private void CTrendViewer_KeyDown(object sender, KeyEventArgs e)
        {
        }

        private void TrendViewer_Resize(Object sender, EventArgs e)
        {
            if (m_TrendView != null)        // because it will paint BEFORE the m_TrendView object is valid, NOT on C++
                m_TrendView.OnSize(0, this.Width, this.Height);
        }

        private bool OnSetCursor(uint nHitTest, uint message)
        {

            var cursor = m_TrendView.OnSetCursor();
            Cursor hCursor = null;
            if (cursor < 0)
            {
                hCursor = Cursors.Default;
            }
            else
            {
                Cursor hOverloadedCursor = m_TrendView.GetOverloadedCursor();
                if (hOverloadedCursor != null)
                    hCursor = hOverloadedCursor;
                else
                    hCursor = LoadCursor(cursor);
            }

            return (Cursor = hCursor) != null;
        }
        /// <summary>
        /// Lädt den Cursor
        /// </summary>
        /// <param name="cursorId"></param>
        /// <returns></returns>
        private Cursor LoadCursor(enumMouseCursor cursorId)
        {
            var strResource = string.Empty;
            var nameSpace = this.GetType().Namespace;
            switch (cursorId)
            {
                case enumMouseCursor.mcDefault:
                    strResource = nameSpace + ".Ressource.default.cur";
                    break;
                case enumMouseCursor.mcRulerVert:
                    strResource = nameSpace + ".Ressource.trendrulerv.cur";
                    break;
                case enumMouseCursor.mcRulerHoriz:
                    strResource = nameSpace + ".Ressource.trendrulerh.cur";
                    break;
                case enumMouseCursor.mcCurveRulerHoriz:
                    strResource = nameSpace + ".Ressource.crulerh.cur";
                    break;
                case enumMouseCursor.mcCurveRulerVert:
                    strResource = nameSpace + ".Ressource.crulerv.cur";
                    break;
                case enumMouseCursor.mcAuxline:
                    strResource = nameSpace + ".Ressource.cauxline.cur";
                    break;
                case enumMouseCursor.mcCurve:
                    strResource = nameSpace + ".Ressource.ccurve.cur";
                    break;
                case enumMouseCursor.mcCurvePoint:
                    strResource = nameSpace + ".Ressource.ccurvepoint.cur";
                    break;
                case enumMouseCursor.mcScaleL:
                    strResource = nameSpace + ".Ressource.mscalehl.cur";
                    break;
                case enumMouseCursor.mcScaleR:
                    strResource = nameSpace + ".Ressource.mscalehr.cur";
                    break;
                case enumMouseCursor.mcScaleB:
                    strResource = nameSpace + ".Ressource.mscalehb.cur";
                    break;
                case enumMouseCursor.mcSize:
                    strResource = nameSpace + ".Ressource.mcsize.cur";
                    break;
                case enumMouseCursor.mcTrendL:
                    strResource = nameSpace + ".Ressource.mtrendhl.cur";
                    break;
                case enumMouseCursor.mcTrendR:
                    strResource = nameSpace + ".Ressource.mtrendhr.cur";
                    break;
                case enumMouseCursor.mcTrendB:
                    strResource = nameSpace + ".Ressource.mtrendhb.cur";
                    break;
            }
            if (strResource != string.Empty)
            {
                Stream myStream = null;
                myStream = Assembly.GetExecutingAssembly().GetManifestResourceStream(strResource);

                if (myStream != null)
                    return new Cursor(myStream);
            }
            else
                return Cursors.Default;
            return Cursors.Default;
        }

        private void CTrendViewer_Layout(object sender, LayoutEventArgs e)
        {

        }

        private void CTrendViewer_Scroll(object sender, ScrollEventArgs e)
        {

        }

        private void CTrendViewer_Move(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(70, 84);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(480, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Hallo, ich bin der TrendViewer ! Bitte meine Größe im Designer aus Testzwecken NIC" +
                "HT verändern !";
            this.label1.Visible = false;
            // 
            // CTrendViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.label1);
            this.Name = "TrendViewer";
            this.Size = new System.Drawing.Size(795, 594);
            this.Load += new System.EventHandler(this.CTrendViewer_Load);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.CTrendViewer_Paint);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.CTrendViewer_Layout);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.CTrendViewer_MouseMove);
            this.Scroll += new System.Windows.Forms.ScrollEventHandler(this.CTrendViewer_Scroll);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.CTrendViewer_MouseDown);
            this.Resize += new System.EventHandler(this.TrendViewer_Resize);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.CTrendViewer_MouseUp);
            this.Move += new System.EventHandler(this.CTrendViewer_Move);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.CTrendViewer_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        #endregion
    }
}
