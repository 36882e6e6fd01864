/*
 * Defines the shared base for trend chart scales. It holds a scale's type, range, position,
 * region, style and auxiliary lines, and turns pixels into values and back through a projection
 * built by the subclass. SetTypeScale is the central step: it replaces the formatter, creates or
 * updates the auxiliary line from AuxLineTable, picks a shared format list and raises change
 * events. Create calls it first and then registers the position and range objects with the scale.
 * Drawing, hit tests and auxiliary lines all read the same m_Range and m_Region, so follow mode,
 * binary mode and logarithmic validation change what every later draw or projection sees. The
 * static format lists and basic tables are shared by all scales and must be set up through
 * InitFormatList and InitBasicTable before they are used.
 */
using System;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using LANTAVIA.Libraries.TrendLib.NotYetUsed;
using TimeZoneInfo = LANTAVIA.Libraries.TrendLib.TimeZoneInfo;

namespace TrendViewer3.Net20
{
    ////////////////////////////////////////////////////////////
    //Trend Scale
    // The Trend scale are shared components for the user.
    // He can create, destroy, move or modify them
    //
    //NOTE: Scale object is the artifact for all scales
    //
    public abstract class CTrendScale : CTrendObiator
    {
        /// <summary>
        /// Bit positions inside m_RtState. Each member is a flag index passed to CBitmask.IsSet and
        /// CBitmask.Set, not a value stored on its own.
        /// </summary>
        private enum eRtState : int
        {
            rtOutOfCurRange = 0, // BOOL
            rtIsShared, // BOOL
            rtDragDrop,
            rtXYUsable
        }

        /// <summary>
        /// Smallest positive minimum a logarithmic scale is given. SetTypeScale writes it as the
        /// range minimum when the current minimum is not positive, and Create uses it as the
        /// resolution of a time scale so that the resolution is never zero.
        /// </summary>
        internal const double LOGMIN = 1e-06;

        /// <summary>
        /// Starts as tsInvalid. SetTypeScale treats the first move away from tsInvalid as an
        /// initial assignment: it does not clear the init flag and raises no ScaleTypeChanged.
        /// </summary>
        private enumScaleTypes m_Type = enumScaleTypes.tsInvalid;
        /// <summary>
        /// Replaced on every real type change by CreateFormatter. Draw returns early while it is
        /// null, that is, before any type has been set and after Dispose.
        /// </summary>
        private CScaleFormatter m_pFormatter;
        /// <summary>
        /// GetRegion hands out clones of this object. SetRegion replaces it with the caller's
        /// object.
        /// </summary>
        private CScaleRegion m_Region = new CScaleRegion();
        private CTrendStyle m_Style = new CTrendStyle();
        private CScaleData m_Data = new CScaleData();
        private CScalePosition m_Position = new CScalePosition();
        /// <summary>
        /// Stays 0 in this class. Create copies it into both the escapement and the orientation of
        /// the text style.
        /// </summary>
        private short m_TextAngle;
        /// <summary>
        /// Number of curves attached through SetCurveRef. It is clamped at zero and, in
        /// auto-visible mode, decides whether the scale is enabled.
        /// </summary>
        private int m_CurveCount;
        /// <summary>
        /// Created lazily by SetTypeScale through InitAuxLines. Several getters and setters below
        /// fall back to defaults while it is null.
        /// </summary>
        private CScaleAuxLine m_pAuxLine;
        /// <summary>
        /// Runtime flags indexed by eRtState: whether the current range was out of the data range
        /// on the last follow-mode check, shared, drag-drop and XY-usable.
        /// </summary>
        private CBitmask m_RtState = new CBitmask();
        /// <summary>
        /// While false, SetTypeScale calls ResetState. SetTypeScale clears it whenever it replaces
        /// an existing type, so every type change resets the subclass state.
        /// </summary>
        private bool m_bIsInit;
        /// <summary>
        /// Only stored and returned in this class.
        /// </summary>
        private CTrendScale m_pMergeScale;

        /// <summary>
        /// Holds the full range, the current range, the data range and the resolution. The
        /// formatter, auxiliary lines, projections and follow mode all read this one object.
        /// </summary>
        protected internal CScaleRange m_Range = new CScaleRange();

        // - - -
        // all possible formats
        private static CFormatList m_pDecimalFormat = null;
        private static CFormatList m_pATimeFormat = null;
        private static CFormatList m_pITimeFormat = null;
        private static CFormatList m_pAngleFormat = null;
        private static CFormatList m_pLogFormat = null;

        /// <summary>
        /// Leaves the type as tsInvalid, so no formatter or auxiliary line exists until Create or
        /// SetTypeScale assigns a type. Only the back colour is set to a visible default.
        /// </summary>
        internal CTrendScale(short instId)
            : base(2, instId)
        {
            m_Type = enumScaleTypes.tsInvalid;
            m_pFormatter = null;
            m_pAuxLine = null;
            m_CurveCount = 0;
            m_TextAngle = 0;
            m_bIsInit = false;
            // default colour
            m_Data.SetBackColor(SystemColors.ButtonFace);
        }

        /// <summary>
        /// Drops the formatter and auxiliary line. After this, Draw returns at once and the
        /// auxiliary-line getters return their defaults.
        /// </summary>
        internal void Dispose()
        {
            m_pFormatter = null;
            m_pAuxLine = null;
        }

        /////////////////
        // abstract members, implemented by the scale child class

        //
        // CreateAuxLine
        protected internal abstract CScaleAuxLine CreateAuxLine(enumAuxLineTyp type);

        //
        // CreateProjection
        internal abstract CScaleProjection CreateProjection();

        //
        // GetScClass
        internal abstract eClass GetScClass();

        //
        // CreateFormatter
        private CScaleFormatter CreateFormatter(enumScaleTypes type)
        {
            // Logarithmic scales and any unlisted type share the decimal linear formatter. The
            // logarithmic behaviour is switched on later by Draw through SetLogarithmic. Each
            // formatter is bound back to this scale before it is returned.
            CScaleFormatter formatter = null;
            switch (type)
            {
                case enumScaleTypes.tsDecimal:
                    formatter = new CDecimalLinScale();
                    break;
                case enumScaleTypes.tsTime:
                    formatter = new CTimeScale();
                    break;
                case enumScaleTypes.tsAngle:
                    formatter = new CAngleScale();
                    break;
                case enumScaleTypes.tsLogarithmic:
                    formatter = new CDecimalLinScale();
                    break;
                default:
                    formatter = new CDecimalLinScale();
                    break;
            }
            formatter.SetTrendObiator(this);
            return formatter;
        }

        //
        // CheckLogarithmic
        // the current minimum must be positive for a logarithmic scale
        private bool CheckLogarithmic()
        {
            // Reads the current minimum as a double. For example, a minimum of 0 or -3 returns
            // false, and 0.5 returns true.
            CVariantValue<double> curMin = m_Range.GetCurMin();
            double dMin = 0.0;
            curMin.GetValue(ref dMin);
            return dMin > 0.0;
        }

        //
        // IsSupportedType
        protected internal virtual bool IsSupportedType(enumScaleTypes type)
        {
            // Accepts every type here. A subclass that overrides this to return false makes
            // SetTypeScale ignore that type while still reporting success.
            return true;
        }

        //
        /////////////////
        // internal methods

        // per a temps ni ha prou amb onstancia, no fa falta moltes

