/*
 * Decides whether a mouse position in pixels hits one trend curve. HitTest takes the curve's
 * current x value range and converts the mouse pixel to x and y curve values. It turns a fixed
 * pixel extent into x and y tolerances through the scales, then looks for a sample near the mouse
 * in both coordinates and reports a point hit. That hit becomes chCurvePointLine when a
 * neighbouring sample lies close by in pixels. Failing that, it walks consecutive samples and
 * reports chCurveLine for the first segment within 3 pixels.
 */
using System;

using System.Drawing;

using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    internal class CCurveHitHandler
    {
        #region Constants (1) 
        /// <summary>
        /// Result codes. The HitTest shown returns only chNone, chCurvePoint, chCurvePointLine and
        /// chCurveLine; IsHitCurve takes them as int values.
        /// </summary>
        internal enum eCurveHit
        {
            chNone = 0,
            chLeft,
            chRight,
            chX,
            chXY,
            chToManyPoints,
            chCurveLine,
            chCurvePoint,
            chCurvePointLine
        }
        #endregion Constants 

        #region Fields (3) 

        private CTrendCurve m_pCurve;
        /// <summary>
        /// X tolerance in curve units equal to GetPixelExtent pixels on the x scale, rewritten by
        /// each HitTest that gets past the range check; m_YExtent is the same for the y scale.
        /// </summary>
        private CVariantValue<double> m_XExtent = new CVariantValue<double>(System.TypeCode.Double);
        private CVariantValue<double> m_YExtent = new CVariantValue<double>(System.TypeCode.Double);
        #endregion Fields 

        #region Constructors (2) 

        CCurveHitHandler()
        {
            this.m_pCurve = null;
        }

        internal CCurveHitHandler(CTrendCurve pCurve)
        {
            this.m_pCurve = pCurve;
        }
        #endregion Constructors 

        #region Methods (7) 

        // Private Methods (4) 

        private eCurveHit HitTestRange1(int firstValue, int lastValue, Point mousePoint)
        {
            return (eCurveHit.chNone);
        }

        /// <summary>
        /// Returns the perpendicular pixel distance from mp to the infinite line through p1 and p2,
        /// truncated to a whole number by the cast.
        /// </summary>
        private uint PointToLine(ref Point p1, ref Point p2, Point mp)
        {
            // Vertical and horizontal lines reduce to a plain x or y offset, and handling them
            // here keeps the slope divisions below off zero; two equal points fall into the first
            // case.
            if (p1.X == p2.X)
                return (uint)Math.Abs(p1.X - mp.X);
            else if (p1.Y == p2.Y)
                return (uint)Math.Abs(p1.Y - mp.Y);

            double m = p2.X - p1.X, n = p2.Y - p1.Y,
                  fStg = (m != 0) ? (double)n / m : 0.0,
                  fOrthStg = (fStg != 0) ? ((double)1 / fStg) : 0.0,
                  a = mp.X - p1.X, b = mp.Y - p1.Y;

            // Foot of the perpendicular relative to p1: with slope s the line is y = s*x and the
            // perpendicular through (a,b) is y = -(x-a)/s + b, so x = (a/s + b)/(s + 1/s).
            double xs2 = (fStg + fOrthStg != 0.0) ?
                         (fOrthStg * a + b) / (fStg + fOrthStg) :
                         0.0;
            double ys2 = -1.0 * fOrthStg * (xs2 - a) + b;

            // Example: p1 (0,0), p2 (10,10) and mp (0,4) give s = 1, foot (2,2), squared distance
            // 8 and a result of 2.
            double yHelp = ((a - xs2) * (a - xs2)) + ((b - ys2) * (b - ys2));
            return (yHelp > 0.0) ? (uint)Math.Sqrt(yHelp) : 0u;
        }

        /// <summary>
        /// True when mp lies inside the segment's bounding rectangle grown by dist on every side;
        /// this keeps line hits near the segment itself, since PointToLine measures to the whole
        /// line.
        /// </summary>
        private bool ISPointNearLine(ref Point p1, ref Point p2, Point mp, int dist)
        {
            return (mp.X >= Math.Min(p1.X, p2.X) - dist &&
                    mp.X <= Math.Max(p1.X, p2.X) + dist &&
                    mp.Y >= Math.Min(p1.Y, p2.Y) - dist &&
                    mp.Y <= Math.Max(p1.Y, p2.Y) + dist);
        }

        /// <summary>
        /// True when the pixel of sample pos is within dist pixels, in both x and y, of the
        /// previous or next sample's pixel; the first sample has no predecessor and the last one
        /// before GetSyncCount has no successor.
        /// </summary>
        private bool ISPosNearPos(int pos, int dist)
        {
            CCurveArray curveData = m_pCurve.GetCurveArray();
            Point pPoint = new Point();
            Point cPoint = new Point();
            Point nPoint = new Point();
            CVariantValue<double> value1 = new CVariantValue<double>();
            CVariantValue<double> value2 = new CVariantValue<double>();
            CVariantValue<int> value3 = new CVariantValue<int>();

            curveData.GetValue(pos, ref value1, ref value2, ref value3);
            m_pCurve.CalcPixelValue(value1, value2, ref cPoint);

            if (pos > 0)
            {
                curveData.GetValue(pos - 1, ref value1, ref value2, ref value3);
                m_pCurve.CalcPixelValue(value1, value2, ref pPoint);
                if (cPoint.X >= pPoint.X - dist && cPoint.X <= pPoint.X + dist &&
                    cPoint.Y >= pPoint.Y - dist && cPoint.Y <= pPoint.Y + dist)
                    return (true);
            }
            if (pos < curveData.GetSyncCount() - 1)
            {
                curveData.GetValue(pos + 1, ref value1, ref value2, ref value3);
                m_pCurve.CalcPixelValue(value1, value2, ref nPoint);
                if (cPoint.X >= nPoint.X - dist && cPoint.X <= nPoint.X + dist &&
                    cPoint.Y >= nPoint.Y - dist && cPoint.Y <= nPoint.Y + dist)
                    return (true);
            }
            return (false);
        }

        // Protected Internal Methods (1) 

        protected internal virtual int GetPixelExtent()
        {
            return (6);
        }

        // Internal Methods (2) 

        internal bool IsHitCurve(int res)
        {
            // Only chCurveLine and chCurvePoint count; chCurvePointLine does not.
            return ((res == (int)eCurveHit.chCurveLine) | (res == (int)eCurveHit.chCurvePoint));
        }

        /// <summary>
        /// pos gets the index found by the x search or -1, and can be set even when chNone is
        /// returned; pointsInRange and looseHit are written only for an active curve with a current
        /// range.
        /// </summary>
        internal eCurveHit HitTest(Point point, ref int pos, ref int pointsInRange, ref bool looseHit)
        {
            //Set a new default value. The old methods were not correct implemented. We use -1
            //in the following code as the start value for the methodes "CArray.FindXXXX(int begin, xx, xx)" 
            pos = -1;

            if (!m_pCurve.IsActive())
                return (eCurveHit.chNone);

            CCurveArray curveData = m_pCurve.GetCurveArray();

            // find the current values in range
            int range = -1, firstValue = -1, lastValue = -1;
            range = curveData.GetCurXValueRange(ref firstValue, ref lastValue);
            if (range == -1)
                return (eCurveHit.chNone);

            // find the amount of curve points in the current display range
            pointsInRange = (int)(lastValue - firstValue);

            // convert the current point to curve values
            CVariantValue<double> pos1 = new CVariantValue<double>();
            CVariantValue<double> pos2 = new CVariantValue<double>();

            m_pCurve.CalcCurveValue(point, ref pos1, ref pos2);

            // calculate the extent in x and y
            CTrendScale xscale = m_pCurve.GetXScale();
            CTrendScale yscale = m_pCurve.GetYScale();

            // Deriving the tolerance through the scales keeps it at a constant pixel size whatever
            // the zoom.
            m_XExtent.SetConvertValue(xscale.CalcRangeFromSize(GetPixelExtent()));
            m_YExtent.SetConvertValue(yscale.CalcRangeFromSize(GetPixelExtent()));

            // Check if we have loose hits ...
            int looseHitCheck = 0; // If we have looser hits than we would allow to be shown
            // With looseHitCheck at 0, looseHit is true whenever lastValue exceeds firstValue.
            looseHit = (pointsInRange > looseHitCheck);

            // find a x value greater then x1
            CValueArray<double> xValues = curveData.GetXValues();     // get the x values
            pos = xValues.FindGreaterEqual(firstValue, pos1);
            if (pos == -1)            // no value > x1 is found - search from last value
                pos = xValues.FindLess(firstValue, pos1);

            // search for a value in y-range
            CValueArray<double> yValues = curveData.GetYValues();     // get the y values
            int ypos = yValues.FindEpsilon(firstValue, pos2, m_YExtent);

            // we search for the index of the first hit
            if (pos > -1 && ypos > -1 && pos != ypos)
            {
                var xpos = xValues.FindEpsilon(ypos, pos1, m_XExtent);
                if (xpos == ypos)
                    pos = ypos;
            }
         
            CVariantValue<double> valuePos1 = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<double> valuePos2 = new CVariantValue<double>();
            CVariantValue<int> state = new CVariantValue<int>();
            if(pos != -1)
            {
                curveData.GetValue(pos, ref valuePos1, ref valuePos2, ref state);
                // A point hit needs both mouse coordinates within their extents of the sample; 10
                // pixels is the neighbour distance that turns it into chCurvePointLine.
                if ((pos1 >= valuePos1 - m_XExtent) && (pos1 <= valuePos1 + m_XExtent) &
                    (pos2 >= valuePos2 - m_YExtent) && (pos2 <= valuePos2 + m_YExtent))
                {
                    if (ISPosNearPos(pos, 10))
                        return (eCurveHit.chCurvePointLine);
                    else
                        return (eCurveHit.chCurvePoint);
                }
            }

            // Pairs each sample with the next one, reading index lastValue on the final pass. It
            // returns on the first segment passing both 3 pixel tests; this 3 is fixed and does
            // not follow GetPixelExtent.
            for (int pos_i = firstValue; pos_i < lastValue; ++pos_i)
            {
                Point p1 = new Point();
                Point p2 = new Point();

                curveData.GetValue(pos_i, ref valuePos1, ref valuePos2, ref state);
                m_pCurve.CalcPixelValue(valuePos1, valuePos2,ref p1);
                curveData.GetValue(pos_i + 1, ref valuePos1, ref valuePos2, ref state);
                m_pCurve.CalcPixelValue(valuePos1, valuePos2, ref p2);
                if ((ISPointNearLine(ref p1, ref p2, point, 3)) && (PointToLine(ref p1, ref p2, point) < 3))
                    return (eCurveHit.chCurveLine);
            }

            // no success in search
            return (eCurveHit.chNone);
        }

        #endregion Methods 
    }
}
