/*
 * Stores a sampled curve as three parallel value arrays, X, Y and an integer state per point, and
 * supports adding, reading, interpolating, calibrating and range queries over them. The X array
 * can be borrowed from another CCurveArray. m_pXSingle tracks this, and Delete then drops the
 * reference without clearing the borrowed contents. Most operations make the same call on X, Y and
 * usually S so the arrays stay aligned, and GetSyncCount gives the number of points present in all
 * of them. A Create overload must run before point access, because m_pXValues starts as null.
 * Visible index segments, envelopes and averaged reductions of another curve are built on these
 * primitives, and curve and display time zones are kept as separate clones.
 */
using System;
using LANTAVIA.Libraries.Core.Generic;


namespace LANTAVIA.Libraries.TrendLib
{
    public class CCurveArray
    {
        /// <summary>
        /// Owner of the X array when X is shared. It is another curve when X is borrowed via Create
        /// or SetSharedX, this curve itself when SetSharedX marks it as its own source, and null
        /// when X is private. IsSharedX only tests for non-null.
        /// </summary>
        private CCurveArray m_pXSingle;
        /// <summary>
        /// Time zone the X values are recorded in. SetTimeZoneValue builds CTimeZoneValue from it,
        /// and ReCalcTimeZoneValues uses it as the source zone when not converting from the scale.
        /// </summary>
        private TimeZoneInfo m_CurveTimeZoneInfo;
        /// <summary>
        /// Time zone used for display. Its setter stores a Clone of the argument and its getter
        /// returns a Clone, never the field itself.
        /// </summary>
        private TimeZoneInfo m_DisplayTimeZoneInfo;
        /// <summary>
        /// Stays null unless SetTimeZoneValue(true) has been called. While it is null,
        /// GetTimeZoneChange reports no change.
        /// </summary>
        private CTimeZoneValue m_TimeZoneValue;

        /// <summary>
        /// Null until a Create overload runs and again after Delete. It may reference another
        /// curve's array, so any call on it also acts on that curve's X values.
        /// </summary>
        protected CDblValueArray m_pXValues;
        /// <summary>
        /// Start/end index pairs of the visible X segments, rebuilt by SetCurXRange or
        /// SetFullXRange and read by both GetCurXValueRange overloads.
        /// </summary>
        private CCurveSegments m_XSegments = new CCurveSegments();
        protected CDblValueArray m_YValues = new CDblValueArray();
        /// <summary>
        /// May stay empty for data without states. In that case AddValue and AddArray skip it and
        /// GetSyncCount ignores it.
        /// </summary>
        protected CInt32ValueArray m_SValues = new CInt32ValueArray();

        public CCurveArray()
        {
            // Both references null mark the curve as not yet created and without shared X.
            m_pXSingle = null;
            m_pXValues = null;

            // The display zone starts as the current system zone, named with the name it reports
            // for the current moment.
            m_DisplayTimeZoneInfo = new TimeZoneInfo();
            m_DisplayTimeZoneInfo = TimeZoneInfo.CurrentTimeZone; 
            m_DisplayTimeZoneInfo.Name = m_DisplayTimeZoneInfo.GetTimeZoneName(DateTime.Now);
  
            // don't affect DisplayTimeZone !!
            m_CurveTimeZoneInfo = m_DisplayTimeZoneInfo.Clone();

            m_TimeZoneValue = null;
        }

        /// <summary>
        /// Only empties the value arrays via Delete; a borrowed X array keeps its contents.
        /// </summary>
        public void Dispose()
        {
            Delete();
        }
    

        /// <summary>
        /// Returns a new empty double array whatever the arguments are. The caller sizes it
        /// afterwards through CDblValueArray.Create.
        /// </summary>
        private CDblValueArray Create(TypeCode type, TimeZoneInfo tzi)
        {
            return new CDblValueArray();
        }

        /// <summary>
        /// Unlocks X, Y and S before the envelope and visible builders write by index with
        /// SetValue. Does nothing before Create, while X is null.
        /// </summary>
        private void UnLock()
        {
            if (m_pXValues == null)
            {
                return;
            } 
            m_pXValues.UnLock();
            m_YValues.UnLock();
            m_SValues.UnLock();
        }

        /// <summary>
        /// Relocks X and Y to count entries once the builders have filled them. Does nothing while
        /// X is null.
        /// </summary>
        private void Lock(int count)
        {
            if (m_pXValues == null)
            {
                return;
            }
            m_pXValues.Lock(count);
            m_YValues.Lock(count);
        }

        public CCurveSegments GetXSegments()
        {
            return m_XSegments; 
        }

        public CTimeZoneValue GetTimeZoneValue()
        {
            return m_TimeZoneValue; 
        }

        /// <summary>
        /// With true, a new CTimeZoneValue is built from the curve zone as it is at the time of
        /// this call. With false, time-zone values are switched off.
        /// </summary>
        public void SetTimeZoneValue(bool value)
        {
            if (value)
            {                         
                m_TimeZoneValue = new CTimeZoneValue(m_CurveTimeZoneInfo);
            }
            else
            {
                m_TimeZoneValue = null;
            }
        }

        /// <summary>
        /// Returns a clone, so changing the result does not replace the stored curve zone.
        /// </summary>
        public TimeZoneInfo GetCurveTimeZoneInfo()
        {
            return m_CurveTimeZoneInfo.Clone();
        }

        public void SetCurveTimeZoneInfo(TimeZoneInfo timeZoneInfo, string newName)
        {
            m_CurveTimeZoneInfo = timeZoneInfo.Clone();
        }