        // Create for int
        // Calling base functionalities
        internal bool Create(enumScaleTypes type, CScalePosition position)
        {
            // Same as the three-argument Create with an empty caption.
            return Create(type, position, string.Empty);
        }


        //
        // Create for short
        // Calling base functionalities

        internal bool Create(enumScaleTypes type, CScalePosition position, string text)
        {
            // The type is set first, so the formatter, auxiliary line and format list exist before
            // the rest of setup. Position values are copied into the existing m_Position before it
            // is registered, and the method always returns true.
            SetTypeScale(type);
            m_Data.SetText(text);

            // assure render is up and running
            if (type == enumScaleTypes.tsTime)
            {
                // artificiall time-zero bypass (avoiding div zero if time equals 0L)
                CVariantValue<double> res = new CVariantValue<double>(LOGMIN);
                // Time scales get LOGMIN as their resolution, so later division by the resolution
                // never divides by zero.
                m_Range.SetRes(res);
            }
            SetPosition(position);
            // a scale is active when it is child of a curve or it is
            // child of another (activee) scale
            SetXYScaleEnabled(true);
            m_Style.SetEscapement(m_TextAngle);
            m_Style.SetOrientation(m_TextAngle);
            // Registers this scale with its own position and range objects. SetPosition later
            // copies fields into the same m_Position rather than replacing it, so this
            // registration stays valid.
            m_Position.Register(this);
            m_Range.Register(this);
            return true;
        }

        //
        // Update
        //
        internal void Update()
        {
        }

        //
        // IsTypeInvalid
        internal bool IsTypeInvalid()
        {
            // The IsType predicates below compare the stored type only. ValidateType may change
            // that type from logarithmic to decimal before a draw.
            return (m_Type == enumScaleTypes.tsInvalid);
        }

        //
        // IsTypeDecimal
        internal bool IsTypeDecimal()
        {
            return (m_Type == enumScaleTypes.tsDecimal);
        }

        //
        // IsTypeTime
        internal bool IsTypeTime()
        {
            return (m_Type == enumScaleTypes.tsTime);
        }

        //
        // IsTypeAngle
        internal bool IsTypeAngle()
        {
            return (m_Type == enumScaleTypes.tsAngle);
        }

        //
        // IsTypeLogarithmic
        internal bool IsTypeLogarithmic()
        {
            return (m_Type == enumScaleTypes.tsLogarithmic);
        }

        //
        // Draw
        internal void Draw(CTrendGraphics pdc)
        {
            // Nothing is drawn until a type has created a formatter, or while the scale is
            // disabled or hidden (IsActive needs both flags).
            if (m_pFormatter == null || !IsActive())
            {
                return;
            }

            // May turn a logarithmic scale whose minimum is no longer positive into a decimal one.
            // That replaces m_pFormatter before it is used below.
            ValidateType();

            CScalePosition position = GetPosition();
            CRectEx rect = m_Region.GetRectOrigin();

            // A collapsed region, such as a width of 0, draws nothing and creates no memory DC.
            if (rect.Width <= 0 || rect.Height <= 0)
            {
                return;
            }

            int angle = 0;
            // Vertical scales are laid out as horizontal ones: the rectangle corners are swapped
            // and the memory DC is rotated by 270 degrees when it is copied to the target.
            if (position.IsVertical())
            {
                rect.SwapBottomRight();
                angle = 270;
            }

            CRotateDC2 mdc = new CRotateDC2();
            mdc.Create(m_Region, rect, angle);

            // Fills the whole scale area with the background colour before the formatter draws
            // ticks and text over it.
            SolidBrush brush = new SolidBrush(m_Data.GetBackColor());
            mdc.GetMemDC().FillRectangle(brush, rect.CloneAsRectangle());

            if (IsTypeLogarithmic())
            {
                // One formatter class serves both decimal and logarithmic scales, so this flag is
                // what tells it to use log spacing.
                m_pFormatter.SetLogarithmic(true);
            }
            // m_Style is passed by reference, so the formatter may replace the style object the
            // scale keeps.
            m_pFormatter.Draw(this, mdc.GetMemDC(), m_Region, m_Range, m_Data, m_Position, GetTimeZoneInfo(), ref m_Style);
            // Copies the rotated memory image onto the target graphics, then releases the memory
            // DC.
            mdc.Rotate(pdc);
            mdc.Dispose();
        }

        //
        // SetCurveRef
        // returns the number of curves attached to this scale
        internal int SetCurveRef(bool active)
        {
            // tmp keeps the count from before the change. For example, with a count of 0 and
            // active true, tmp is 0 and the count becomes 1; in auto-visible mode the scale is
            // then enabled and shown. Going from 1 to 0 with auto-visible on disables the scale
            // but leaves its visible flag as it was.
            int tmp;

            tmp = m_CurveCount;
            m_CurveCount += (active ? 1 : -1);

            // be safe
            if (m_CurveCount < 0)
            {
                m_CurveCount = 0;
            }

            // The first branch wins when both apply, so a scale with no curves left is disabled in
            // auto-visible mode even if it had none before.
            if (m_CurveCount == 0 && m_Data.GetAutoVisible())
            {
                m_Data.SetEnabled(false);
            }
            else if (tmp == 0 && IsAutoVisible())
            {
                m_Data.SetEnabled(true);
                m_Data.SetVisible(true);
            }

            return m_CurveCount;
        }

        //
        // IsAutoVisible
        // scale has one or more curve, is enabled and will be shown
        internal bool IsAutoVisible()
        {
            // True only in auto-visible mode with at least one attached curve.
            if (!m_Data.GetAutoVisible())
            {
                return false;
            }
            else
            {
                return (m_CurveCount > 0);
            }
        }

        //
        // IsActive
        internal bool IsActive()
        {
            // Both the enabled flag and the visible flag are needed. Draw and DrawAuxLine skip
            // inactive scales.
            return (GetEnabled() && GetVisible());
        }

        //
        // GetRegion
        internal CScaleRegion GetRegion()
        {
            // Returns a copy, so callers can adjust the region without changing this scale.
            return m_Region.GetClone();
        }

        //
        // InitBasicTable
        internal static void InitBasicTable()
        {
            // Fills only entry 3 of gXBasicTable. Its initial range becomes the current local time
            // ±60 minutes (for example, at 10:00 the range is 09:00–11:00). Its full range is set
            // between two fixed OLE Automation dates.
            DateTime dt = DateTime.Now;

            DateTime t1 = dt.AddMinutes(-60);
            DateTime t2 = dt.AddMinutes(60);

            gXBasicTable[3].initRange = new CVariantValueRange(t1, t2);

            DateTime t3 = DateTime.FromOADate(2.0);
            DateTime t4 = DateTime.FromOADate(73051.0);

            gXBasicTable[3].range = new CVariantValueRange(t3, t4);
        }

        // InitFormatList
        // decimal type - init, without format string
        internal static void InitFormatList()
        {
            // Each list is fetched through Exemplar and then configured once. The resulting
            // instances are stored in the static fields and shared by every scale.
            m_pDecimalFormat = CDecimalFormatList.Exemplar();
            m_pDecimalFormat.Config();

            m_pATimeFormat = CTimeFormatList.Exemplar();
            m_pATimeFormat.Config();

            m_pITimeFormat = CITimeFormatList.Exemplar();
            m_pITimeFormat.Config();

            m_pAngleFormat = CAngleFormatList.Exemplar();
            m_pAngleFormat.Config();

            m_pLogFormat = CLogFormatList.Exemplar();
            m_pLogFormat.Config();
        }

