/*
 * Maps data values linearly onto one pixel axis and back, with optional logarithmic, mirrored and
 * rotated modes. CalcProjection derives a gain and offset from a bounding rectangle and a value
 * range. After that, ValueToPos computes gain·value + offset, and PosToValue inverts it. The X and
 * Y subclasses only supply which rectangle edge and extent to use and which point coordinate to
 * read. CCurveProjection pairs an X and a Y projection created by the trend scales, and needs
 * CalcProjection before any of its conversion methods.
 */
using System;
using System.Drawing;

using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    abstract class CScaleProjection
    {
        /// <summary>
        /// Bit positions within m_State; they index into the CBitmask and are not flag values.
        /// </summary>
        enum eState
        {
            psLogarithmic = 0,
            psMirrored,
            psRotatedYScale
        };

        internal CScaleProjection()
        {
            m_Offset = 0;
            m_Gain = 1.0;
        }

        internal bool CalcProjection(CRectEx rcBounds, CVariantValueRange range)
        {
            CVariantValue<double> min = range.GetMinRaw();
            double fMin = 0.0;
            min.GetConvertValue(ref fMin);

            CVariantValue<double> max = range.GetMaxRaw();
            double fMax = 0.0;
            max.GetConvertValue(ref fMax);

            CMathLib cMath = new CMathLib();
            // In log mode the whole fit is done on safelog of the limits, so pixel position is
            // linear in the logarithm of the value.
            if (m_State.IsSet((int)eState.psLogarithmic))
            {
                fMin = cMath.safelog(fMin);
                fMax = cMath.safelog(fMax);
            }

            // An empty range would divide by zero in the gain, so the previous gain and offset are
            // kept and false is returned. A zero-size rectangle is handled the same way.
            if (fMin == fMax)
                return false;

            double fSize = GetRcSize(rcBounds);
            if (fSize == 0.0)
                return false;

            // Example: an X axis with Left 10, Width 200 and range 0..100 gives gain 2 and offset
            // 10, so value 50 maps to pixel 110.
            m_Gain = fSize / (fMax - fMin);

            // The axis is reversed only when exactly one of mirrored and rotated is set; both
            // together cancel out. Reversal anchors the rectangle minimum to the range maximum and
            // negates the gain. In the example above, gain becomes -2 and offset 10 - 100·(-2) =
            // 210, so value 100 maps to 10 and value 0 to 210.
            if ((m_State.IsSet((int)eState.psMirrored) && !m_State.IsSet((int)eState.psRotatedYScale))
                || (!m_State.IsSet((int)eState.psMirrored) && m_State.IsSet((int)eState.psRotatedYScale)))
            {
                range.GetMaxRaw().GetConvertValue(ref fMin);
                if (m_State.IsSet((int)eState.psLogarithmic))
                    fMin = cMath.safelog(fMin);

                m_Gain = -m_Gain;
            }

            m_Offset = GetRcMin(rcBounds) - fMin * m_Gain;

            return true;
        }

        /// <summary>
        /// Stores the three mode flags before fitting, so later calls to the shorter overload reuse
        /// them.
        /// </summary>
        internal bool CalcProjection(CRectEx rcBounds, CVariantValueRange range, bool isLogarithmic, bool isMirrored, bool isRotatedYScale)
        {
            m_State.Set((int)eState.psLogarithmic, isLogarithmic);
            m_State.Set((int)eState.psMirrored, isMirrored);
            m_State.Set((int)eState.psRotatedYScale, isRotatedYScale);
            return CalcProjection(rcBounds, range);
        }

        protected internal abstract double GetRcMin(CRectEx rcBounds);
        protected internal abstract double GetRcSize(CRectEx rcBounds);

        /// <summary>
        /// Computes (pos - offset) / gain, then applies Math.Exp in log mode. With gain 2 and
        /// offset 10, pixel 110 gives 50.
        /// </summary>
        internal CVariantValue<double> PosToValue(int pos)
        {
            double fVal = (double)((pos - m_Offset) / m_Gain);
            if (m_State.IsSet((int)eState.psLogarithmic))
                fVal = Math.Exp(fVal);

            return new CVariantValue<double>(fVal);
        }

        internal abstract CVariantValue<double> PixelToValue(Point pixel);

        internal abstract Point ValueToPixel(CVariantValue<double> value);

        internal int ValueToPos(CVariantValue<double> value)
        {
            double fVal = 0.0;
            value.GetConvertValue(ref fVal);
            return ValueToPos(fVal);
        }

        /// <summary>
        /// Passes the value through safelog in log mode, then rounds gain·value + offset to a whole
        /// pixel.
        /// </summary>
        internal int ValueToPos(double value)
        {
            CMathLib cMath = new CMathLib();
            if (m_State.IsSet((int)eState.psLogarithmic))
                value = cMath.safelog(value);

            int pos = 0;
            pos = cMath.round(m_Gain * value + m_Offset);
            return pos;
        }

        internal abstract void RangeToRect(CVariantValueRange range, ref CRectEx rect);

        double m_Offset;
        double m_Gain = 1.0;
        CBitmask m_State = new CBitmask();
    }

    internal class CXScaleProjection : CScaleProjection
    {
        protected internal override double GetRcMin(CRectEx rcBounds)
        {
            return rcBounds.Left;
        }

        protected internal override double GetRcSize(CRectEx rcBounds)
        {
            return rcBounds.Width;
        }

        internal CXScaleProjection()
        {
        }

        internal override CVariantValue<double> PixelToValue(Point pixel)
        {
            return PosToValue(pixel.X);
        }

        internal override Point ValueToPixel(CVariantValue<double> value)
        {
            return new Point(ValueToPos(value), 0);
        }

        internal override void RangeToRect(CVariantValueRange range, ref CRectEx rect)
        {
            int iXMin = ValueToPos(range.GetMinRaw());
            int iXMax = ValueToPos(range.GetMaxRaw());

            rect = new CRectEx(iXMin, rect.Top, iXMax, rect.Bottom);
        }
    }

    /// <summary>
    /// Anchors at the rectangle's Bottom and uses the negated height as size, so the gain is
    /// negative and larger values sit higher on screen. Example: Bottom 300, Height 200 and range
    /// 0..100 give gain -2 and offset 300, so value 100 maps to 100 and value 0 to 300.
    /// </summary>
    internal class CYScaleProjection : CScaleProjection
    {
        protected internal override double GetRcMin(CRectEx rcBounds)
        {
            return rcBounds.Bottom;
        }

        protected internal override double GetRcSize(CRectEx rcBounds)
        {
            return -rcBounds.Height;
        }

        internal CYScaleProjection()
        {
        }

        internal override CVariantValue<double> PixelToValue(Point pixel)
        {
            return PosToValue(pixel.Y);
        }

        internal override Point ValueToPixel(CVariantValue<double> value)
        {
            return new Point(0, ValueToPos(value));
        }

        internal override void RangeToRect(CVariantValueRange range, ref CRectEx rect)
        {
            int iXMin = ValueToPos(range.GetMin());
            int iXMax = ValueToPos(range.GetMax());

            rect = new CRectEx(rect.Left, iXMin, rect.Right, iXMax);
        }
    }

    class CCurveProjection
    {
        internal CCurveProjection()
        {
            m_pXProjection = null;
            m_pYProjection = null;
        }

        internal void Dispose()
        {
        }

        internal bool CalcProjection(CRectEx rcBounds, CTrendScale pXScale, CTrendScale pYScale)
        {
            return CalcProjection(rcBounds, pXScale, pYScale, null);
        }

        /// <summary>
        /// Uses pXYScale for the X axis when one is given, otherwise pXScale. Both projections come
        /// from each scale's CreateProjection, and the method returns true in every case.
        /// </summary>
        internal bool CalcProjection(CRectEx rcBounds, CTrendScale pXScale, CTrendScale pYScale, CTrendScale pXYScale)
        {
            CTrendScale pXYSc = (pXYScale != null) ? pXYScale : pXScale;
            m_pXProjection = pXYSc.CreateProjection(rcBounds);
            m_pYProjection = pYScale.CreateProjection(rcBounds);

            return true;
        }

        internal Point ValueToPixel(CVariantValue<double> xValue, CVariantValue<double> yValue)
        {
            return new Point(m_pXProjection.ValueToPos(xValue), m_pYProjection.ValueToPos(yValue));
        }

        /// <summary>
        /// Returns the Y value as a plain double through GetValue; the Empty variant created first
        /// is replaced by the result of PosToValue.
        /// </summary>
        internal void PixelToValue(Point pixel, ref CVariantValue<double> xValue, ref double yValue)
        {
            xValue = m_pXProjection.PosToValue(pixel.X);
            CVariantValue<double> yVal = new CVariantValue<double>(System.TypeCode.Empty);
            yVal = m_pYProjection.PosToValue(pixel.Y);

            yVal.GetValue(ref yValue);
        }

        internal void PixelToValue(Point pixel, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue)
        {
            xValue = m_pXProjection.PosToValue(pixel.X);
            yValue = m_pYProjection.PosToValue(pixel.Y);
        }

        CScaleProjection m_pXProjection;
        CScaleProjection m_pYProjection;
    }
}