        public TimeZoneInfo  GetDisplayTimeZoneInfo()
        {
            return m_DisplayTimeZoneInfo.Clone();
        }

        /// <summary>
        /// Stores a clone of the argument rather than the caller's object.
        /// </summary>
        public void SetDisplayTimeZoneInfo(TimeZoneInfo timeZoneInfo)
        {
            m_DisplayTimeZoneInfo = timeZoneInfo.Clone();
        }

        public string GetTimeZoneName()
        {
            return m_CurveTimeZoneInfo.Name;
        }

        /// <summary>
        /// Looks the zone up by name. On success the found zone replaces the curve zone and is
        /// given the requested name. On failure the curve zone is kept and false is returned.
        /// </summary>
        public bool SetTimeZoneName(string timeZoneValue)
        {
            bool bResult = false;
            TimeZoneInfo timeZoneInfo = new TimeZoneInfo();
            if (TimeZoneInfo.GetTimeZoneInfoFromName(timeZoneValue, ref timeZoneInfo))
            {
                m_CurveTimeZoneInfo = timeZoneInfo;
                m_CurveTimeZoneInfo.Name = timeZoneValue;
                bResult = true;
            }
            return bResult;
        }

        /// <summary>
        /// True only while time-zone values are enabled and the display and curve zones differ by
        /// Name; other zone fields are not compared.
        /// </summary>
        public bool GetTimeZoneChange()
        {

        if (m_TimeZoneValue == null) 
        {
          return false;
        }
        return m_DisplayTimeZoneInfo.Name != m_CurveTimeZoneInfo.Name;
        }

        /// <summary>
        /// Converts the X values into timeZoneInfo. They are treated as being in the display zone
        /// when bFromScale is set and in the curve zone otherwise. X must already exist, and with
        /// shared X the owner's values are converted too. The result is always true.
        /// </summary>
        public bool ReCalcTimeZoneValues(TimeZoneInfo timeZoneInfo, bool bFromScale)
        {
        if (bFromScale) 
        {
            m_pXValues.ReCalcTimeZoneValues(m_DisplayTimeZoneInfo, timeZoneInfo);
        }
        else 
        {
            m_pXValues.ReCalcTimeZoneValues(m_CurveTimeZoneInfo, timeZoneInfo);
        }
        return true;
        }

      
        public bool IsSharedX()
        { 
            return m_pXSingle != null;          
        }

        /// <summary>
        /// Creates without a shared source; see the four-argument overload.
        /// </summary>
        public bool Create(int count, int grow, TypeCode xType)
        {
          CCurveArray pCurveArray = null;
          return Create(count, grow, xType, ref pCurveArray);
        }

        /// <summary>
        /// Given a source curve, borrows its X array and records that curve as owner. Without one,
        /// an existing X array is kept if its type matches xType; otherwise everything is deleted
        /// and a new X array is made. X, Y and S are then created with count and grow, and the
        /// result is true only if all three succeed. With a borrowed array this Create call also
        /// acts on the owner's X.
        /// </summary>
        public bool Create(int count, int grow, TypeCode xType, ref CCurveArray pCurveArray)
        {
          if (pCurveArray != null) 
          {
            m_pXSingle = pCurveArray;
            m_pXValues = pCurveArray.m_pXValues;
          }
          else 
          {
            if (m_pXValues != null && m_pXValues.GetTypeValueArray() != xType) 
            {
              Delete();
            }
            if (m_pXValues == null) 
            {
              m_pXValues = this.Create(xType, m_CurveTimeZoneInfo);
            }
          }
          if (m_pXValues == null) 
          {
            return false;
          }
          bool bResult;
          bResult =  m_pXValues.Create(count, grow, TypeCode.Double);
          bResult &= m_YValues.Create(count, grow, TypeCode.Double);
          bResult &= m_SValues.Create(count, grow, TypeCode.Int16);
          return bResult;
        }

        /// <summary>
        /// Same as the four-argument Create with grow 0 and no shared source.
        /// </summary>
        public bool Create(int count, TypeCode xType)
        {
          CCurveArray pCurveArray = null;
          return Create(count, 0, xType, ref pCurveArray);
        }

        /// <summary>
        /// Grows X, Y and S by count and returns true only if all three succeed. X must exist, and
        /// with shared X the owner's array grows as well.
        /// </summary>
        public bool Increase(int count)
        {
            bool bResult;
            bResult = m_pXValues.Increase(count);
            bResult &= m_YValues.Increase(count);
            bResult &= m_SValues.Increase(count);
            return bResult;
            }


        /// <summary>
        /// Clears Y and S, and clears X only while no sharing link is set. It then drops the X
        /// reference and the link, so a Create is needed before further point access. Y and S
        /// objects remain, only emptied.
        /// </summary>
        public void Delete()
        {
            if (m_pXValues != null && !IsSharedX())
            {
                m_pXValues.Clear();
            }                
            if (m_YValues != null)
            {
                m_YValues.Clear();
            }
            if (m_SValues != null)
            {
                m_SValues.Clear();
            }
          if (IsSharedX()) 
          {
            // only Reset pointer nut free memory !
            m_pXSingle = null;
          }
          m_pXValues = null;
        }

        /// <summary>
        /// Empties all three arrays but keeps the X reference and sharing link. With shared X this
        /// call also acts on the owner's X array.
        /// </summary>
        public void Clear()
        {
            if (m_pXValues != null)
            {
                m_pXValues.Clear();
            }
            if (m_YValues != null)
            {
                m_YValues.Clear();
            }
            if (m_SValues != null)
            {
                m_SValues.Clear();
            }
        } 