        //
        // ValidateType
        internal void ValidateType()
        {
            // Only logarithmic scales are checked. If the current minimum is 0 or negative, the
            // type is set to decimal through SetTypeScale, with all of that method's side effects.
            if (m_Type == enumScaleTypes.tsLogarithmic)
            {
                if (!(CheckLogarithmic()))
                {
                    // invalid range
                    // enforce type change
                    SetTypeScale(enumScaleTypes.tsDecimal);
                }
            }
        }

        //
        // SetColPosition
        internal void SetColPosition(short value)
        {
            // Changes the scale's position within its column.
            m_Position.SetPosInCol(value);
        }

        //
        // GetPositionPtr
        //
        internal CScalePosition GetPositionPtr()
        {
            // Returns the live position object, unlike GetPosition, which returns a clone. Changes
            // made through it affect layout directly.
            return m_Position;
        }

        //
        // GetStripCharts
        internal enumStripChartsStyle GetStripCharts()
        {
            return m_Position.GetStripCharts();
        }

        //
        // SetStripCharts
        internal void SetStripCharts(enumStripChartsStyle style)
        {
            m_Position.SetStripCharts(style);
        }

        //
        // SetFormatList
        internal void SetFormatList()
        {
            // Logarithmic scales use the decimal list. Time scales choose between two lists by the
            // absolute-time flag, so SetAbsoluteTime calls this again. tsInvalid leaves the
            // style's current list unchanged.
            switch (GetTypeScale())
            {
                case enumScaleTypes.tsDecimal:
                    m_Style.SetFormatList(m_pDecimalFormat);
                    break;
                case enumScaleTypes.tsTime:
                    if (m_Data.GetAbsoluteTime())
                    {
                        m_Style.SetFormatList(m_pATimeFormat);
                    }
                    else
                    {
                        m_Style.SetFormatList(m_pITimeFormat);
                    }
                    break;
                case enumScaleTypes.tsAngle:
                    m_Style.SetFormatList(m_pAngleFormat);
                    break;
                case enumScaleTypes.tsLogarithmic:
                    m_Style.SetFormatList(m_pDecimalFormat);
                    break;
                default:
                    break;
            }
        }

        //
        // HandleFollowMode
        internal void HandleFollowMode()
        {
            // Runs only when follow mode or auto follow mode is on. Both maxima are converted to
            // doubles for the comparison below.
            bool firstStd = m_Data.GetFollowMode();
            bool autoFollowMd = m_Data.GetAutoFollowMode();

            if (!(firstStd || autoFollowMd)) // precheck
            {
                return;
            }

            CVariantValueRange curRange = m_Range.GetCurRange();
            CVariantValueRange dataRange = m_Range.GetDataRange();

            CVariantValue<double> curMax = curRange.GetMax();
            CVariantValue<double> dataMax = dataRange.GetMax();

            double cMax = 0.0;
            double dMax = 0.0;

            curMax.GetConvertValue(ref cMax);
            dataMax.GetConvertValue(ref dMax);

            // Do not scroll when the range is never moved
            if (m_Range.IsDataRangeDefault())
            {
                return;
            }

            // Old code does not work under Vista
            // issue was that SetFollowMode move the range out of the data range and would therefore enable the followmode att next
            // refresh... now it will only be enabled if the data range is set from elsewhere (ie the curve_dataexchange)
            bool outOfCurRange = (cMax < dMax);

            if (!m_RtState.IsSet((int)eRtState.rtOutOfCurRange) && autoFollowMd && outOfCurRange)
            {
                m_Data.SetFollowMode(true);
            }
            m_RtState.Set((int)eRtState.rtOutOfCurRange, outOfCurRange);

            // Shifts the current range by the difference between the maxima. For example, with a
            // current max of 100 and a data max of 130 it moves by +30, so the current max becomes
            // 130. A data max of 90 moves the range by -10.
            if (m_Data.GetFollowMode())
            {
                curMax = new CVariantValue<double>(cMax);
                dataMax = new CVariantValue<double>(dMax);
                m_Range.MoveCurRange(dataMax - curMax);
            }
        }

        //
        // CreateProjection
        // NOTE: The caller is responsible for destroying the dynamic object!!
        internal CScaleProjection CreateProjection(CRectEx rect)
        {
            // Vertical projection needs both the rotated flag and the vertical flag. Each call
            // builds a fresh projection from the subclass for the given rectangle.
            CScaleRegion region = GetRegion();
            bool isVertical = region.GetRotated() & region.GetVertical();
            CScaleProjection projection = CreateProjection();

            bool mirrored = m_Data.GetMirrored();
            bool logarithmic = GetTypeScale() == enumScaleTypes.tsLogarithmic;
            {
                projection.CalcProjection(rect, m_Range.GetCurRange(), logarithmic, mirrored, isVertical);
            }

            return projection;
        }

        //
        // GetCurveRect
        internal CRectEx GetCurveRect()
        {
            // An empty rectangle makes the overload start from the default 0,0,100,100 box.
            return GetCurveRect(new CRectEx(0, 0, 0, 0));
        }

        //
        // GetCurveRect
        internal CRectEx GetCurveRect(CRectEx rect)
        {
            // Starts from the given rectangle, or from 0,0,100,100 when it is empty, then takes
            // the axis extent from the region. A vertical scale takes top and bottom from the
            // scale rectangle, or from the curve rectangle when its size is below 100 and it does
            // not draw strip charts. A horizontal scale takes left and right from the scale
            // rectangle.
            CScalePosition position = GetPosition();
            CRectEx curveRect = new CRectEx(0, 0, 100, 100);
            if (!rect.IsEmpty)
            {
                curveRect = rect;
            }

            if (position.IsVertical())
            {
                curveRect.Top = m_Region.GetScaleRect().Top;
                curveRect.Bottom = m_Region.GetScaleRect().Bottom;

                // STRIP CHART: Use curve rectangle (?)
                if (position.GetSize() < 100.0 && !position.IsDrawStripCharts())
                {
                    CRectEx srect = m_Region.GetCurveRect();
                    curveRect.Top = srect.Top;
                    curveRect.Bottom = srect.Bottom;
                }
            }
            else // only one border in the scale
            {
                curveRect.Left = m_Region.GetScaleRect().Left;
                curveRect.Right = m_Region.GetScaleRect().Right;
            }

            return curveRect.Clone();
        }

        //
        // CalcScaleValue
        // returns the scale value
        // on point "point" point is the PIXEL
        // on value "value" point is the DATA (time, angle, whatever)
        // check CVariantValue for the operator (~ overloads)
        internal bool CalcScaleValue(Point point, ref CVariantValue<double> value)
        {
            // Builds a projection over GetCurveRect and the current range, then converts the pixel
            // to a value. The value is always written. The result is false when the point lies
            // outside the region along the scale's own axis; for this bounds check only the
            // vertical flag matters, not the rotated flag.
            bool bret = true;
            CScaleRegion region = GetRegion();
            bool isVertical = region.GetRotated() & region.GetVertical();
            CScaleProjection projection = CreateProjection();

            projection.CalcProjection(GetCurveRect(), m_Range.GetCurRange(), GetTypeScale() == enumScaleTypes.tsLogarithmic, m_Data.GetMirrored(), isVertical);
            value = projection.PixelToValue(point);

            // warning, if a point is in the scale region but outside of the
            // curve region, we must check for the limits also
            if (!region.GetVertical()) // the scale runs along X, rotated or not
            {
                if (point.X < region.Left || point.X > region.Right)
                {
                    bret = false;
                }
            }
            else
            {
                if (point.Y < region.Top || point.Y > region.Bottom)
                {
                    bret = false;
                }
            }
            projection = null;

            return bret;
        }

