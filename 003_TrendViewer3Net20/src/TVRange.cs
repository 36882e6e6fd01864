/*
 * Wraps a scale's value range for COM clients and implements the ruler view that marks one
 * position across a trend chart. CTVRange forwards the Min/Max, ActualMin/ActualMax and
 * DataMin/DataMax pairs to a CScaleRange, offering each value both as a double and as a DateTime
 * through OLE Automation date conversion. CRulerView is a CLegendView that draws a horizontal or
 * vertical ruler: SetScValue places it via GetPosition, GetScValue turns its pixel center back
 * into a value via GetValue, and GetCurveValue interpolates a curve between neighbouring samples.
 * HitTest records the orientation that was hit in m_HitRulerType, and AttachViewType later applies
 * it through SetViewType, which resets the stored center.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
  /// <summary>
  /// Summary description for CTVRange.
  /// </summary>
  [ComVisible(true)]
  public class CTVRange
    {
    #region members & constructs
        /// <summary>
        /// The wrapped range; each property below checks it for null and falls back to a default
        /// when detached.
        /// </summary>
        private CScaleRange m_pRange;
        /// <summary>
        /// Parameterless construction stays inside this class and yields a detached wrapper.
        /// </summary>
        private CTVRange()
        {
            m_pRange = null;
        }
        /// <summary>
        /// Binds to an existing range; the ref argument is only read.
        /// </summary>
        internal CTVRange(ref CScaleRange range)
        {
            Attach(ref range);
        }

        internal void Dispose()
        {
        }

        /// <summary>
        /// Replaces the wrapped range; later reads and writes go to the new object.
        /// </summary>
        internal void Attach(ref CScaleRange pRange)
        {
            m_pRange = pRange;
        }

        internal CScaleRange GetObject()
        {
            return m_pRange;
        }

        /// <summary>
        /// Reads the stored minimum converted to double through GetConvertValue; 0.0 when detached.
        /// </summary>
        public double Min
        {
            get {
                if (m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetMin().GetConvertValue(ref v);
                    return v;
                }
                return 0.0;
                }
            set {
                if ( m_pRange != null )
                {
                    // Each write wraps the double in a new CVariantValue before handing it to the
                    // range.
                    CVariantValue<double> val = new CVariantValue<double>(value);
                    m_pRange.SetMin(val);
                }
                }
        }
        /// <summary>
        /// The same stored number as Min, read as an OLE Automation date in which whole days count
        /// from the format's epoch and the fraction is the time of day, so adding 0.5 means 12
        /// hours later. Detached, the getter returns the current local time rather than a fixed
        /// value, so two reads can differ.
        /// </summary>
        public System.DateTime MinDateTime
        {
            get{
                if (m_pRange != null)
                  {
                    double v = 0;
                    m_pRange.GetMin().GetConvertValue(ref v);
                    System.DateTime dt = System.DateTime.FromOADate(v);
                    return dt;
                  }
                return System.DateTime.Now;
              }
            set {
                if (m_pRange != null)
                   {
                     // ToOADate produces the same day-and-fraction number, so Min and MinDateTime
                     // stay two views of one stored value.
                     double d = value.ToOADate();
                     CVariantValue<double> val = new CVariantValue<double>(d);
                     m_pRange.SetMin(val);
                   }
                }
        } 
        /// <summary>
        /// Maximum as a double, same pattern as Min; 0.0 when detached.
        /// </summary>
        public double Max
        {
            get  
            {
                if (m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetMax().GetConvertValue(ref v);
                    return v;
                }
                return 0.0;
            }
	        set 
            {
                if ( m_pRange != null )
                {
                    CVariantValue<double> val = new CVariantValue<double>(value);
                    m_pRange.SetMax(val);
                }
            }
        }
        /// <summary>
        /// Maximum as an OLE Automation date; the current time when detached.
        /// </summary>
        public System.DateTime MaxDateTime
        {
            get {
                    if(m_pRange != null)
                      {
                        double v = 0;
                        m_pRange.GetMax().GetConvertValue(ref v);
                        System.DateTime dt = System.DateTime.FromOADate(v);
                        return dt;
                      }
                    return System.DateTime.Now;
                }
            set {
                if (m_pRange != null)
                {
                  double d = value.ToOADate();
                  CVariantValue<double> val = new CVariantValue<double>(d);
                  m_pRange.SetMax(val);
                }
                }
        } 
        /// <summary>
        /// ActualMin is a separate stored value from Min, with the same double access and 0.0
        /// detached default.
        /// </summary>
        public double ActualMin
        {
            get {
                if(m_pRange != null)
                  {
                    double v = 0;
                    m_pRange.GetActualMin().GetConvertValue(ref v);
                    return v;
                  }
                return 0.0; 
                }
            set {
                if (m_pRange != null)
                {
                    CVariantValue<double> val = new CVariantValue<double>(value);
                    m_pRange.SetActualMin(val);
                }
                }
        }
        /// <summary>
        /// ActualMin read and written as an OLE Automation date; the current time when detached.
        /// </summary>
        public System.DateTime ActualMinDateTime
        {
            get{
                if (m_pRange != null)
                  {
                    double v = 0;
                    m_pRange.GetActualMin().GetConvertValue(ref v);
                    System.DateTime dt = System.DateTime.FromOADate(v);
                    return dt;
                  }
                return System.DateTime.Now;
                }
            set {
                if(m_pRange != null)
                {
                    double d = value.ToOADate();
                    CVariantValue<double> val = new CVariantValue<double>(d);
                    m_pRange.SetActualMin(val);

                }
                }
        }
        /// <summary>
        /// ActualMax as a double; 0.0 when detached.
        /// </summary>
        public double ActualMax
        {
            get {
                if(m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetActualMax().GetConvertValue(ref v);
                    return v;
                }
                return 0.0;
                }
            set {
                if (m_pRange != null)
                {
                    CVariantValue<double> val = new CVariantValue<double>(value);
                    m_pRange.SetActualMax(val);
                }
                }
        }
        /// <summary>
        /// ActualMax as an OLE Automation date; the current time when detached.
        /// </summary>
        public System.DateTime ActualMaxDateTime
        {
            get{
                if (m_pRange != null)
                {
                  double v = 0;
                  m_pRange.GetActualMax().GetConvertValue(ref v);
                  System.DateTime dt = System.DateTime.FromOADate(v);
                  return dt;
                }
                return System.DateTime.Now;
                }
            set {
                if (m_pRange != null)
                {
                   double d = value.ToOADate();
                   CVariantValue<double> val = new CVariantValue<double>(d);
                   m_pRange.SetActualMax(val);
                }
                }
        }
        /// <summary>
        /// DataMin, the third stored pair, read and written as a double; 0.0 when detached.
        /// </summary>
        public double DataMin
        {
            get {
                if (m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetDataMin().GetConvertValue(ref v);
                    return v;
                }
                return 0.0;
                }
            set {
                if (m_pRange != null)
                {
                    CVariantValue<double> val = new CVariantValue<double>(value);
                    m_pRange.SetDataMin(val);
                }
                }
        }
        /// <summary>
        /// DataMin as an OLE Automation date; the current time when detached.
        /// </summary>
        public System.DateTime DataMinDateTime
        {
            get {
                if (m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetDataMin().GetConvertValue(ref v);
                    System.DateTime dt = System.DateTime.FromOADate(v);
                    return dt;
                }
                return System.DateTime.Now;
                }
            set {
                if (m_pRange != null)
                {
                    double d = value.ToOADate();
                    CVariantValue<double> val = new CVariantValue<double>(d);
                    m_pRange.SetDataMin(val);
                }
                }
        }
        /// <summary>
        /// DataMax as a double; 0.0 when detached.
        /// </summary>
        public double DataMax
        {
            get {
                if (m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetDataMax().GetConvertValue(ref v);
                    return v;
                }
                return 0.0;
                }
            set {
                if (m_pRange != null)
                {
                    CVariantValue<double> val = new CVariantValue<double>(value);
                    m_pRange.SetDataMax(val);
                }
                }
        }
        /// <summary>
        /// DataMax as an OLE Automation date; the current time when detached.
        /// </summary>
        public System.DateTime DataMaxDateTime
        {
            get {
                if (m_pRange != null)
                {
                    double v = 0;
                    m_pRange.GetDataMax().GetConvertValue(ref v);
                    System.DateTime dt = System.DateTime.FromOADate(v);
                    return dt;
                }
                return System.DateTime.Now;
                }
            set {
                if (m_pRange != null)
                {
                    double d = value.ToOADate();
                    CVariantValue<double> val = new CVariantValue<double>(d);
                    m_pRange.SetDataMax(val);
                }
                }
        } 
    #endregion
        }

  /// <summary>
  /// A legend view that draws a ruler line across the trend area at m_Center, with the orientation
  /// held in m_RulerType.
  /// </summary>
  public class CRulerView : CLegendView
    {
    #region constructs & attributes
        // CRulerView
        protected internal enumRulerStyle m_RulerType;
        /// <summary>
        /// Orientation found by the last successful hit test; it can differ from m_RulerType when
        /// the pointer hit an edge region, and AttachViewType copies it over.
        /// </summary>
        protected internal enumRulerStyle m_HitRulerType;
        /// <summary>
        /// Exact value last given to SetScValue, shared by reference with the caller; GetScValue
        /// returns it for the reference scale in place of a value recomputed from the pixel center.
        /// Null until SetScValue runs.
        /// </summary>
        CVariantValue<double> m_ActScPosition;

        // CLegendView overrides
        protected internal override CLegendWindow CreateLegendWnd()
        {
            // A ruler draws straight onto the trend, so no legend window is created.
            return null;
        }
        protected internal override bool UpdateValues()
        {
            bool returnValue = false;
            // A horizontal ruler reads Y values at m_Center and a vertical one reads X values;
            // with no ruler nothing is updated and false is returned.
            if (m_RulerType == enumRulerStyle.rsHorizontalRuler)
                returnValue = SetYValues(m_Center, m_pLegendWnd);
            else if (m_RulerType == enumRulerStyle.rsVerticalRuler)
                returnValue = SetXValues(m_Center, m_pLegendWnd);
            return returnValue;
        }
    #endregion

    #region ruler specific operations
        /// <summary>
        /// Linearly interpolates the crossing point of the ruler with the segment between sample
        /// resPos and one neighbour. scValue is an X value for a vertical ruler and a Y value for a
        /// horizontal one; the results are written to xValue and yValue.
        /// </summary>
        private void CalcXYValues(CTrendArray trendArray, double scValue, int resPos, 
                                  ref double xValue, ref double yValue)
        {
            // Constructs
            int resPos2 = resPos;
            System.Collections.ArrayList getValues1      = new System.Collections.ArrayList(2);
            System.Collections.ArrayList getValues2      = new System.Collections.ArrayList(2);
            System.Collections.ArrayList getValuesQualCod= new System.Collections.ArrayList(2);
            // GetValues1
            double getValueX1 = 0, getValueX2 = 0, getValueY1 = 0, getValueY2 = 0;
            CVariantValue<double> cValue = null;

            // Only entry 0 of each list is read here: the X and Y of the sample at resPos.
            trendArray.GetXData(resPos, ref getValues1, 1, false);
            cValue = (CVariantValue<double>)getValues1[0];
            cValue.GetConvertValue(ref getValueX1);

            trendArray.GetYData(resPos, ref getValues2, ref getValuesQualCod, false, 1, false);
            cValue = (CVariantValue<double>)getValues2[0];
            cValue.GetConvertValue(ref getValueY1);

            // Prepare second position
            if (m_RulerType == enumRulerStyle.rsVerticalRuler)
            {
                // The neighbour is chosen toward scValue: if the first sample lies beyond it the
                // previous sample is taken, otherwise the next. A vertical ruler compares X, a
                // horizontal one compares Y.
                if (getValueX1 > scValue)
                    resPos2--;
                else
                    resPos2++;
            }
            else
            {
                if (getValueY1 > scValue)
                    resPos2--;
                else
                    resPos2++;
            }

            // GetValues2 and prepare arguments for formula
            if( ( resPos2 >= 0 ) && ( resPos2 < trendArray.GetXDataCount() ) )
            {
                // The second sample's values are read from entry 1 of the same lists. If resPos2
                // falls outside 0 to count-1, nothing is read and X2 and Y2 keep their initial
                // zeros.
                trendArray.GetXData(resPos2, ref getValues1, 1, false );
                cValue = (CVariantValue<double>)getValues1[1];
                cValue.GetConvertValue(ref getValueX2);

                trendArray.GetYData(resPos2, ref getValues2, ref getValuesQualCod, false, 1, false );
                cValue = (CVariantValue<double>)getValues2[1];
                cValue.GetConvertValue(ref getValueY2);
            }

            // Calculate (x, y) correctly depending on slope
            double m = 0.0;
            // Equal X values leave the slope at 0 rather than dividing by zero.
            if( ( getValueX2 - getValueX1) != 0 )
                m = ( getValueY2 - getValueY1) / ( getValueX2 - getValueX1 );

            // Example with samples (10,2) and (20,6): m = 0.4; a vertical ruler at 15 gives y =
            // 0.4*5+2 = 4 and x = 15, and a horizontal ruler at 4 gives x = (4-2)/0.4+10 = 15 and
            // y = 4. With a zero slope a horizontal ruler leaves xValue as passed.
            if (m_RulerType == enumRulerStyle.rsVerticalRuler)
            {
                // Take x component from m_ptScPosition
                yValue = m * ( scValue - getValueX1 ) + getValueY1;
                xValue = scValue;
            }
            else
            {
                // Take y component from m_ptScPosition
                if(m != 0 )
                    xValue = (scValue - getValueY1)/m + getValueX1;
                yValue = scValue;
            }
        }

        /// <summary>
        /// Writes into pValue the curve's Y at the ruler's X position, found by a straight line
        /// between the two samples on either side. Returns false when no earlier sample exists and
        /// true otherwise.
        /// </summary>
        private bool CalcInterpolateYValue(CTrendCurve pCurve,
                                           CVariantValue<double> pValue)
        {
          CTrendArray pTrendArray = pCurve.GetData();
          CTrendScale pScale = pCurve.GetXScale();
          bool bOutOfRange = false;
          // The ruler's X comes from the curve's own X scale at index 0 via GetScValue, so the
          // stored exact value is used when that scale is the reference scale.
          CVariantValue<double> cVal = GetScValue(pScale, ref bOutOfRange, 0);

          double xc = 0;
          cVal.GetConvertValue(ref xc);

          // A position below 1 leaves no sample before iPos to pair with, so the method gives up;
          // a position past the end is clamped to the last sample.
          int iPos = pTrendArray.FindFirstXValue(xc, -1.0);
          if (iPos < 1)
            return false;
          else
          if (iPos >= pTrendArray.GetXDataCount())
            iPos = pTrendArray.GetXDataCount() - 1;

          // Constructs
          System.Collections.ArrayList dataArray = new System.Collections.ArrayList();
          System.Collections.ArrayList getValues2 = new System.Collections.ArrayList();
          System.Collections.ArrayList getValuesQualCod = new System.Collections.ArrayList();
          // X1
          double x1 = 0;
          // Sample iPos-1 supplies (x1, y1) from entry 0 and sample iPos supplies (x2, y2) from
          // entry 1 of the same lists.
          pTrendArray.GetXData(iPos-1, ref dataArray, 1, false);
          if (dataArray != null)
            ((CVariantValue<double>)dataArray[0]).GetConvertValue(ref x1);
          double y1 = 0;
          pTrendArray.GetYData(iPos-1, ref getValues2, ref getValuesQualCod, false, 1, false);
          if(getValues2 != null)
            ((CVariantValue<double>)getValues2[0]).GetConvertValue(ref y1);
          // X2
          double x2 = 0;
          pTrendArray.GetXData(iPos, ref dataArray, 1, false);
          if (dataArray != null)
            ((CVariantValue<double>)dataArray[1]).GetConvertValue(ref x2);
          double y2 = 0;
          pTrendArray.GetYData(iPos, ref getValues2, ref getValuesQualCod, false, 1, false);
          if (getValues2 != null)
            ((CVariantValue<double>)getValues2[1]).GetConvertValue(ref y2);

          // For identical X values the midpoint of the two Y values is used: y values 2 and 6 give
          // 4 in either order.
          if (x1 == x2)
          {
            if (y2 > y1)
              pValue.SetValue(y2 - (y2 - y1) / 2);
            else
              pValue.SetValue (y1 - (y1 - y2) / 2);
            return true;
          }
          else
          if (y2 == y1)
          {
            // A flat segment needs no slope; the shared Y is the answer.
            pValue.SetValue(y1);
            return true;
          }

          // Straight line through both samples: with (10,2), (20,6) and xc 15, m = 0.4, bias = 2 -
          // 4 = -2, and the value is 0.4*15 - 2 = 4.
          double m = 0.0;
          if( ( x2 - x1) != 0 )
            m = ( y2 - y1) / ( x2 - x1 );
          double bias = y1 - (m * x1);

          pValue.SetValue( (double)( m * (double)xc + bias ));
          return true;
        }
    #endregion

    #region CLegendView extentions
        /// <summary>
        /// Converts a scale value to a pixel and moves only the ruler's free coordinate: a
        /// horizontal ruler on a vertical scale takes Y, and a vertical ruler on a horizontal scale
        /// takes X. Any other pairing leaves center unchanged, so a ruler only follows scales that
        /// run across it.
        /// </summary>
        protected internal void GetPosition(CTrendScale pScale,
                                            CVariantValue<double> value,
                                            ref System.Drawing.Point center)
        {
            System.Drawing.Point ptNew = new System.Drawing.Point();
            /// Handle vertical ruler
            CScalePosition pos = pScale.GetPosition();
            if ((m_RulerType == enumRulerStyle.rsHorizontalRuler) && pos.IsVertical())
            {
                pScale.CalcScalePoint(value, ref ptNew);
                center.Y = ptNew.Y;
                return;
            }
            else
            /// Handle horizontal ruler
            if ((m_RulerType == enumRulerStyle.rsVerticalRuler) && pos.IsHorizontal())
            {
                pScale.CalcScalePoint(value, ref ptNew);
                center.X = ptNew.X;
            }
        }
        protected internal void GetValue(CTrendScale pScale,
                                         Point center,
                                         ref CVariantValue<double> value,
                                         ref bool bInRange)
        {
            // The reverse of GetPosition: the scale turns the pixel center into a value and
            // reports whether it lies in range.
            bInRange = pScale.CalcScaleValue(center, ref value);
        }
        /// <summary>
        /// Checks whether the point grabs the ruler, recording the orientation in m_HitRulerType.
        /// The ruler line catches points within size pixels inclusive: center.X 100 and size 3
        /// accept X from 97 to 103. An inactive view never hits.
        /// </summary>
        protected internal bool HitTest(Point point, 
                                        Point center,
                                        CRectEx rect)
        {
            if (!IsActive())
            {
              return false;
            }

            int size = GetPixelExtent();
            if ((m_RulerType == enumRulerStyle.rsVerticalRuler) &&
                (point.X >= (center.X - size) && point.X <= (center.X + size)))
            {
                m_HitRulerType = enumRulerStyle.rsVerticalRuler;
                return true;
            }
            if ((m_RulerType == enumRulerStyle.rsHorizontalRuler) &&
                (point.Y >= (center.Y - size) && point.Y <= (center.Y + size)))
            {
                m_HitRulerType = enumRulerStyle.rsHorizontalRuler;
                return true;
            }
            /// Side control point region ?
            if (point.X < (rect.Left + size) || point.X > (rect.Right - size))
            {
                // Points within size pixels of the left or right edge count as a vertical-ruler
                // hit, and the top or bottom edge as horizontal, whatever the current type; with
                // AttachViewType this switches the ruler's orientation.
                m_HitRulerType = enumRulerStyle.rsVerticalRuler;
                return true;
            }
            /// Top/Bottom control point region
            if (point.Y < (rect.Top + size) || point.Y > (rect.Bottom - size))
            {
                m_HitRulerType = enumRulerStyle.rsHorizontalRuler;
                return true;
            }

            return false;
        }
        protected internal bool GetLegendValues(System.Drawing.Point point)
        {
            /// Ruler has no legend values
            return false;
        }
    #endregion

    #region operations
        /// <summary>
        /// Draws the ruler as a thin line or outlined bar spanning rect at center, only while the
        /// view is visible. The clip region is swapped for the drawing and put back afterwards.
        /// </summary>
        protected internal void DrawRuler(CTrendGraphics pdc,
                                          Point center,
                                          CRectEx rect,
                                          CRectEx trendRect)
        {
            if (!GetVisible())
                return;

            /// save old clip region
            Region oldClipRegion = new Region();
            // The current clip is kept so it can be restored once drawing ends.
            oldClipRegion = pdc.Clip;

            /// set temp clip area
            CRectEx inflateRect = rect.Clone();
            // The clip is rect grown by one pixel on every side, so drawing can reach one pixel
            // past rect but no further.
            inflateRect.Inflate(1, 1);
            Region newClip = new Region(inflateRect.CloneAsRectangle());
            pdc.Clip = newClip;

            Pen pPen = m_LineStyle.GetPen();
            // A custom style draws a single line with the view's pen; the vertical line runs one
            // pixel past rect.Bottom.
            if (GetCustomStyle())
            {
                if (m_RulerType == enumRulerStyle.rsVerticalRuler)
                    pdc.DrawLine(pPen, center.X, rect.Top, center.X,
                    rect.Bottom + 1);
                else
                    pdc.DrawLine(pPen, rect.Left, center.Y, rect.Right,
                    center.Y);
            }
            else
            {
                // The default style outlines a bar four pixels wide: center.X 100 gives X from 98
                // to 102, reaching one pixel above rect.Top and two below rect.Bottom.
                CRectEx rc = new CRectEx();
                if (m_RulerType == enumRulerStyle.rsVerticalRuler)
                {
                    rc.X = center.X - 2;
                    rc.Y = rect.Top - 1;
                    rc.Right = center.X + 2;
                    rc.Bottom = rect.Bottom + 2;
                }
                else
                {
                    rc.X = rect.Left - 1;
                    rc.Y = center.Y - 2;
                    rc.Right = rect.Right + 1;
                    rc.Bottom = center.Y + 2;
                }
                pdc.DrawRectangle(pPen, rc.CloneAsRectangle());
            }

            /// restore clip region
            pdc.Clip = oldClipRegion;
        }

    #endregion

    #region construction
        /// <summary>
        /// A new ruler has no orientation, so Draw shows nothing until SetViewType picks one.
        /// </summary>
        internal CRulerView(int classId)
            : base(classId)
        {
          m_RulerType    = enumRulerStyle.rsNoRuler;
          m_HitRulerType = enumRulerStyle.rsNoRuler;
        }
  #endregion
  #region CLegendView attributes
        internal override short GetType()
        {
            return 1;
        }

        internal override  void Draw(CTrendGraphics pdc,
                                     CRectEx rect,
                                     CRectEx trendRect)
        {
            // Nothing is drawn with no ruler type or when the view is inactive; otherwise the
            // ruler is drawn at the stored center.
            if (m_RulerType == enumRulerStyle.rsNoRuler || !IsActive())
                return;
            DrawRuler(pdc, m_Center, rect, trendRect);
        }
  #endregion
  #region CLegendView extentions
        internal override void AttachViewType()
        {
            // Applies the orientation found by the last hit test; SetViewType ignores it when it
            // matches the current type.
            SetViewType(m_HitRulerType);
        }

        internal override int GetHitLegendType()
        {
            return (int)m_HitRulerType;
        }

        /// <summary>
        /// Returns -1 when either the base test or the ruler test misses, and 0 on a hit.
        /// </summary>
        internal override int HitTest(Point point, 
                                      CRectEx rect)
        {
            if (base.HitTest(point, rect) == -1)
                return -1;

            if (!HitTest(point, m_Center, rect))
                return -1;

            return 0;
        }
  #endregion

  #region operations
        public override enumRulerStyle GetViewType()

        {
            return m_RulerType;
        }
        /// <summary>
        /// Setting the same type returns early and keeps the center. A change sets both the current
        /// and hit types and resets center to (-1,-1) until SetScValue places it again.
        /// </summary>
        public override void SetViewType(enumRulerStyle type)
        {
            enumRulerStyle rulerStyle = type;

            if (m_RulerType == rulerStyle)
                return;

            m_RulerType = rulerStyle;
            m_HitRulerType = rulerStyle;
            m_Center.X = -1;
            m_Center.Y = -1;
        }

          /// <summary>
          /// Starts from an empty value filled from the pixel center, which also sets bInRange. For
          /// the scale last passed to SetScValue, the stored value is returned instead, so the
          /// result is not limited to whole-pixel steps.
          /// </summary>
          public override CVariantValue<double> GetScValue(CTrendScale pScale,
                                                           ref bool bInRange,
                                                           int index)
          {
            CVariantValue<double> returnValue = new CVariantValue<double>(TypeCode.Empty);
            GetValue(pScale, m_Center, ref returnValue, ref bInRange);
            if (m_pRefScale == pScale)
                returnValue = m_ActScPosition;

            CScaleRange range = pScale.GetRange();
            return returnValue;
          }

        /// <summary>
        /// Only index 0 is handled. The center is positioned from the value first, then the value
        /// is kept by reference in m_ActScPosition and as a clone in m_LastPos, the scale is
        /// recorded as the reference scale, and the view refreshes.
        /// </summary>
        public override void SetScValue(CTrendScale pScale,
                                        CVariantValue<double> value,
                                        int index)
          {
            if (index != 0)
                return;

            CScaleRange range = pScale.GetRange();

            GetPosition(pScale, value, ref m_Center);
            m_ActScPosition = value;
            m_LastPos = value.Clone();
            m_pRefScale = pScale;
            Refresh();
          }

        public override bool GetCurveValue(CTrendCurve pCurve,
                                           CVariantValue<double> value,
                                           int index)
        {
            // The index is ignored; the interpolated Y is written into value, and false means no
            // sample precedes the ruler.
            return CalcInterpolateYValue(pCurve, value);
        }

          /// <summary>
          /// The value is not stored; for index 0 the call only triggers a refresh.
          /// </summary>
          public override void SetCurveValue(CTrendCurve pCurve,
                                             CVariantValue<double> value,
                                             int index)
          {
            if (index != 0)
                return;

            Refresh();
        }
    #endregion
  }
}