        /// <summary>
        /// Appends X, then Y only if X succeeded, and returns the first error. The state is
        /// appended only when S already holds entries, which keeps S empty for stateless data.
        /// GetSyncCount takes the minimum of the counts, so a partial append is not counted as a
        /// point.
        /// </summary>
        public CValueArrayEnum.eVaError AddValue(CVariantValue<double> xValue, CVariantValue<double> yValue, CVariantValue<int> state)
        {
            CValueArrayEnum.eVaError result = m_pXValues.AddValue(xValue, true);
            if (result == CValueArrayEnum.eVaError.vaNoError)
            {
                result = m_YValues.AddValue(yValue, false);
            }
            if (m_SValues.GetCount() > 0 && result == CValueArrayEnum.eVaError.vaNoError)
            { // if old data structure don't add
              CVariantValue<int> sValue = new CVariantValue<int>(state);
              result = m_SValues.AddValue(sValue, false);
            }
            return result;
        }

        /// <summary>
        /// Splits the point into its X, Y and state parts for the three-argument AddValue.
        /// </summary>
        public CValueArrayEnum.eVaError AddValue(CCurveValue point)
        {
            return AddValue(point.GetX, point.GetY, point.GetState);
        }

        // the following two methods might be e.g. used for add a simulation point to the scope
        public CValueArrayEnum.eVaError SetValue(int pos, CVariantValue<double> xValue, CVariantValue<double> yValue, CVariantValue<int> state)
        {
            // Overwrites position pos in X, then in Y from a clone of yValue, then in S from a
            // clone of state unless state is empty. Each step runs only if the previous one
            // succeeded, and the first error is returned.
            CValueArrayEnum.eVaError result = m_pXValues.SetValue(pos, xValue, true);
            if (result == CValueArrayEnum.eVaError.vaNoError)
            {
                CVariantValue<double> yValueClone = new CVariantValue<double>(TypeCode.Double);
                yValueClone = yValue.Clone();
                result = m_YValues.SetValue(pos, yValueClone, false);                
            }
            if (result == CValueArrayEnum.eVaError.vaNoError && !state.IsEmpty)
            { 
                CVariantValue<int> sValue = new CVariantValue<int>(TypeCode.Int32);
                sValue = state.Clone();
                result = m_SValues.SetValue(pos, sValue, false);
            }
            return result;
        }

        public CValueArrayEnum.eVaError SetValue(int pos, CCurveValue point)
        {
            return SetValue(pos, point.GetX, point.GetY, point.GetState);
        }