        //
        // CalcScalePoint
        // returns the scale point
        // on point "point" point is the PIXEL
        // on value "value" point is the DATA (time, angle, whatever)
        // check CVariantValue for the operator (~ overloads)
        internal bool CalcScalePoint(CVariantValue<double> value, ref Point point)
        {
            // Inverse of CalcScaleValue over the same projection setup. It always returns true and
            // does no bounds check.
            CScaleRegion region = GetRegion();
            bool isVertical = region.GetRotated() & region.GetVertical();
            CScaleProjection projection = CreateProjection();

            projection.CalcProjection(GetCurveRect(), m_Range.GetCurRange(), GetTypeScale() == enumScaleTypes.tsLogarithmic, m_Data.GetMirrored(), isVertical);
            point = projection.ValueToPixel(value);

            projection = null;
            return true;
        }

        //
        // CalcScaleRect
        // returns the scale rect
        // range to rectangle
        internal bool CalcScaleRect(CVariantValueRange range, ref CRectEx rect)
        {
            // Maps a value range to a pixel rectangle with the same projection setup as
            // CalcScaleValue. It always returns true.
            CScaleRegion region = GetRegion();
            bool isVertical = region.GetRotated() & region.GetVertical();
            CScaleProjection projection = CreateProjection();

            projection.CalcProjection(GetCurveRect(), m_Range.GetCurRange(), GetTypeScale() == enumScaleTypes.tsLogarithmic, m_Data.GetMirrored(), isVertical);
            projection.RangeToRect(range, ref rect);

            projection = null;
            return true;
        }

        //
        // CalcRangeFromCurveRectSize
        // function is used from the toolbars/tictac/stickers to find a nice amount of logarithmic steps from the pixels
        internal CVariantValue<double> CalcRangeFromSize(int size)
        {
            // Measures how large a value span a distance of size pixels covers. It converts the
            // curve-rectangle centre and the centre shifted by size on both axes, then takes the
            // positive difference. For example, if the centre maps to 50 and the shifted point
            // maps to 60, the result is 10. The bool results of both conversions are not checked.
            CRectEx curveRect = GetCurveRect();

            int cx = (curveRect.Left + curveRect.Right) / 2;
            int cy = (curveRect.Top + curveRect.Bottom) / 2;

            CVariantValue<double> tmpB = new CVariantValue<double>(TypeCode.Empty);
            CVariantValue<double> tmpA = new CVariantValue<double>(TypeCode.Empty);
            CalcScaleValue(new Point(cx + size, cy + size), ref tmpA);
            CalcScaleValue(new Point(cx, cy), ref tmpB);
            double A = 0.0;
            double B = 0.0;

            tmpA.GetValue(ref A);
            tmpB.GetValue(ref B);
            new CVariantValue<double>(Math.Abs(A - B));
            CVariantValue<double> result = new CVariantValue<double>(TypeCode.Empty);
            // Compares using the CVariantValue operators, so the result is non-negative whether
            // the scale is mirrored or not.
            if (tmpA > tmpB)
            {
                result.SetConvertValue(tmpA - tmpB);
            }
            else
            {
                result.SetConvertValue(tmpB - tmpA);
            }
            return result;
        }

        //
        // GetIsInit
        internal bool GetIsInit()
        {
            return m_bIsInit;
        }

        //
        // SetIsInit
        internal void SetIsInit(bool value)
        {
            m_bIsInit = value;
        }

        //
        // SetShared
        internal void SetShared(bool shared, bool setChange)
        {
            // Setting the current value again does nothing and raises no event. setChange decides
            // whether ScaleShareChanged is raised.
            if (m_RtState.IsSet((int)eRtState.rtIsShared) == shared)
            {
                return; // nothing to do
            }
            m_RtState.Set((int)eRtState.rtIsShared, shared);
            if (setChange)
            {
                ScaleShareChanged();
            }
        }

        //
        // GetDragDrop
        internal bool GetDragDrop()
        {
            return m_RtState.IsSet((int)eRtState.rtDragDrop);
        }

        //
        // SetDragDrop
        internal void SetDragDrop(bool enable)
        {
            m_RtState.Set((int)eRtState.rtDragDrop, enable);
        }

        //
        // GetXYUsable
        internal bool GetXYUsable()
        {
            return m_RtState.IsSet((int)eRtState.rtXYUsable);
        }

        //
        // SetXYUsable
        internal void SetXYUsable(bool enable)
        {
            // The flag can only become true on a y scale. For an x scale it is always stored as
            // false.
            m_RtState.Set((int)eRtState.rtXYUsable, enable & (GetScClass() == eClass.yScale));
        }

        //
        // GetBinary
        internal bool GetBinary()
        {
            return m_Data.GetBinary();
        }

        //
        // SetBinary
        internal void SetBinary(bool value)
        {
            // X scales ignore binary mode. Turning it on forces the full, current and data ranges
            // to 0..1. Turning it off only clears the flag and leaves the ranges at 0..1.
            if (GetScClass() == eClass.xScale)
            {
                return;
            }

            CVariantValueRange range = new CVariantValueRange();
            if (value)
            {

                range.SetMinMax(new CVariantValue<double>(0.0), new CVariantValue<double>(1.0));
                m_Range.SetRange(range);
                m_Range.SetCurRange(range);
                m_Range.SetDataRange(range);
            }
            m_Data.SetBinary(value);
        }

        //
        // GetCurRange
        internal CVariantValueRange GetCurRange()
        {
            return m_Range.GetCurRange();
        }

        //
        // SetCurRange
        internal void SetCurRange(CVariantValueRange range)
        {
            // A manual range change cancels follow mode, and SetFollowMode(false) also triggers a
            // refresh.
            m_Range.SetCurRange(range);
            SetFollowMode(false); // cancel followmode if range is set manually
        }

        //
        // GetDataRange
        internal CVariantValueRange GetDataRange()
        {
            return m_Range.GetDataRange();
        }

        //
        // SetDataRange
        internal void SetDataRange(CVariantValueRange range)
        {
            // Stores the range without running HandleFollowMode. Scrolling only happens when
            // HandleFollowMode or SetFollowMode(true) is called later.
            m_Range.SetDataRange(range);
        }

        //
        // InitAuxLines
        internal void InitAuxLines(enumAuxLineTyp type)
        {
            // Asking for the type the line already has changes nothing. Otherwise the subclass
            // builds a new line of the requested type, and the old line's style, count, start and
            // step are copied onto it. The gain is taken from AuxLineTable for the current scale
            // type, not from the old line. On the very first call there is no old line, so the new
            // one keeps the subclass defaults until SetTypeScale sets its gain and step.
            if (m_pAuxLine != null && m_pAuxLine.GetTypeAuxLine() == type)
            {
                return;
            }
            // save previous type values
            CScaleAuxLine pTmpAuxLine = null;
            if (m_pAuxLine != null)
            {
                pTmpAuxLine = m_pAuxLine;
            }

            m_pAuxLine = CreateAuxLine(type); // pure virtual
            if (pTmpAuxLine != null)
            {
                CLineStyle style = pTmpAuxLine.GetLineStyle();
                m_pAuxLine.SetLine(style.GetStyle(), style.GetWidth(), style.GetColor());
                m_pAuxLine.SetCount(pTmpAuxLine.GetCount());
                m_pAuxLine.SetStart(pTmpAuxLine.GetStart());
                m_pAuxLine.SetStep(new CVariantValue<double>(pTmpAuxLine.GetStep()));
                m_pAuxLine.SetGain(new CVariantValue<double>(AuxLineTable[(int)m_Type].gain));
                pTmpAuxLine = null;
            }
        }

