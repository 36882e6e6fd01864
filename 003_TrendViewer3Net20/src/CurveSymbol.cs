/*
 * Draws small marker symbols at curve points. CPolylineCurveSymbol scales one of twelve built-in
 * polylines, or a user-supplied point set, around the target point and draws it as one polygon
 * with the given pen. The built-in polylines use coordinates within -100..100. CPolyBmpCurveSymbol
 * renders the same polyline into a 12×12 transparent bitmap and copies it centred on the point.
 * CBitmapCurveSymbol draws the first image of a file loaded through SetUserSymbol. The built-in
 * tables sit in a static list that the first constructed polyline symbol fills. GetAsBitmap gives
 * each kind a small preview image.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using LANTAVIA.Libraries.TrendLib;
using System.Windows.Forms;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// Represents a polyline-based curve symbol which is drawn, if one of the points of the related	curve is drawn
    /// </summary>
    /// <remarks>
    /// <para>The <b>CPolylineCurveSymbol</b> derives from the base class <see cref="CCurveSymbol">CCurveSymbol</see> and defines 
    /// the interface of this base class.</para>
    /// <para>Symbols derived from this class are drawn, if one of the points of the associated curve is drawn.</para>
    /// <para>Symbols of this kind are defined through polylines, thus they are internally sets of union points, 
    /// which are defined in a user-defined coordinate system.
    /// The attribute <see cref="SetFactor">Factor</see> defines the symbol size controlling the mapping between both coordinate systems.</para>
    /// <para>Symbols of this kind are defined either through a set of standard symbol types or using a user-defined table of polylines.</para>
    /// <para>Use the <see cref="CTrendCurve">CTrendCurve</see> object and <see cref="CTrendCurve.GetSymbol">GetSymbol</see> function to
    /// access a curve's symbol.</para>
    /// </remarks>

    public class CPolylineCurveSymbol : CCurveSymbol
    {
        #region Symbols

        /// <summary>
        /// DrawSymbol compares ids against this value and redirects ids above it to tcOctX.
        /// </summary>
        internal const int MAXSYMBOLS = 12;

        /// <summary>
        /// Pixel size used by GetAsBitmap and by CPolyBmpCurveSymbol, which draw at a fixed 12 and
        /// report it from GetSize.
        /// </summary>
        protected const int MAX_WIDTH = 12;
        protected const int MAX_HEIGHT = 12;
 
        #region Symbol_Data

        /// <summary>
        /// Shared by all instances. A symbol's enumCurveSymbols value is its index here, in the
        /// order InitSymbols adds the tables.
        /// </summary>
        internal static List<Point[]> Symbols = new List<Point[]>();

        /// <summary>
        /// Each outline repeats its first point at the end, so the polygon closes on the same
        /// vertex it started from.
        /// </summary>
        internal static Point[] SymbTriangle = new Point[]{new Point (-80,60), new Point (0,-100), new Point (80,60), new Point (-80,60)};

        internal static Point[] SymbQuad = new Point[]{new Point (-71,-71), new Point (-71,71), new Point (71,71), new Point (71,-71), new Point (-71,-71)};

        internal static Point[] SymbRhomb = new Point[]{new Point (-100, 0), new Point (0,-100), new Point (100, 0), new Point (0,100), new Point (-100, 0)};

        internal static Point[] SymbOct = new Point[]{new Point (-90,0), new Point (-64,64), new Point (0,90), new Point (64,64), new Point (90,0), new Point (64,-64), new Point (0,-90), new Point (-64,-64), new Point (-90,0)};

        /// <summary>
        /// Open strokes return to (0,0) before the next bar, so a single polygon path can trace
        /// both bars of the cross.
        /// </summary>
        internal static Point[] SymbCross = new Point[]{new Point (-100,0), new Point (100,0), new Point (0,0), new Point (0,-100), new Point (0,100), new Point (0,0)};

        internal static Point[] SymbX = new Point[]{new Point (-71,-71), new Point (71,71), new Point (0,0), new Point (-71,71), new Point (71,-71), new Point (0,0)};

        internal static Point[] SymbDCross = new Point[]{new Point (-100,0), new Point (100, 0), new Point (0,0), new Point (0,-100), new Point (0,100), new Point (0,0), new Point (-71,-71), new Point (71,71), new Point (0,0), new Point (-71,71), new Point (71,-71), new Point (0,0)};

        internal static Point[] SymbQuadCross = new Point[]{new Point (-71,-71), new Point (-71,71), new Point (71,71), new Point (71,-71), new Point (-71,-71), new Point (-71,0), new Point (71,0), new Point (0,0), new Point (0,-71), new Point (0,71)};

        internal static Point[] SymbQuadX = new Point[]{new Point (-71,-71), new Point (-71,71), new Point (71,71), new Point (71,-71), new Point (-71,-71), new Point (71,71), new Point (71,-71), new Point (-71,71)};

        internal static Point[] SymbRhombCross = new Point[]{new Point (-100, 0), new Point (0,-100), new Point (100, 0), new Point (0,100), new Point (-100, 0), new Point (100, 0), new Point (0,100), new Point (0,-100)};

        internal static Point[] SymbOctCross = new Point[]{new Point (-90,0), new Point (-64,64), new Point (0,90), new Point (64,64), new Point (90,0), new Point (64,-64), new Point (0,-90), new Point (-64,-64), new Point (-90,0), new Point (90,0), new Point (0,0), new Point (0,-90), new Point (0,90)};

        internal static Point[] SymbOctX = new Point[]{new Point (-64,64), new Point (0,90), new Point (64,64), new Point (90,0), new Point (64,-64), new Point (0,-90), new Point (-64,-64), new Point (-90,0), new Point (-64,64), new Point (64,-64), new Point (0,0), new Point (-64,-64), new Point (64,64) };

        /// <summary>
        /// Indexed like Symbols. Each SymbolPoints entry equals the length of the matching table: 4
        /// for the triangle, 12 for SymbDCross, 13 for both octagon crosses.
        /// </summary>
        private int[] SymbolLines = new int[] { 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1 };
        private int[] SymbolPoints = new int[] { 4, 5, 5, 9, 6, 6, 12, 10, 8, 8, 13, 13 };
        #endregion

        #endregion

        #region User_Defined_Symbol

        /// <summary>
        /// -1 means no user-defined symbol has been set; DrawSymbol then treats tcUserDefined as
        /// tcOctX.
        /// </summary>
        private int m_NrLines = -1;
        private int m_NrPoints;
        /// <summary>
        /// Scale multiplier applied in DrawSymbol unless bIgnoreFactor is true.
        /// </summary>
        private double m_Factor = 1.0;
        /// <summary>
        /// Flat list of all user points; m_UDSNrPoints holds how many of them belong to each line.
        /// DrawSymbol reads only the flat list and m_NrPoints.
        /// </summary>
        private List<Point> m_UDSPoints = new List<Point>();
        private List<int> m_UDSNrPoints = new List<int>();


        #endregion

        #region Constructor/Destructor

        internal CPolylineCurveSymbol()
        {
            InitSymbols();
            m_NrLines = -1;
            m_NrPoints = 0;
        }

        internal CPolylineCurveSymbol(enumCurveSymbols symbolId)
        {
            InitSymbols();
            m_NrLines = -1;
            m_NrPoints = 0;
            SetValue(symbolId);
        }

        #endregion

        private void InitSymbols()
        {
            // The static list is filled only once; any later instance sees Count > 0 and returns.
            if (Symbols.Count > 0) return;
            Symbols.Add(SymbTriangle);
            Symbols.Add(SymbQuad);
            Symbols.Add(SymbRhomb);
            Symbols.Add(SymbOct);
            Symbols.Add(SymbCross);
            Symbols.Add(SymbX);
            Symbols.Add(SymbDCross);
            Symbols.Add(SymbQuadCross);
            Symbols.Add(SymbQuadX);
            Symbols.Add(SymbRhombCross);
            Symbols.Add(SymbOctCross);
            Symbols.Add(SymbOctX);
        }

        #region Drawing

        internal override void DrawSymbol(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, CLineStyle lineStyle,
            Point point, int size, bool bIgnoreFactor)
        {
            // A negative id such as tcInvalid draws nothing.
            if ((int) m_SymbolId < 0) return;

                Point[] points = null;
                int i = 0;
                int nPoints = 0;
                Point[] pSrc = null;

                // Out-of-range ids are rewritten in the stored field, so the fallback to tcOctX
                // outlasts this call.
                if ((int) m_SymbolId > MAXSYMBOLS) m_SymbolId = enumCurveSymbols.tcOctX;

                // Selecting tcUserDefined before any user points are set also switches the stored
                // id to tcOctX.
                if (m_SymbolId == enumCurveSymbols.tcUserDefined && m_NrLines < 0) m_SymbolId = enumCurveSymbols.tcOctX;

                if (m_SymbolId == enumCurveSymbols.tcUserDefined)
                {
                    nPoints = m_NrPoints;
                    pSrc = m_UDSPoints.ToArray();
                }
                else
                {
                    nPoints = SymbolPoints[(int) m_SymbolId];
                    int lines = SymbolLines[(int) m_SymbolId];
                    pSrc = Symbols[(int) m_SymbolId];
                }
                points = new Point[nPoints];
                double factor = bIgnoreFactor ? 1 : m_Factor;
                // Source coordinates reach about ±100, so dividing size by 250 maps them to about
                // ±0.4·size. Example: size 12 and factor 1 give fsize 0.048. The triangle apex
                // (0,-100) then gives (int)(-4.8) = -4, so it lands 4 pixels above the point.
                double fsize = (double) size/250.0*factor;
                for (i = 0; i < nPoints; i++)
                {
                    points[i].X = point.X + (int) (pSrc[i].X*fsize);
                    points[i].Y = point.Y + (int) (pSrc[i].Y*fsize);
                }
                // All points go into one DrawPolygon call, which also joins the last point back to
                // the first.
                pdc.DrawPolygon(lineStyle.GetPen(), points);
        }

        #endregion

        #region GetValue/SetValue

        internal override double GetFactor()
        {
            return m_Factor;
        }

        internal override void SetFactor(double value)
        {
            m_Factor = value;
        }

        /// <summary>
        /// Returns the constant 10; the value is not derived from the symbol tables.
        /// </summary>
        internal override int LastSymbol()
        {
            return 10;
        }

        #endregion

        /// <summary>
        /// The copy takes only the symbol id. Its factor and user-defined points stay at their
        /// defaults.
        /// </summary>
        internal override CCurveSymbol GetSymbol()
        {
            var symbol = new CPolylineCurveSymbol();
            symbol.SetValue(GetValue());
            return symbol;
        }

        /// <summary>
        /// Returns (-1,-1), because the drawn size here follows the size argument and the factor.
        /// The bitmap-backed classes return a fixed size instead.
        /// </summary>
        internal override Size GetSize()
        {
            return new Size(-1, -1);
        }

        internal bool GetPosition()
        {
            return false;
        }

        #region User_Defined_Symbol

        /// <summary>
        /// The point count is the sum of pNrPoints over nLines, so pPoints must hold at least that
        /// many points. Earlier user data is cleared only if a user symbol was set before. The
        /// symbol id itself is not changed here.
        /// </summary>
        internal void SetUserDefinedSymbol(ref Point[] pPoints, ref int[] pNrPoints, int nLines)
        {
            int i = 0;
            m_NrPoints = 0;
            for (i = 0; i < nLines; i++) m_NrPoints += pNrPoints[i];
            if (m_NrLines >= 0)
            {
                m_UDSPoints.Clear();
                m_UDSNrPoints.Clear();
            }

            m_UDSPoints.Capacity = m_NrPoints;
            m_UDSNrPoints.Capacity = nLines;
            m_NrLines = nLines;
            for (i = 0; i < m_NrPoints; i++)
            {
                m_UDSPoints.Add(pPoints[i]);
            }
            for (i = 0; i < nLines; i++)
            {
                m_UDSNrPoints.Add(pNrPoints[i]);
            }
        }

        /// <summary>
        /// Same as the overload above, but builds the points from parallel X and Y arrays. Example:
        /// pNrPoints {3,2} with nLines 2 takes entries 0..4 of both arrays as 5 points.
        /// </summary>
        internal void SetUserDefinedSymbol(ref int[] pXPoints, ref int[] pYPoints, ref int[] pNrPoints, int nLines)
        {
            int i = 0;
            m_NrPoints = 0;
            for (i = 0; i < nLines; i++) m_NrPoints += pNrPoints[i];
            if (m_NrLines >= 0)
            {
                m_UDSPoints.Clear();
                m_UDSNrPoints.Clear();
            }

            m_UDSPoints.Capacity = m_NrPoints;
            m_UDSNrPoints.Capacity = nLines;

            for (int j = 0; j < m_NrPoints; j++)
            {
                m_UDSPoints.Add(new Point(pXPoints[j], pYPoints[j]));
            }

            m_NrLines = nLines;
            for (i = 0; i < nLines; i++) 
                m_UDSNrPoints.Add(pNrPoints[i]);
        }

        #endregion

        #region GetValue/SetValue

        public override enumCurveSymbols GetValue()
        {
            return m_SymbolId;
        }

        /// <summary>
        /// Negative ids become tcInvalid, ids above 11 become tcOctCross, and ids 0..11 are kept.
        /// </summary>
        public override void SetValue(enumCurveSymbols newValue)
        {
            if ((int) newValue <= -1) m_SymbolId = enumCurveSymbols.tcInvalid;
            else if ((int) newValue > 11) m_SymbolId = enumCurveSymbols.tcOctCross;
            else m_SymbolId = newValue;
        }

        #endregion
        // Copy symbol to Bitmap
        public override Bitmap GetAsBitmap(CTVLineStyle lineStyle)
        {
            // The preview is a transparent 12×12 canvas with the symbol centred at (6,6) at size
            // MAX_WIDTH and the factor ignored. The half-extent is about 12/250·100 ≈ 4 pixels, so
            // the shape fits.
            var pBitmap = new Bitmap(12,12);
            pBitmap.MakeTransparent();
            var g = LANTAVIA.Libraries.TrendLib.MfcLib.CGDIGraphics.FromImage(pBitmap);
            var pdc = new LANTAVIA.Libraries.TrendLib.MfcLib.CGDIGraphics(g);

            var pos = new Point(6, 6);
            // Only the colour of lineStyle is used; the preview is always solid with width 1.
            var m_StyleL = new CLineStyle();
            m_StyleL.SetColor(lineStyle.Color);
            m_StyleL.SetStyle(System.Drawing.Drawing2D.DashStyle.Solid);
            m_StyleL.SetWidth(1);
            DrawSymbol(pdc, m_StyleL, pos, MAX_WIDTH, true);

            return pBitmap;
        }
    }

    /// <summary>
    /// Draws the polyline symbol through a 12×12 off-screen bitmap, so it always appears at a fixed
    /// pixel size whatever size is requested.
    /// </summary>
    public class CPolyBmpCurveSymbol : CPolylineCurveSymbol
    {
        #region Constructor/Destructor

        internal CPolyBmpCurveSymbol()
            :
                base()
        {
        }

        internal CPolyBmpCurveSymbol(enumCurveSymbols symbolId)
            :
                base()
        {
            // Runs base() and then SetValue, reaching the same state as the base constructor that
            // takes an id.
            SetValue(symbolId);
        }

        #endregion

        #region Drawing

        internal override void DrawSymbol(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, CLineStyle lineStyle,
            Point point, int size, bool bIgnoreFactor)
        {
            // Invalid ids draw nothing, as in the base class.
            if (GetValue() < 0) return;

            // A new bitmap is created on every draw.
            var pBitmap = new Bitmap(12, 12);
            pBitmap.MakeTransparent();
            var g = LANTAVIA.Libraries.TrendLib.MfcLib.CGDIGraphics.FromImage(pBitmap);
            var pMemCtx = new LANTAVIA.Libraries.TrendLib.MfcLib.CGDIGraphics(g);
            var pos = new Point(6, 6);
            // The size argument is replaced by MAX_WIDTH, so the symbol is always rendered at 12.
            base.DrawSymbol(pMemCtx, lineStyle, pos, MAX_WIDTH, bIgnoreFactor);

            // Offsets by 6 so the bitmap centre (6,6) lands on the target point.
            var rect = new Rectangle(point.X - 6, point.Y - 6, 12, 12);
            pdc.DrawImageUnscaledAndClipped(pBitmap, rect);
        }

        #endregion

        #region GetValue/SetValue

        internal override double GetFactor()
        {
            // Reports 0. SetFactor ignores its input, so the inherited m_Factor stays at 1.0.
            return 0.0;
        }

        internal override void SetFactor(double value)
        {
        }

        internal override int LastSymbol()
        {
            return base.LastSymbol();
        }

        #endregion

        internal override Size GetSize()
        {
            return new Size(MAX_WIDTH, MAX_HEIGHT);
        }
    }

    /// <summary>
    /// Marker drawn from an image file instead of a polyline; the symbol id does not affect
    /// DrawSymbol, which always draws image 0.
    /// </summary>
    public class CBitmapCurveSymbol : CCurveSymbol
    {
        #region Constructor/Destructor

        internal CBitmapCurveSymbol()
        {
            m_ImgList = new ImageList();
            // The ImageList stores images at 16×16, this class's own MAX_WIDTH and MAX_HEIGHT, so
            // loaded files are resized to that size.
            m_ImgList.ImageSize = new Size(MAX_WIDTH, MAX_HEIGHT);
            m_ImgList.TransparentColor = Color.Transparent;
        }

        #endregion

        #region Drawing

        internal override void DrawSymbol(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, CLineStyle lineStyle, Point point, int size, bool bIgnoreFactor)
        {
            // With no image loaded, nothing is drawn.
            if (m_ImgList.Images.Count <= 0) return;
            var pImg = m_ImgList.Images[0] as Bitmap;
            var pg = Graphics.FromImage(pImg);
            pImg.MakeTransparent();
            // A 16×16 rectangle starting 8 pixels left of and above the point centres the image on
            // it.
            Rectangle rect = new Rectangle(point.X - MAX_WIDTH / 2, point.Y - MAX_HEIGHT / 2, MAX_WIDTH, MAX_HEIGHT);
            pdc.DrawImageUnscaledAndClipped(pImg, rect);
        }

        #endregion

        #region GetValue/SetValue

        internal override double GetFactor()
        {
            return 0.0;
        }

        internal override void SetFactor(double value)
        {
        }

        internal override int LastSymbol()
        {
            return -1;
        }

        internal override CCurveSymbol GetSymbol()
        {
            var symbol = new CBitmapCurveSymbol();
            // The copy reloads the image from the stored path. If that file no longer exists, the
            // copy holds no image.
            symbol.SetUserSymbol(GetUserSymbol());
            return symbol;
        }

        internal override Size GetSize()
        {
            return new Size(MAX_WIDTH, MAX_HEIGHT);
        }

        #endregion

        #region Public_Methods

        public override enumCurveSymbols GetValue()
        {
            return m_SymbolId;
        }

        public override void SetValue(enumCurveSymbols newValue)
        {
            if ((int) newValue <= -1) m_SymbolId = enumCurveSymbols.tcInvalid;
            else if ((int) newValue >= m_ImgList.Images.Count) m_SymbolId = enumCurveSymbols.tcOctX;
            else m_SymbolId = newValue;
        }

        /// <summary>
        /// If the file exists, loads it as a Bitmap, replaces any previous image, records the path
        /// and sets the id to tcInvalid. A missing file returns false and leaves all state
        /// unchanged.
        /// </summary>
        public override bool SetUserSymbol(string strFile)
        {
            if (System.IO.File.Exists(strFile))
            {
                Image pImg = new Bitmap(strFile);
                m_ImgList.Images.Clear();
                m_ImgList.Images.Add(pImg);
                m_UserSymbol = strFile;
                SetValue(enumCurveSymbols.tcInvalid);
                return true;
            }
            return false;
        }

        public override string GetUserSymbol()
        {
            return m_UserSymbol;
        }

        // Copy symbol to Bitmap
        public override Bitmap GetAsBitmap(CTVLineStyle lineStyle)
        {
            var pBitmap = new Bitmap(12, 12);
            pBitmap.MakeTransparent();
            // With no image loaded, the empty transparent 12×12 bitmap is returned; otherwise
            // image 0 of the ImageList is returned.
            if (m_ImgList.Images.Count <= 0) return pBitmap;
            pBitmap = m_ImgList.Images[0] as Bitmap;
            return pBitmap;
        }
        #endregion

        #region Bitmap_Of_Curvesymbol

        private const int MAX_WIDTH = 16;
        private const int MAX_HEIGHT = 16;

        #endregion

        #region Image_Of_Curve

        /// <summary>
        /// Path of the last loaded file; it stays empty until SetUserSymbol succeeds.
        /// </summary>
        private string m_UserSymbol = string.Empty;
        private ImageList m_ImgList;

        #endregion

    }

}