        /// <summary>
        /// Reads X then Y at pos and returns the first error. The state is read only when pos lies
        /// within S, so for stateless data state keeps what the caller passed in. The state read's
        /// error code is not part of the result.
        /// </summary>
        public CValueArrayEnum.eVaError GetValue(int pos, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
        {
            CValueArrayEnum.eVaError result = m_pXValues.GetValue(pos, ref xValue);
            if (result == CValueArrayEnum.eVaError.vaNoError)
            {
                result = m_YValues.GetValue(pos, ref yValue);
            }
            if (result == CValueArrayEnum.eVaError.vaNoError && pos < m_SValues.GetCount())
            {
                // if old data structure don't add
                m_SValues.GetValue(pos, ref state);
            }
             return result;
        }

        //avoids always to return xValue and yValue no longer needed, done to avoid garbage collection problems
        public CValueArrayEnum.eVaError GetStateValue(int pos, ref CVariantValue<int> state)
        {
            // Any position at or beyond the S count, which means every position when S is empty,
            // gives vaOutOfRange and leaves state untouched. Otherwise state is preset to -1 and
            // then read from S.
            CValueArrayEnum.eVaError result = CValueArrayEnum.eVaError.vaNoError;
            if (pos < m_SValues.GetCount())
            {   
                state.SetValue(-1);
                result = m_SValues.GetValue(pos, ref state);
            }
            else
            {
                result = CValueArrayEnum.eVaError.vaOutOfRange;
            }
            return result;
        }

        /// <summary>
        /// Reads into fresh double and Int32 variants and wraps them in a new CCurveValue, which
        /// replaces point even when the read failed.
        /// </summary>
        public CValueArrayEnum.eVaError GetValue(int pos, ref CCurveValue point)
        {
            CVariantValue<double> xValue = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<double> yValue = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<int> state = new CVariantValue<int>(TypeCode.Int32);
            CValueArrayEnum.eVaError result = GetValue(pos, ref xValue, ref yValue, ref state);
            point = new CCurveValue(xValue, yValue, state);
            return result;
        }
        public int GetNearestValue(CVariantValue<double> value, ref CVariantValue<double> xValue, ref CVariantValue<double> yValue, ref CVariantValue<int> state)
        {
            int pos = -1;
            if (pos > 1)
            {
                CVariantValue<double> distance1Value = new CVariantValue<double>(TypeCode.Double);
                CVariantValue<double> distance2Value = new CVariantValue<double>(TypeCode.Double);
                GetValue(pos - 1, ref distance1Value, ref yValue, ref state);
                GetValue(pos, ref distance2Value, ref yValue, ref state);

                int convertValue = 0;
                xValue.GetConvertValue(ref convertValue);
                byte  distance1 = (byte)convertValue;
                distance1Value.GetConvertValue(ref convertValue);
                byte distance2 = (byte)convertValue;
                distance2Value.GetConvertValue(ref convertValue);
                byte  valueByte = (byte)convertValue;
                if (Math.Abs(distance1 - distance2) < Math.Abs(valueByte - distance1))
                {
                    pos--;
                }
                GetValue(pos, ref xValue, ref yValue, ref state);
            }
            return pos;
        }
        /// <summary>
        /// Interpolates without a known segment start, so the three-argument overload locates it.
        /// </summary>
        public bool GetInterpolateYValue(CVariantValue<double> xValue, ref CVariantValue<double> yValue)
        {
        return GetInterpolateYValue(xValue, ref yValue, -1);
        }

        /// <summary>
        /// Linear interpolation of Y at xValue between points pos and pos+1. With pos -1, the
        /// segment start is found as the first X at or above xValue, stepped back by one unless it
        /// is index 0. An exact match on either end returns that end's Y directly.
        /// </summary>
        public bool GetInterpolateYValue(CVariantValue<double> xValue, ref CVariantValue<double> yValue, int pos) 
        {
          if (pos == -1) 
          {
            pos = m_pXValues.FindGreaterEqual(0, xValue);
            if (pos > 0)
            {
              pos--;  // the segment starts at the point before
            }
          }
          CVariantValue<double> x1Value = new CVariantValue<double>(TypeCode.Double);
          CVariantValue<double> x2Value = new CVariantValue<double>(TypeCode.Double);
          CVariantValue<double> y1Value = new CVariantValue<double>(TypeCode.Double);
          CVariantValue<double> y2Value = new CVariantValue<double>(TypeCode.Double);
          CVariantValue<int> stateValue = new CVariantValue<int>(TypeCode.Int32);
          GetValue(pos, ref x1Value, ref y1Value, ref stateValue);
          if (xValue == x1Value) 
          {
            yValue = y1Value;
            return true;
          }
          GetValue(pos + 1, ref x2Value, ref y2Value, ref stateValue);
          if (xValue == x2Value) 
          {
            yValue = y2Value;
            return true;
          }
          // yValue is left as passed in and true is still returned.
          if (x1Value == x2Value)
          {
            /* avoid divide by 0 */
            return true;
          }
          double xValueNTR = 0;
          xValue.GetValue(ref xValueNTR);
          double x1ValueNTR = 0;
          x1Value.GetValue(ref x1ValueNTR);
          double x2ValueNTR = 0;
          x2Value.GetValue(ref x2ValueNTR);
          double y1ValueNTR = 0;
          y1Value.GetValue(ref y1ValueNTR);
          double y2ValueNTR = 0;
          y2Value.GetValue(ref y2ValueNTR);
          // Example: points (2,10) and (4,20) with x 3 give m = (20-10)/(4-2) = 5 and b = 10-5*2 =
          // 0, so y = 5*3+0 = 15.
          double m = (y2ValueNTR - y1ValueNTR) / (x2ValueNTR - x1ValueNTR);
          double b = y1ValueNTR - m * x1ValueNTR;
          yValue.SetValue((m * xValueNTR + b));
          return true;
        }

        /// <summary>
        /// Appends with adjCalib false.
        /// </summary>
        public CValueArrayEnum.eVaError AddArray(CCurveArray array, int pos, int count)
        {
            return AddArray(array, pos, count, false);
        }

        /// <summary>
        /// Copies count points starting at pos from another curve into X, Y and, when this curve
        /// already holds states, S. The value-array AddArray calls return how many entries they
        /// copied, and any shortfall is reported as vaOutOfRange. Y is copied only if X took all
        /// count points. A count of zero or less returns success without copying.
        /// </summary>
        public CValueArrayEnum.eVaError AddArray(CCurveArray array, int pos, int count, bool adjCalib)
        {
            if (count <= 0) 
            {
              return CValueArrayEnum.eVaError.vaNoError;
            }
            int result;
            result = m_pXValues.AddArray(array.m_pXValues, pos, count, adjCalib);
            if (result == count) 
            {
              result = m_YValues.AddArray(array.m_YValues, pos, count, adjCalib);
            }
            if (m_SValues.GetCount() > 0 & result == count) 
            {
              result = m_SValues.AddArray(array.m_SValues, pos, count);
            }
            if (result != count)
            {
                return CValueArrayEnum.eVaError.vaOutOfRange;
            }
            return CValueArrayEnum.eVaError.vaNoError;
          }

        /// <summary>
        /// Reverses the same span in X, Y and S so the points stay paired.
        /// </summary>
        public void MakeReverse(int pos, int count)
        {
            m_pXValues.MakeReverse(pos, count);
            m_YValues.MakeReverse(pos, count);
            m_SValues.MakeReverse(pos, count);
        }

        /// <summary>
        /// Makes this curve use array's X values. Passing this curve marks it as its own shared
        /// source and clears its data. If array's X has a smaller GetSize than this curve's,
        /// nothing is borrowed and this curve is marked as its own source. Otherwise this curve is
        /// cleared, takes array's X array with array as owner, and passes the new X to Adjust on Y
        /// and S.
        /// </summary>
        public void SetSharedX(ref CCurveArray array)
        {            
            if (this == array) 
            {
              m_pXSingle = this;
              Clear();
              return;
            }
            int count = m_pXValues.GetSize();
            int arrayCount = array.m_pXValues.GetSize();
            if (arrayCount < count)
            { // if not enough values
              m_pXSingle = this;
              return;
            }
            Clear();
            m_pXValues = null;
            m_pXValues = array.m_pXValues;
            m_pXSingle = array;
            m_YValues.Adjust(m_pXValues);
            m_SValues.Adjust(m_pXValues);
        }

        /// <summary>
        /// Drops the sharing link. If this curve was its own source, its X array stays in place.
        /// Otherwise it gets a fresh X array, which is adjusted to Y before all data is cleared.
        /// Clear runs after the swap, so the borrowed array is not cleared.
        /// </summary>
        public void FreeSharedX()
        {
            bool own = m_pXSingle == this;
            m_pXSingle = null;
            if (own)
            {
                return;
            }
            TypeCode type = m_pXValues.GetTypeValueArray();
            m_pXValues = Create(type, m_CurveTimeZoneInfo);
            m_pXValues.Adjust(m_YValues);
            Clear();
        }


        /// <summary>
        /// Sets the X and Y offsets. S has no calibration, and with shared X the offset applies to
        /// the owner's X too.
        /// </summary>
        public void SetOffset(CVariantValue<double> xValue, CVariantValue<double> yValue)
        {
            m_pXValues.SetOffset(xValue);
            m_YValues.SetOffset(yValue);
        }

        /// <summary>
        /// Sets the X and Y gains; as with SetOffset, S is untouched.
        /// </summary>
        public void SetGain(CVariantValue<double> xValue, CVariantValue<double> yValue)
        {
            m_pXValues.SetGain(xValue);
            m_YValues.SetGain(yValue);
        }

        // no GetOffset and no GetGain

        public void ResetCalibrate()
        {
            // X may not exist yet. Y always exists, because it is created with the object and
            // Delete never nulls it.
            if (m_pXValues != null)
            {
                m_pXValues.ResetCalibrate();
            }
            m_YValues.ResetCalibrate();
        }

        public void Move(CVariantValue<double> xValue, CVariantValue<double> yValue)
        {
            Move(xValue, yValue, false);
        }

        /// <summary>
        /// Does nothing while no synced point exists. Otherwise it shifts X by xValue and Y by
        /// yValue, passing persist to both; the last flag is true for X and false for Y.
        /// </summary>
        public void Move(CVariantValue<double> xValue, CVariantValue<double> yValue, bool persist)
        {
            if (GetSyncCount() == 0)
            {
                return;
            }
            m_pXValues.Move(xValue, persist, true);
            m_YValues.Move(yValue, persist, false);
        }

        /// <summary>
        /// Hysteresis is attached to the Y values only.
        /// </summary>
        public void SetYHisterese(ref CVariantValueHisterese pHisterese)
        {
            m_YValues.SetHisterese(ref pHisterese);
        }

        public void DeleteHisterese()
        {
            m_YValues.DeleteHisterese();
        }

        // gets
        public CValueArray<double> GetXValues()
        {
            // May be null before Create and may belong to another curve when X is shared.
            return m_pXValues;
        }

        public CValueArray<double> GetYValues()
        {
            return m_YValues;
        }

        public CValueArray<int> GetSValues()
        {
            return m_SValues;
        }
        // calculate curve segments

        public int CalcXSegments(CVariantValueRange xRange, ref CCurveSegments xSegments)
        {
            // Splits the synced points into index segments that lie within [xMin, xMax]. Two inner
            // loops alternate. One searches forward for X above xMin, the other from the next
            // point for X below xMax. Each FindOutside call ends the segment and sets outside,
            // which decides when the loops hand over. A segment start is recorded one index before
            // the entry point, so the line from the point just outside the range is kept.
            xSegments.Clear();
            CVariantValue<double> xMin = xRange.GetMin();
            CVariantValue<double> xMax = xRange.GetMax();


            // Last synced index. For an empty curve it is -1, and the loops do not run.
            int count = GetSyncCount() - 1;
            int pos = 0;
            while (pos != -1 && pos <= count)
            {  // horizontal segments
                bool outside = false;
                while (pos != -1 && pos <= count)
                {
                    pos = m_pXValues.FindGreater(pos, xMin);
                    if (pos == -1)
                    {
                        break;
                    }
                    // Example: a first X above xMin at index 5 records start 4; at index 0 the Max
                    // clamp records 0.
                    xSegments.AddPos(Math.Min(Math.Max(0, (pos - 1)), count));
                    pos = m_pXValues.FindOutside(pos, xMin, xMax, ref outside);
                    if (pos == -1)
                    {
                        break;
                    }
                    xSegments.AddPos(Math.Min(pos, count));
                    if (!outside)
                    {
                        break;
                    }
                }

                while (pos != -1 && pos <= count)
                {
                    pos = m_pXValues.FindLess(pos + 1, xMax);
                    if (pos == -1)
                    {
                        break;
                    }
                    xSegments.AddPos(Math.Min((pos - 1), count));
                    pos = m_pXValues.FindOutside(pos, xMin, xMax, ref outside);
                    if (pos == -1)
                    {
                        break;
                    }
                    xSegments.AddPos(Math.Min(pos, count));
                    if (outside)
                    {
                        break;
                    }
                }
            }

            // if not outside End
            if (!xSegments.IsClosed())
            {
                // The open segment is closed at count, the last synced index, so it runs to the
                // end of the curve.
                xSegments.AddPos(count);
            }
            return xSegments.GetCount();
        }

        // AxisLin only for backward compatibility
        public void SetFullXRange()
        {
            // One segment covering every synced point, from 0 to GetSyncCount()-1.
            m_XSegments.Clear();
            m_XSegments.AddPos(0, GetSyncCount() - 1);
        }

        /// <summary>
        /// Rebuilds the stored segments from an X range, and GetCurXValueRange reads them back.
        /// </summary>
        public void SetCurXRange(CVariantValueRange xRange)
        {
            CalcXSegments(xRange, ref m_XSegments);
        }

        /// <summary>
        /// Gives the index bounds of segment zone. It returns zone+1 for the next call, or -1 once
        /// zone is past the last segment, so callers can loop from 0 until -1. Example: with 2
        /// segments, zone 0 returns 1, zone 1 returns 2 and zone 2 returns -1.
        /// </summary>
        public int GetCurXValueRange(int zone, ref int first, ref int last)
        {
            if (zone >= m_XSegments.GetCount())
            {
                return -1;
            }
            first = m_XSegments.GetLower(zone);
            last = m_XSegments.GetUpper(zone);
            return ++zone;
        }

        /// <summary>
        /// Spans from the first segment's lower bound to the last segment's upper bound. It returns
        /// the segment count minus one, or -1 when there are no segments.
        /// </summary>
        public int GetCurXValueRange(ref int first, ref int last)
        {
            if (m_XSegments.GetCount() == 0) 
            {
              return -1;
            }
            int zone = m_XSegments.GetCount() - 1; // return zones size 
            first = m_XSegments.GetLower(0);
            last = m_XSegments.GetUpper(zone);
            return zone;
        }

        // with Values !
        public bool GetXRange(ref CVariantValueRange xRange)
        {
            // returns empty range for old implemantion for shared xValues !!
        if (m_pXValues.GetCount() <= 0)
        {
            return false;
        }
        // The minimum always comes from the whole X array. With shared X, the maximum is the X at
        // the last index this curve has Y for, because the borrowed array's count is not tied to
        // this curve's points. With its own X, the maximum is GetMaxValue. Example: shared X with
        // 100 entries and 40 Y values uses X[39] as maximum.
        CVariantValue<double> value = new CVariantValue<double>(TypeCode.Double);
        m_pXValues.GetMinValue(ref value);
        xRange.SetMin(value);
        if (IsSharedX()) 
        { // not a good style
          if (m_YValues.GetCount() <= 0) 
          {
            return false;
          }
          value = m_pXValues.GetValue(m_YValues.GetCount() - 1);
        }
        else 
        {
          m_pXValues.GetMaxValue(ref value);
        }
        xRange.SetMax(value);
        return m_pXValues.GetCount() > 0;
        }

        /// <summary>
        /// Fills min and max from Y. The result reports whether X holds entries, not Y, and X must
        /// exist.
        /// </summary>
        public bool GetYRange(ref CVariantValueRange yRange)
        {
            CVariantValue<double> value = new CVariantValue<double>(TypeCode.Double);
            m_YValues.GetMinValue(ref value);
            yRange.SetMin(value);
            m_YValues.GetMaxValue(ref value);
            yRange.SetMax(value);
            return m_pXValues.GetCount() > 0;
        }

        /// <summary>
        /// Both getters always run, and the result is true only if both report success.
        /// </summary>
        public bool GetXYRange(ref CVariantValueRange xRange, ref CVariantValueRange yRange)
        {
            // returns empty range for old implemantion for shared xValues.
            bool bResult = GetXRange(ref xRange);
            bResult &= GetYRange(ref yRange);
            return bResult;
        }

        /// <summary>
        /// Cycle state is read from Y only; false before Create.
        /// </summary>
        public bool IsCycle()
        {
            if (m_pXValues == null) 
            {
                   return false;
            }
            return m_YValues.IsCycle();
        }

        /// <summary>
        /// Starts cyclic mode on X, Y and S together; a no-op before Create.
        /// </summary>
        public void StartCycle()
        {
            if (m_pXValues == null) 
            {
              return;
            }
            m_pXValues.StartCycle();
            m_YValues.StartCycle();
            m_SValues.StartCycle();
        }

        /// <summary>
        /// Stops cyclic mode on all three arrays; the flag is true for X and false for Y and S.
        /// </summary>
        public void StopCycle()
        {
            if (m_pXValues == null) 
            {
              return;
            }
            m_pXValues.StopCycle(true);
            m_YValues.StopCycle(false);
            m_SValues.StopCycle(false);
        }

        /// <summary>
        /// The bound is read from Y; 0 before Create.
        /// </summary>
        public int GetBound()
        {
            if (m_pXValues == null)
            {
                return 0;
            }
            return m_YValues.GetBound();
        }

        /// <summary>
        /// Sets the same bound on X, Y and S. Create must have run first, since X is used without a
        /// null check.
        /// </summary>
        public void SetBound(int bound)
        {
            m_pXValues.SetBound(bound);
            m_YValues.SetBound(bound);
            m_SValues.SetBound(bound);
        }

        /// <summary>
        /// GetSize of X, which with shared X is the owner's array; 0 before Create.
        /// </summary>
        public int GetSize()
        {
            if (m_pXValues == null)
            {
                return 0;  // keep bound
            }
            return m_pXValues.GetSize();
        }

        /// <summary>
        /// Empty means no point is present in all the arrays that count.
        /// </summary>
        public bool IsEmpty()
        {
            return GetSyncCount() == 0;
        }

        /// <summary>
        /// Example: X 10, Y 9 and S 0 give 9, while X 10, Y 9 and S 7 give 7.
        /// </summary>
        public int GetSyncCount()
        {
          if (m_pXValues == null) 
          {
            return 0;
          }
          int count = Math.Min(m_pXValues.GetCount(), m_YValues.GetCount()); // x and y may be not sync
          int stateCount = m_SValues.GetCount(); // support old data i.e. state may be not sync
          if (stateCount == 0) 
          {
            return count;
          }
          return Math.Min(count, stateCount);
        }

        /// <summary>
        /// Returns 0 when not cycling. When oldCyclePos is at or below both the X and Y cycle
        /// positions, or above both, the smaller of the two is used; otherwise the Y position is
        /// returned. Example: old 5, X 7, Y 9 gives 7; old 8, X 7, Y 9 gives 9.
        /// </summary>
        public int GetSyncCyclePos(int oldCyclePos)
        {
            // per definition:
            //	- > 0 full cycle
            //	- 0 just started
            // this value is used as pos by Scope displays
            if (!IsCycle())
            {
                return 0;
            }
            int cyclePos = oldCyclePos;
            int xCyclePos = m_pXValues.GetCyclePos();
            int yCyclePos = m_YValues.GetCyclePos();
            if (oldCyclePos <= xCyclePos && oldCyclePos <= yCyclePos || oldCyclePos > xCyclePos && oldCyclePos > yCyclePos)
            {
                cyclePos = Math.Min(xCyclePos, yCyclePos);
            }
            else if (oldCyclePos > xCyclePos)
            {
                cyclePos = yCyclePos;
            }
            else // not here
            {
                cyclePos = yCyclePos;
            }
            return cyclePos;
        }

        /// <summary>
        /// Replaces this curve with an outline of count source points from pos, grouped in buckets
        /// of size points. envelopeBound is the bucket count rounded up, and the result has
        /// envelopeBound*2+2 points. Slot 0 holds the first source point. Slots 1..envelopeBound
        /// run forward with each bucket's average X and the Y at FindMinMax's second index. Slot
        /// envelopeBound+1 holds the last source point. The slots above it run backward with the Y
        /// at the first index. Example: count 10 and size 4 give 3 buckets and 8 points.
        /// </summary>
        public int CreateEnvelope(CCurveArray curveArray, int pos, int count, int size)
        {
            if (count <= 0) 
            {
              return 0;
            }
            int envelopeBound = count / size;
            if ((count % size) != 0) 
            {
              envelopeBound++;
            }
            CValueArray<double> xValues = curveArray.GetXValues();
            CValueArray<double> yValues = curveArray.GetYValues();

        Clear();
        // for the end
        Create(envelopeBound * 2 + 2, xValues.GetTypeValueArray());
        UnLock();
        // for the calibration
        CVariantValue<double> value = new CVariantValue<double>(TypeCode.Double);
        value.SetValue(0);
        CVariantValue<int> stateValue = new CVariantValue<int>(TypeCode.Int32);
        stateValue.SetValue(0);

        // Every slot gets a zero value first, so the later writes by index, including the backward
        // ones, hit existing positions.
        for (int j = 0; j < (envelopeBound * 2 + 2); j++) 
        {
            SetValue(j, value, value, stateValue);
        }
        int first = pos;
        int last = pos + count;

        // State	only old state- maybe for cycle
        CVariantValue<int> state = new CVariantValue<int>(TypeCode.Int32);
        state.SetValue(0);
        int i = 0;
        int j1 = 1;
        // j2 starts at GetSize()-1, the top slot when X was sized to envelopeBound*2+2, so the
        // other extreme of each bucket fills the outline from the end backwards.
        int j2 = GetSize() - 1;
        while( j1 <= envelopeBound)
        {
            int index1 = 0;
            int index2 = 0;
            CVariantValue<double> xValue = xValues.GetAverage(first, size);
            CVariantValue<double> valueX = new CVariantValue<double>(xValue);
            yValues.FindMinMax(first, size, ref index1, ref index2);
            SetValue(j1, xValue, yValues.GetValue(index2), state);
            SetValue(j2, valueX, yValues.GetValue(index1), state);
            first += size;
            // The last bucket shrinks to the remaining points. In the example, the buckets take 4,
            // 4 and then 2 points, after which size becomes 0.
            size = Math.Min(size, (last - first));
            i++;
            j1++;
            j2--;
        }
        // first 
        CVariantValue<double> xFirst = new CVariantValue<double>(TypeCode.Double);
        CVariantValue<double> xLast = new CVariantValue<double>(TypeCode.Double);
        xValues.GetValue(pos, ref xFirst);
        SetValue(0, xFirst, yValues.GetValue(pos), state);

        // AxisLast
        xValues.GetValue(last - 1, ref xLast);
        // The last source point sits in the middle slot, between the forward and backward halves.
        SetValue(envelopeBound + 1, xLast, yValues.GetValue(last - 1), state);

        Lock(envelopeBound * 2 + 2);
        return GetSyncCount();
        }

        /// <summary>
        /// Copies the part of an envelope built by CreateEnvelope around the visible indices
        /// first..last. It takes a forward run from the first half plus its mirror run from the
        /// second half, where forward slot k pairs with slot N-k for N = GetSize(). The left edge
        /// is widened by one point where possible. Example: N 8, first 1 and last 2 give leftIndex
        /// 0, rightIndex 7, leftLastAdded 3, rightStarted 5 and size 4+3=7, copying indices 0..3
        /// and 5..7.
        /// </summary>
        public int CreateVisibleEnvelope(CCurveArray envelopeArray, int first, int last)
        {
            Clear();

            int leftIndex = first > 0 ? first - 1 : 0;
            int rightIndex = envelopeArray.GetSize() - 1 - leftIndex + 1 <= (envelopeArray.GetSize() - 1)
            ? envelopeArray.GetSize() - 1 - leftIndex + 1
                : envelopeArray.GetSize() - 1;

            int leftLastAdded = last > envelopeArray.GetSize() / 2 ? envelopeArray.GetSize() / 2 : last + 1;
            int rightStarted = last > envelopeArray.GetSize() / 2 ? envelopeArray.GetSize() / 2 + 1 : envelopeArray.GetSize() - leftLastAdded;

            int size = (leftLastAdded - leftIndex + 1) + (rightIndex - rightStarted + 1);

            Create(size, TypeCode.Double);
            UnLock();

            CVariantValue<double> xValue = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<double> yValue = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<int> stateValue = new CVariantValue<int>(TypeCode.Int32);
            stateValue.SetValue(0);

            int i = 0;

            for (int ii = leftIndex; ii <= leftLastAdded; ii++)
            {
                envelopeArray.GetXValues().GetValue(ii, ref xValue);
                envelopeArray.GetYValues().GetValue(ii, ref yValue);
                SetValue(i, xValue, yValue, stateValue);
                i++;
            }
            for (int ii = rightStarted; ii <= rightIndex; ii++)
            {
                envelopeArray.GetXValues().GetValue(ii, ref xValue);
                envelopeArray.GetYValues().GetValue(ii, ref yValue);
                SetValue(i, xValue, yValue, stateValue);
                i++;
            }
            Lock(size);
            return GetSyncCount();
        }


        /// <summary>
        /// Replaces this curve with a reduced copy of count source points from pos. It holds the
        /// first source point, then one point per bucket of size points with the average X and
        /// average Y, then the last source point. Example: count 10 and size 4 give buckets of 4, 4
        /// and 2 points, so 5 points in all, matching the averageSize+2 passed to Create.
        /// </summary>
        public int CreateAverage(CCurveArray curveArray, int pos, int count, int size)
        {
            // Clears before the count check, so a zero count leaves this curve empty, unlike
            // CreateEnvelope, which returns before touching it.
            Clear();
            if (count <= 0)
            {
                return 0;
            }
            int averageSize = count / size;
            if ((count % size) != 0)
            {
                averageSize++;
            }
            CValueArray<double> xValues = curveArray.GetXValues();
            CValueArray<double> yValues = curveArray.GetYValues();

            Create(averageSize + 2, xValues.GetTypeValueArray());
            int first = pos;
            int last = pos + count;
            CVariantValue<int> state = new CVariantValue<int>(0);
            CVariantValue<double> xValue = new CVariantValue<double>(TypeCode.Double);
            xValues.GetValue(pos, ref xValue);
            AddValue(xValue, yValues.GetValue(pos), state);
            
            CVariantValue<double> x = null;
            CVariantValue<double> y = null;

            for (int i = 0; i < averageSize; i++)
            {
               x = xValues.GetAverage(first, size);
               y = yValues.GetAverage(first, size);
               AddValue(x, y, state);
               first += size;
               size = Math.Min(size, (last - first));
             }
            xValues.GetValue(last - 1, ref xValue);
            AddValue(xValue, yValues.GetValue(last - 1), state);
            return GetSyncCount();
        }

        /// <summary>
        /// Copies the source points from first up to, but not including, last unchanged, after
        /// widening each end by one index where the source's GetSize allows. Example: first 5 and
        /// last 9 on a 100-entry source become 4 and 10, copying indices 4 to 9, six points. An
        /// empty or reversed range leaves this curve cleared and returns 0.
        /// </summary>
        public long CreateVisibleAverage(CCurveArray curveArray, int first, int last)
        {
            Clear();

            if ((last - first) <= 0)
            {
                return 0;
            }

            if (first > 0)
            {
                first--;
            }
            if (last < (curveArray.GetSize() - 1))
            {
                last++;
            }
            CValueArray<double> xValues = curveArray.GetXValues();
            CValueArray<double> yValues = curveArray.GetYValues();

            int size = last - first;
            Create(size, TypeCode.Double);
            UnLock();

            int j = 0;
            CVariantValue<double> xValue = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<double> yValue = new CVariantValue<double>(TypeCode.Double);
            CVariantValue<int> stateValue = new CVariantValue<int>(TypeCode.Int32);
            stateValue.SetValue(0);
            for (int i = first; i < last; i++)
            {
                xValues.GetValue(i, ref xValue);
                yValues.GetValue(i, ref yValue);
                SetValue(j, xValue, yValue, stateValue);
                j++;
            }
            Lock(size);
            return GetSyncCount();
        }

        public void SetLinear()
        {
            // Applies to X only.
            m_pXValues.SetLinear();
        }

        public void CreateTestData(ref CCurvePolynom polynom)
        {
            // Fills the curve with as many points as X's bound, sampled from the polynomial after
            // it is prepared for that count. Create must have run first, since X is read without a
            // null check.
            int count = m_pXValues.GetBound();
            polynom.CalcParam(count);

            Clear();
            for (int i = 0; i < count; i++)
            {
                double x = polynom.GetXValue(i);
                double y = polynom.Execute(x);
                CVariantValue<double> xValue = new CVariantValue<double>(x);
                CVariantValue<double> yValue = new CVariantValue<double>(y);
                CVariantValue<int> state = new CVariantValue<int>(0);
                AddValue(xValue,yValue,state);
            }
        }

    } // class CCurveArray

} // namespace LANTAVIA.Libraries.TrendLib