        //
        // GetTickList
        internal CTicksArray GetTickList()
        {
            // Null until a type has created a formatter.
            if (m_pFormatter != null)
            {
                return m_pFormatter.GetTickList();
            }
            return null;
        }

        //
        //SetMousePoint
        internal void SetMousePoint(System.Drawing.Point newValue)
        {
            m_Data.SetMousePoint(newValue);
        }

        //
        // SetToolTipWindow
        internal void SetToolTipWindow(CTooltip toolTip, CScaleData.eToolTipType type)
        {
            m_Data.SetToolTipWindow(toolTip, type);
        }

        //
        // GetFontSize
        internal int GetFontSize()
        {
            return m_Style.GetFontSize();
        }

        //
        // SetFontSize
        internal void SetFontSize(int fontSize)
        {
            m_Style.SetFontSize(fontSize);
        }

        //
        // SetBackColor
        internal void SetBackColor(Color newValue)
        {
            m_Data.SetBackColor(newValue);
        }

        //
        // SetOvBarBackColor
        internal void SetOvBarBackColor(Color newValue)
        {
            m_Data.SetOvBarBackColor(newValue);
        }

        //
        // SetOvBarRangeColor
        internal void SetOvBarRangeColor(Color newValue)
        {
            m_Data.SetOvBarRangeColor(newValue);
        }

        //
        // SetHorizontalText
        internal void SetHorizontalText(bool enable)
        {
            m_Data.SetHorizontalText(enable);
        }

        //
        // SetHorizontalTextAlign
        internal void SetHorizontalTextAlign(int value)
        {
            m_Data.SetHorizontalTextAlign(value);
        }

        //
        // GetAutoVisible
        internal bool GetAutoVisible()
        {
            return m_Data.GetAutoVisible();
        }

        //
        // SetAutoVisible
        internal void SetAutoVisible(bool enable)
        {
            // Enabling applies the curve-count rule at once and raises ScVisibilityChanged.
            // Disabling only clears the mode, leaves the enabled and visible flags as they are,
            // and raises no event.
            m_Data.SetAutoVisible(enable);
            if (enable)
            {
                if (m_CurveCount == 0)
                {
                    m_Data.SetEnabled(false);
                }
                else
                {
                    m_Data.SetEnabled(true);
                    m_Data.SetVisible(true);
                }
                ScVisibilityChanged();
            }
        }

        //
        // SetAutoGrid
        internal void SetAutoGrid(bool enable)
        {
            m_Data.SetAutoGrid(enable);
        }

        //
        // SetOverviewBar
        internal void SetOverviewBar(bool newValue)
        {
            m_Data.SetOvBarEnabled(newValue);
        }

        //
        // GetScaleLegend
        internal bool GetScaleLegend()
        {
            return m_Data.GetScaleLegendEnabled();
        }

        //
        // SetScaleLegend
        internal void SetScaleLegend(bool newValue)
        {
            m_Data.SetScaleLegendEnabled(newValue);
            Refresh();
        }

        //
        // GetDockingScale
        internal bool GetDockingScale()
        {
            return m_Data.GetDockingScale();
        }

        //
        // SetDockingScale
        internal void SetDockingScale(bool newValue)
        {
            m_Data.SetDockingScale(newValue);
        }

        //
        // SetCurveButton
        internal void SetCurveButton(enumCurveButtons style)
        {
            // Any style value above zero enables the curve button.
            m_Data.SetCurveButton(style > 0);
        }

        //
        //GetMarginFactor
        internal CRectSingle GetMarginFactor()
        {
            // Only the top and bottom factors are copied into the returned rectangle.
            CRectSingle factor = m_Data.GetMarginFactor();
            return new CRectSingle(factor.GetTop(), factor.GetBottom());
        }

        //
        //SetMarginFactor
        internal void SetMarginFactor(CRectSingle factor)
        {
            m_Data.SetMarginFactor(factor);
            Refresh();
        }

        // /////////////////
        // /////////////////
        // position and size

        //
        // GetGroup
        internal CScalePosition.eScaleGroup GetGroup()
        {
            return m_Position.GetGroup();
        }

        //
        // SetGroup
        internal void SetGroup(CScalePosition.eScaleGroup newValue)
        {
            m_Position.SetGroup(newValue);
        }

        //
        // GetColumn
        internal short GetColumn()
        {
            return m_Position.GetCol();
        }

        //
        // SetColumn
        internal void SetColumn(short newValue)
        {
            m_Position.SetCol(newValue);
        }

        //
        // GetRow
        internal short GetRow()
        {
            return m_Position.GetRow();
        }

        //
        // SetRow
        internal void SetRow(short newValue)
        {
            m_Position.SetRow(newValue);
        }

        //
        // GetSize
        internal double GetSize()
        {
            return m_Position.GetSize();
        }

        //
        // SetSize
        internal void SetSize(double newValue)
        {
            m_Position.SetSize(newValue);
        }

        //
        // SetRegion
        internal void SetRegion(CScaleRegion region)
        {
            // Keeps the caller's object itself, so later changes the caller makes to it affect
            // this scale.
            m_Region = region;
        }

        // SetTrendRect
        internal void SetTrendRect(CRectEx trendRect)
        {
            m_Region.SetTrendRect(trendRect);
        }

        //
        // SetCurveRect
        internal void SetCurveRect(CRectEx curveRect)
        {
            m_Region.SetCurveRect(curveRect);
        }

        //
        // ShiftLeft
        internal void ShiftLeft()
        {
            m_Position.ShiftLeft();
        }

        //
        // ShiftRight
        internal void ShiftRight()
        {
            m_Position.ShiftRight();
        }

        //
        // ShiftTop
        internal void ShiftTop()
        {
            m_Position.ShiftTop();
        }

        //
        // ShiftBottom
        internal void ShiftBottom()
        {
            m_Position.ShiftBottom();
        }

        //
        // AddSize
        internal double AddSize(double size)
        {
            return m_Position.AddSize(size);
        }

        //
        // Inflate
        internal double Inflate(double size)
        {
            return m_Position.Inflate(size);
        }

        //
        // Deflate
        internal double Deflate(double size)
        {
            return m_Position.Deflate(size);
        }


        // /////////////
        // view control

        //
        // SetViewParameter
        internal void SetViewParameter(double offset, double percSize, short colShift)
        {
            // A disabled scale ignores the view parameters and is marked invisible in the view
            // instead.
            if (GetEnabled())
            {
                m_Position.SetViewParameter(offset, percSize, colShift);
            }
            else
            {
                m_Position.SetViewInvisible();
            }
        }

        //
        // SetViewSize
        internal void SetViewSize(double size)
        {
            m_Position.SetViewSize(size);
        }

        // //////////////////////////////////
        // auxiliary ine & bar graph settings

        //
        // DrawAuxLine
        internal void DrawAuxLine(CTrendGraphics pdc, CRectEx rect, CBitmask groupMask)
        {
            // Don't draw if there is no line
            if (!(IsActive() && (m_pAuxLine != null)))
            {
                return;
            }

            // A classic line with a count of 0, or a grid whose step is -1, has nothing to draw.
            if ((m_pAuxLine.GetTypeAuxLine() == enumAuxLineTyp.tlClassic && m_pAuxLine.GetCount() == 0)
                || (m_pAuxLine.GetTypeAuxLine() == enumAuxLineTyp.tlGrid && m_pAuxLine.GetStep() == -1))
            {
                return;
            }

            //
            // set up, if logscale, the long tick list
            //
            if (m_pFormatter != null)
            {
                // Gives the line the formatter's current ticks, so that on a logarithmic scale the
                // grid follows the same uneven tick positions as the labels.
                CTicksArray tickList = m_pFormatter.GetTickList();
                m_pAuxLine.SetTicksArray(ref tickList);
            }


            CRectEx gridRect = rect;

            // When the mask bit for this scale's group is set, the grid is limited to the curve
            // rectangle on the scale's axis; otherwise it fills the rectangle passed in.
            if (groupMask.IsSet((int)(m_Position.GetGroup())))
            {
                gridRect = GetCurveRect(rect);
            }
            CScaleProjection projection = CreateProjection(gridRect);
            m_pAuxLine.Draw(pdc, gridRect, m_Range, projection);
            projection = null;
        }

        /// <summary>
        /// The scale's font is kept in m_Style.
        /// </summary>
        internal Font GetLogFont()
        {
            return m_Style.GetLogFont();
        }

        internal void SetLogFont(Font newValue)
        {
            m_Style.SetLogFont(newValue);
        }

        /// <summary>
        /// Only stored and returned here.
        /// </summary>
        internal CTrendScale GetMergeScale()
        {
            return m_pMergeScale;
        }

        internal void SetMergeScale(CTrendScale pScale)
        {
            m_pMergeScale = pScale;
        }


        /////////////////
        // internal functionalities

        //
        // DataExchange
        // called when the scales/curves reestablish connections
        internal int DataExchange(ref CSubject pSubject, CEventData eventId)
        {

            switch (eventId.EventId)
            {
            }
            return 0;
        }

        /////////////////
        // virtual, to be implemented from the scale child class

        //
        // ResetState
        internal virtual void ResetState()
        {
        }

        //
        // IsDockingScale
        internal virtual bool IsDockingScale(CTrendScale scale, CTrendScaleGroups matrix)
        {
            // The base rule: two scales dock when they are of the same class (x or y).
            return GetScClass() == scale.GetScClass();
        }

        //
        // IsInnerScale
        internal virtual bool IsInnerScale(CTrendScaleGroups groups)
        {
            // Passes a clone of the position to the groups object.
            return groups.IsInner(GetPosition());
        }

        //
        // IsValidPosition
        internal virtual bool IsValidPosition(CScalePosition position, CTrendScaleGroups groups)
        {
            return true;
        }

        //
        // GetTimeZoneInfo
        internal virtual TimeZoneInfo GetTimeZoneInfo()
        {
            // The base scale has no time zone, so Draw passes null to the formatter unless a
            // subclass overrides this.
            return null;
        }

        //
        // SetTimeZoneInfo
        internal virtual void SetTimeZoneInfo(TimeZoneInfo newValue)
        {
        }

        //
        // GetTimeZoneName
        internal virtual string GetTimeZoneName()
        {
            return String.Empty;
        }

        //
        // SetTimeZoneName
        internal virtual bool SetTimeZoneName(string timeZoneValue)
        {
            return false;
        }

        // IMPLEMENTED INTERFACES

        // /////////////////////////
        // backwards compatibillity
        //
        // GetTypeScale
        public enumScaleTypes GetTypeScale()
        {
            return m_Type;
        }

        //
        // SetTypeScale
        public bool SetTypeScale(enumScaleTypes type)
        {
            // No change in type
            if (m_Type == type || !IsSupportedType(type))
            {
                return true;
            }

            // retain previous status
            bool previous = (m_Type != enumScaleTypes.tsInvalid);
            if (previous)
            {
                SetIsInit(false);
            }

            // Moves a non-positive minimum to LOGMIN before switching. For example, a range of
            // -5..100 becomes 1e-06..100, so CheckLogarithmic passes.
            if (type == enumScaleTypes.tsLogarithmic && !CheckLogarithmic())
            {
                // change range to avoid invalid logarithmic range
                CVariantValue<double> min = new CVariantValue<double>(LOGMIN);
                m_Range.SetMin(min);
            }

            // The old formatter is dropped and a new one built for the new type. Any settings held
            // only in the old formatter, such as the logarithmic flag, are not carried over.
            m_pFormatter = null; // deletetion!!
            m_pFormatter = CreateFormatter(type); // creation!!

            // The type is stored before the auxiliary line is touched, because the table lookups
            // below and InitAuxLines use the new type.
            m_Type = type;

            // update aux lines
            if (m_pAuxLine == null)
            {
                InitAuxLines(enumAuxLineTyp.tlClassic);
            }
            // Gain and step come from AuxLineTable, indexed by the enum's integer value. This
            // overrides any step the user set on the line before.
            m_pAuxLine.SetGain(new CVariantValue<double>(AuxLineTable[(int)type].gain));
            m_pAuxLine.SetStep(new CVariantValue<double>(AuxLineTable[(int)type].step));

            // Runs on every replacement, because of the reset above, and on the first assignment
            // unless SetIsInit(true) was called beforehand.
            if (!GetIsInit())
            { // first time ResetState is called from external class
                ResetState();
            }

            SetFormatList();
            // announce type change
            if (previous)
            {
                // Only a real change from a previous type is announced. The first assignment goes
                // straight to Refresh.
                ScaleTypeChanged();
            }
            Refresh();
            return true;
        }

        //
        // GetPosition
        public CScalePosition GetPosition()
        {
            // Returns a copy. Use GetPositionPtr for the live object.
            return m_Position.GetClone();
        }

        //
        // SetPosition
        public void SetPosition(CScalePosition position)
        {
            // Copies the five fields into the existing object rather than replacing it, so the
            // registration made in Create and any references from GetPositionPtr stay valid.
            m_Position.SetGroup(position.GetGroup());
            m_Position.SetCol(position.GetCol());
            m_Position.SetRow(position.GetRow());
            m_Position.SetPosInCol(position.GetPosInCol());
            m_Position.SetSize(position.GetSize());
        }

        //
        // GetShared
        public bool GetShared()
        {
            return m_RtState.IsSet((int)eRtState.rtIsShared);
        }

        //
        // SetShared
        public void SetShared(bool shared)
        {
            SetShared(shared, true);
        }

        //
        // GetPriority
        public int GetPriority()
        {
            return m_Data.GetPriority();
        }

        //
        // SetPriority
        public void SetPriority(int priority)
        {
            // Raises PriorityScaleChanged only when the value really changes.
            if (m_Data.GetPriority() == priority)
            {
                return;
            }

            m_Data.SetPriority(priority);
            PriorityScaleChanged();
        }

        //
        // GetAutoCapture
        public bool GetAutoCapture()
        {
            return m_Data.GetAutoCapture();
        }

        //
        // SetAutoCapture
        public void SetAutoCapture(bool capture)
        {
            if (m_Data.GetAutoCapture() == capture)
            {
                return;
            }

            m_Data.SetAutoCapture(capture);
        }

        //
        // GetRange
        public CScaleRange GetRange()
        {
            return m_Range;
        }

        //
        // SetRange
        public void SetRange(CScaleRange scaleRange)
        {
        }

        //
        // GetRes
        public double GetRes()
        {
            // Returns the resolution as a double. For time scales, Create sets it to LOGMIN.
            CVariantValue<double> res = m_Range.GetRes();
            double dRes = 0.0;
            res.GetValue(ref dRes);
            return dRes;
        }

        //
        // SetRes
        public void SetRes(double res)
        {
            m_Range.SetRes(new CVariantValue<double>(res));
        }

        //
        // Capture
        public void Capture()
        {
            // Does nothing unless auto capture is on. The change event gets the current range
            // before m_Range.Capture runs, and then the view refreshes.
            if (m_Data.GetAutoCapture())
            {
                ScCurRangeChanged(m_Range.GetCurRange());
                m_Range.Capture();
                Refresh();
            }
        }

        // Aux line

        //
        // GetAuxLineType
        public enumAuxLineTyp GetAuxLineType()
        {
            // Unlike the other auxiliary-line accessors, this one has no null guard, so it expects
            // a type to have been set.
            return m_pAuxLine.GetTypeAuxLine();
        }

        //
        // SetAuxLineType
        public void SetAuxLineType(enumAuxLineTyp type)
        {
            InitAuxLines(type);
            Refresh();
        }

        //
        // GetAuxLineStyle
        public CLineStyle GetAuxLineStyle()
        {
            // While no auxiliary line exists, the getters return fixed defaults: no style, start
            // 0, step 1 and count 0.
            if (m_pAuxLine == null)
            {
                return null;
            }

            return m_pAuxLine.GetLineStyle();
        }

        //
        // SetAuxLineStyle
        public void SetAuxLineStyle(CLineStyle lineStyle)
        {
        }

        //
        // GetAuxStart
        public double GetAuxStart()
        {
            if (m_pAuxLine == null)
            {
                return 0.0;
            }

            CVariantValue<double> start = m_pAuxLine.GetStart();
            double dValue = 0.0;
            start.GetValue(ref dValue);

            return dValue;
        }

        //
        // SetAuxStart
        public void SetAuxStart(double newValue)
        {
            // The setters below refresh the view even when there is no line to store the value on.
            if (m_pAuxLine != null)
            {
                m_pAuxLine.SetStart(new CVariantValue<double>(newValue));
            }
            Refresh();
        }

        //
        // GetAuxStep
        public double GetAuxStep()
        {
            if (m_pAuxLine == null)
            {
                return 1.0;
            }

            return m_pAuxLine.GetStep();
        }

        //
        // SetAuxStep
        public void SetAuxStep(double newValue)
        {
            if (m_pAuxLine != null)
            {
                m_pAuxLine.SetStep(new CVariantValue<double>(newValue));
            }
            Refresh();
        }

        //
        // GetAuxCount
        public int GetAuxCount()
        {
            if (m_pAuxLine == null)
            {
                return 0;
            }

            return m_pAuxLine.GetCount();
        }

        //
        // SetAuxCount
        public void SetAuxCount(int newValue)
        {
            if (m_pAuxLine != null)
            {
                m_pAuxLine.SetCount(newValue);
            }
            Refresh();
        }

        // Data
        //

        //
        // GetEnabled
        public bool GetEnabled()
        {
            return m_Data.GetEnabled();
        }

        //
        // SetEnabled
        public void SetEnabled(bool enable)
        {
            // While auto-visible is on, the enabled and visible flags belong to SetCurveRef and
            // SetAutoVisible, so manual changes are ignored and raise no event.
            if (m_Data.GetAutoVisible())
            {
                return;
            }

            m_Data.SetEnabled(enable);
            ScVisibilityChanged();
        }

        //
        // GetVisible
        public bool GetVisible()
        {
            return m_Data.GetVisible();
        }

        //
        // SetVisible
        public void SetVisible(bool visible)
        {
            // Ignored in auto-visible mode for the same reason as SetEnabled.
            if (m_Data.GetAutoVisible())
            {
                return;
            }

            m_Data.SetVisible(visible);
            ScVisibilityChanged();
        }

        //
        // GetMirrored
        public bool GetMirrored()
        {
            return m_Data.GetMirrored();
        }

        //
        // SetMirrored
        public void SetMirrored(bool newValue)
        {
            m_Data.SetMirrored(newValue);
            Refresh();
        }

        //
        // GetInteractive
        public bool GetInteractive()
        {
            return m_Data.GetInteractive();
        }

        //
        // SetInteractive
        public void SetInteractive(bool newValue)
        {
            m_Data.SetInteractive(newValue);
        }

        //
        // GetRangeMoveOnly
        public bool GetRangeMoveOnly()
        {
            return m_Data.GetRangeMoveOnly();
        }

        //
        // SetRangeMoveOnly
        public void SetRangeMoveOnly(bool newValue)
        {
            m_Data.SetRangeMoveOnly(newValue);
        }

        //
        // GetAbsoluteTime
        public bool GetAbsoluteTime()
        {
            return m_Data.GetAbsoluteTime();
        }

        //
        // SetAbsoluteTime
        public void SetAbsoluteTime(bool newValue)
        {
            // The absolute-time flag picks between the two time format lists, so the list is
            // chosen again before refreshing.
            m_Data.SetAbsoluteTime(newValue);
            SetFormatList();
            Refresh();
        }

        //
        // GetModulo360Degrees
        public bool GetModulo360Degrees()
        {
            return m_Data.GetModulo360Degrees();
        }

        //
        // SetModulo360Degrees
        public void SetModulo360Degrees(bool newValue)
        {
            m_Data.SetModulo360Degrees(newValue);
            Refresh();
        }


        // follow mode

        //
        // GetFollowMode
        public bool GetFollowMode()
        {
            return m_Data.GetFollowMode();
        }

        //
        // SetFollowMode
        public void SetFollowMode(bool newValue)
        {
            // Turning follow mode on runs a follow step at once, so the current range moves to the
            // data maximum before the refresh.
            m_Data.SetFollowMode(newValue);
            if (newValue)
            {
                HandleFollowMode();
            }
            Refresh();
        }

        //
        // GetAutoFollowMode
        public bool GetAutoFollowMode()
        {
            return m_Data.GetAutoFollowMode();
        }

        //
        // SetAutoFollowMode
        public void SetAutoFollowMode(bool newValue)
        {
            // Only stored. It takes effect the next time HandleFollowMode detects the current
            // range leaving the data range.
            m_Data.SetAutoFollowMode(newValue);
        }

        //
        // GetFollowModeButton
        public bool GetFollowModeButton()
        {
            return m_Data.GetFollowModeButton();
        }

        //
        // SetFollowModeButton
        public void SetFollowModeButton(bool visible)
        {
            m_Data.SetFollowModeButton(visible);
            Refresh();
        }

        //
        // GetDataRangeEnabled
        public bool GetDataRangeEnabled()
        {
            return m_Data.GetDataRangeEnabled();
        }

        //
        // SetDataRangeEnabled
        public void SetDataRangeEnabled(bool newValue)
        {
            m_Data.SetDataRangeEnabled(newValue);
        }

        //
        // GetXYScaleEnabled
        public bool GetXYScaleEnabled()
        {
            return m_Data.GetXYScaleEnabled();
        }

        //
        // SetXYScaleEnabled
        public void SetXYScaleEnabled(bool newValue)
        {
            // Only y scales keep this flag. Calls on x scales change nothing.
            if (GetScClass() == eClass.yScale)
            {
                m_Data.SetXYScaleEnabled(newValue);
            }
        }

        //
        // GetMainGrid
        public double GetMainGrid()
        {
            return m_Data.GetMainGrid();
        }

        //
        // SetMainGrid
        public void SetMainGrid(double grid)
        {
            m_Data.SetMainGrid(grid);
            Refresh();
        }

        //
        // GetSecGrid
        public int GetSecGrid()
        {
            return m_Data.GetSecGrid();
        }

        //
        // SetSecGrid
        public void SetSecGrid(int grid)
        {
            m_Data.SetSecGrid(grid);
            Refresh();
        }

        //
        // GetDivGrid
        public int GetDivGrid()
        {
            return m_Data.GetDivGrid();
        }

        //
        // SetDivGrid
        public void SetDivGrid(int grid)
        {
            m_Data.SetDivGrid(grid);
            Refresh();
        }

        //
        // GetGridTextFormat
        public string GetGridTextFormat()
        {
            return m_Data.GetGridTextFormat();
        }

        //
        // SetGridTextFormat
        public void SetGridTextFormat(string format)
        {
            m_Data.SetGridTextFormat(format);
            Refresh();
        }

        //
        // GetToolTipFormat
        public string GetToolTipFormat()
        {
            return m_Data.GetToolTipFormat();
        }

        //
        // SetToolTipFormat
        public void SetToolTipFormat(string format)
        {
            m_Data.SetToolTipFormat(format);
            Refresh();
        }

        //
        // GetEdgeTextFormat
        public string GetEdgeTextFormat()
        {
            return m_Data.GetEdgeTextFormat();
        }

        //
        // SetEdgeTextFormat
        public void SetEdgeTextFormat(string format)
        {
            m_Data.SetEdgeTextFormat(format);
            Refresh();
        }

        //
        // GetText
        public string GetText()
        {
            return m_Data.GetText();
        }

        //
        // SetText
        public void SetText(string newValue)
        {
            m_Data.SetText(newValue);
            Refresh();
        }

        //
        // GetForeColor
        public Color GetForeColor()
        {
            return m_Data.GetForeColor();
        }

        //
        // SetForeColor
        public void SetForeColor(Color newValue)
        {
            m_Data.SetForeColor(newValue);
            Refresh();
        }

        //
        // GetMarginFactor
        public double GetMarginFactor(int index)
        {
            return m_Data.GetMarginFactor(index);
        }

        //
        // SetMarginFactor
        public void SetMarginFactor(enumMargins index, double factor)
        {
            m_Data.SetMarginFactor(index, factor);
            Refresh();
        }

        //
        // CalculatePoint
        public bool CalculatePoint(double value, ref CVariantValue<int> pX, ref CVariantValue<int> pY)
        {
            // Wraps CalcScalePoint and returns the pixel coordinates as separate x and y variants.
            Point point = new Point();
            CVariantValue<double> value_obj = new CVariantValue<double>(value);
            bool result = CalcScalePoint(value_obj, ref point);
            pX = new CVariantValue<int>(point.X);
            pY = new CVariantValue<int>(point.Y);
            return result;
        }

        //
        // CalculateValue
        public bool CalculateValue(int x, int y, ref CVariantValue<double> pValue)
        {
            // Wraps CalcScaleValue. The value is written even when the point lies outside the
            // region and the method returns false.
            Point point = new Point(x, y);
            CVariantValue<double> value_obj = new CVariantValue<double>(TypeCode.Empty);

            bool ret = CalcScaleValue(point, ref value_obj);
            pValue = value_obj;
            return ret;
        }

        //
        // FormatDataString
        public string FormatDataString(double vValue)
        {
            return String.Empty;
        }

        //
        // GetTextAlign
        public enumTextAlign GetTextAlign()
        {
            return m_Data.GetTextAlign();
        }

        //
        // SetTextAlign
        public void SetTextAlign(enumTextAlign newValue)
        {
            m_Data.SetTextAlign(newValue);
        }

        //
        // GetLegendDateVisible
        public bool GetLegendDateVisible()
        {
            return m_Data.GetLegendDateVisible();
        }

        //
        // SetLegendDateVisible
        public void SetLegendDateVisible(bool newValue)
        {
            m_Data.SetLegendDateVisible(newValue);
        }

        //
        // GetIndex
        public short GetIndex()
        {
            // The index is the instance id given to the constructor. SetIndex below does not
            // change it.
            return GetInstId();
        }

        //
        // SetIndex
        public void SetIndex(short index)
        {
            // Read-only
        }

        /// <summary>
        /// Four entries. InitBasicTable fills in the ranges of entry 3, which is built here with
        /// empty ranges.
        /// </summary>
        internal static s_BasicTableItem[] gXBasicTable = new s_BasicTableItem[] {
        new s_BasicTableItem(new CVariantValueRange(0.0, 100.0),
                                new CVariantValueRange(-200.0, 200.0),
                                10, 2, 2),
        new s_BasicTableItem(new CVariantValueRange(0.0, 3600.0),
                                new CVariantValueRange(0.0, 7200.0),
                                1, 2, 2),
        new s_BasicTableItem(new CVariantValueRange(0.0001, 100.0),
                                new CVariantValueRange(0.0001, 1000.0),
                                10, 2, 2),
        new s_BasicTableItem(new CVariantValueRange(),
                                new CVariantValueRange(),
                                3600, 2, 2)};

        /// <summary>
        /// Holds the same values as gXBasicTable. InitBasicTable does not fill in entry 3 here, so
        /// it keeps empty ranges.
        /// </summary>
        internal static s_BasicTableItem[] gYBasicTable = new s_BasicTableItem[] {
        new s_BasicTableItem(new CVariantValueRange(0.0, 100.0),
                                new CVariantValueRange(-200.0, 200.0),
                                10, 2, 2),
        new s_BasicTableItem(new CVariantValueRange(0.0, 3600.0),
                                new CVariantValueRange(0.0, 7200.0),
                                1, 2, 2),
        new s_BasicTableItem(new CVariantValueRange(0.0001, 100.0),
                                new CVariantValueRange(0.0001, 1000.0),
                                10, 2, 2),
        new s_BasicTableItem(new CVariantValueRange(),
                                new CVariantValueRange(),
                                3600, 2, 2)};

        /// <summary>
        /// Indexed by the integer value of enumScaleTypes in SetTypeScale and InitAuxLines, so
        /// every type passed there needs a matching entry among these four.
        /// </summary>
        internal static s_AuxLineTableItem[] AuxLineTable = new s_AuxLineTableItem[] {
        new s_AuxLineTableItem( 1.0 , 10.0 ),
        new s_AuxLineTableItem( 3600.0 , 10.0 ),
        new s_AuxLineTableItem( 1.0 , 10.0 ),
        new s_AuxLineTableItem( 1.0/(3600.0*24.0) , 3600.0 ) };

        /// <summary>
        /// Values returned by GetScClass. The XY flags apply only to yScale, and SetBinary ignores
        /// xScale.
        /// </summary>
        internal enum eClass : int
        {
            yScale = 0,
            xScale = 1
        }
    }
}
