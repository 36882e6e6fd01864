/*
 * Exposes a COM-visible wrapper, CTVData, over one CTrendArray curve held in m_pData. It forwards
 * point values, offsets and gains, searches and bulk data transfers to that array. Every public
 * CTVData member checks m_pData first; when it is null, reads return a fixed default (0, -1,
 * false, true, an empty string or DateTime.Now) and writes do nothing. X values are handled as
 * time values: getters, bulk adds, bulk reads and replaces call ConvertTo with the curve info
 * first and the display info second whenever the array reports a time-zone change, while the
 * scalar X setters pass those infos in the opposite order. Bulk calls copy the caller's array into
 * a local ArrayList of CVariantValue items, clipped to the shorter of the array length and
 * dataCount, hand it to the array and clear it; bulk reads allocate a fresh caller array sized to
 * what came back. CPictureHolder holds no state, and its methods either do nothing or return fixed
 * results.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Windows.Forms;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using TimeZoneInfo = LANTAVIA.Libraries.TrendLib.TimeZoneInfo;

namespace TrendViewer3.Net20
{
    //-----------------------------------------------------------------------------
    // class CTVData
    //-----------------------------------------------------------------------------
    [ComVisible(true)]
    public class CTVData
    {

        /// <summary>
        /// The single curve every member forwards to. Null means detached, and then each public
        /// member returns its default instead of calling into it.
        /// </summary>
        private CTrendArray m_pData;

        //-----------------------------------------------------------------------------
        // Constructor

        private CTVData()
        {
            // Private, so code outside this class cannot create a detached instance. Because it is
            // not public, COM clients cannot create the class themselves either, so usable
            // instances come from the internal constructor.
            m_pData = null;
        }

        /// <summary>
        /// The only route to a usable instance from outside this class; it stores the array through
        /// Attach, so both ways of setting m_pData behave the same.
        /// </summary>
        internal CTVData(ref CTrendArray trendArray)
        {
            Attach(ref trendArray);
        }

        //-----------------------------------------------------------------------------
        // Dispose
        internal void Dispose()
        {

        }

        //-----------------------------------------------------------------------------
        // Attach
        internal void Attach(ref CTrendArray pData)
        {
            // Replaces the held reference without releasing or notifying the previous array. The
            // ref parameter is only read and never assigned, so the caller's variable stays as it
            // was.
            m_pData = pData;
        }

        //-----------------------------------------------------------------------------
        // GetObject
        internal CTrendArray GetObject()
        {
            // Returns the very instance this wrapper uses, or null when detached, so changes made
            // through the result are seen by every property here.
            return m_pData;
        }

        //-----------------------------------------------------------------------------
        // XValue
        public double XValue
        {
            get
            {
                if (m_pData != null)
                {
                    // The time-zone value and change flag are read up front; if either is missing
                    // or false, the raw stored number is returned unchanged.
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();
                    
                    // Starts at 0, so if GetXValue leaves the ref unassigned, 0 is returned.
                    double value = 0;

                    m_pData.GetXValue(ref value);

                    if(pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            // Read direction: curve info as the first argument, display info as
                            // the second. The setter passes them the other way round, so a value
                            // written and read back goes through both orders.
                            pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                        }

                    return value;
                }
                // Detached default, which a caller cannot tell apart from a stored X of 0.
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    if (pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            // Write direction: display info first, curve info second, the reverse
                            // of the getter, before the value is stored.
                            pCurveTimeZone.ConvertTo(m_pData.GetDisplayTimeZoneInfo(), m_pData.GetCurveTimeZoneInfo(), ref value);
                        }

                    m_pData.SetXValue(value);
                }
            }
        }


        //-----------------------------------------------------------------------------
        // XValueLong

        public long XValueLong
        {
            get
            {
                if (m_pData != null)
                {
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();
                    
                    double value = 0;

                    m_pData.GetXValue(ref value);

                    if(pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                        }

                    // The cast truncates toward zero: 12.9 becomes 12 and -12.9 becomes -12. It is
                    // applied after the zone conversion, so any day fraction of an OLE date is
                    // dropped at this point.
                    return (long)value;
                }
                // Detached default here is -1, unlike the 0 returned by XValue and YValueLong.
                return -1;
            }
            set
            {
                if (m_pData != null)
                {
                    // Widened to double because ConvertTo takes a double by ref. A long above 2^53
                    // in magnitude can lose its lowest digits here.
                    double xValue = value;

                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    if (pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            pCurveTimeZone.ConvertTo(m_pData.GetDisplayTimeZoneInfo(), m_pData.GetCurveTimeZoneInfo(), ref xValue);
                        }

                    m_pData.SetXValue(xValue);
                }
            }
        }


        //-----------------------------------------------------------------------------
        // XValueDateTime

        public DateTime XValueDateTime
        {
            get
            {
                if (m_pData != null)
                {
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    double value = 0;

                    m_pData.GetXValue(ref value);

                    if(pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                        }

                    // FromOADate counts days from midnight on 30 December 1899, so 1.5 gives 31
                    // December 1899 at 12:00. Values outside the OLE date range throw
                    // ArgumentException.
                    return DateTime.FromOADate(value);
                }
                // Detached default is the current local time, so two reads in a row can return
                // different values.
                return DateTime.Now;
            }
            set
            {
                if (m_pData != null)
                {
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    // Turned into an OLE date first, so the same double-based conversion as XValue
                    // applies before storing.
                    double xValue = value.ToOADate();

                    if (pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            pCurveTimeZone.ConvertTo(m_pData.GetDisplayTimeZoneInfo(), m_pData.GetCurveTimeZoneInfo(), ref xValue);
                        }

                    m_pData.SetXValue(xValue);
                }
            }
        }


        //-----------------------------------------------------------------------------
        // YValue
        public double YValue
        {
            get
            {
                if (m_pData != null)
                {
                    double value = 0;
                    // Y values get no time-zone handling in any member of this class.
                    m_pData.GetYValue(ref value);
                    return value;
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetYValue(value);
                }
            }
        }

        //-----------------------------------------------------------------------------
        // YValueLong
        public long YValueLong
        {
            get
            {
                if (m_pData != null)
                {
                    long value = 0;
                    // Uses the long overload of GetYValue, so any rounding from the stored value
                    // happens there, not in this wrapper.
                    m_pData.GetYValue(ref value);
                    return value;
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetYValue(value);
                }
            }
        }

        //-----------------------------------------------------------------------------
        // MaxDataSets
        public int MaxDataSets
        {
            get
            {
                if (m_pData != null)
                {
                    // Passed through as-is; no range check is made here on either read or write.
                    return m_pData.GetMaxDataSets();
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetMaxDataSets(value);
                }
            }
        }

        //-----------------------------------------------------------------------------
        // State
        public int State
        {
            get
            {
                if (m_pData != null)
                {
                    // Plain pass-through of the curve's state number, with 0 when detached.
                    return m_pData.GetState();
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetState(value);
                }
            }
        }

        //-----------------------------------------------------------------------------
        // XOffset
        public double XOffset
        {
            get
            {
                if (m_pData != null)
                {
                    // Offsets and gains are forwarded without time-zone conversion, unlike the X
                    // values themselves.
                    return m_pData.GetXOffset();
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetXOffset(value);
                }
            }
        }

        //-----------------------------------------------------------------------------
        // XGain
        public double XGain
        {

            get
            {
                if (m_pData != null)
                {
                    // Detached default 0 is also what a caller sees for a real gain of 0.
                    return m_pData.GetXGain();
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetXGain(value);
                }
            }
        }

        //-----------------------------------------------------------------------------
        // YOffset
        public double YOffset
        {
            get
            {
                if (m_pData != null)
                {
                    return m_pData.GetYOffset();
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetYOffset(value);
                }
            }
        }


        //-----------------------------------------------------------------------------
        // YGain
        public double YGain
        {
            get
            {
                if (m_pData != null)
                {
                    return m_pData.GetYGain();
                }
                return 0;
            }
            set
            {
                if (m_pData != null)
                {
                    m_pData.SetYGain(value);
                }
            }
        }


        //-----------------------------------------------------------------------------
        // TimeZoneName
        public string TimeZoneName
        {
            get
            {
                if (m_pData != null)
                {
                    // Returns whatever the array reports; it is not derived from the setter's
                    // string here.
                    return m_pData.GetTimeZoneName();
                }
                return string.Empty;
            }
            set
            {
                if (m_pData != null)
                {
                    TimeZoneInfo curveTimeZone = new TimeZoneInfo();

                    // The TimeZoneInfo created on the line above is discarded here;
                    // CurrentTimeZone becomes the starting value that the lookup receives by ref.
                    curveTimeZone = TimeZoneInfo.CurrentTimeZone;
                    // Only a name the lookup accepts changes anything. An unknown name leaves the
                    // curve zone, the stored values and any listeners untouched.
                    if (TimeZoneInfo.GetTimeZoneInfoFromName(value, ref curveTimeZone))
                    {
                        // The caller's string overwrites the name before the info is passed to the
                        // array.
                        curveTimeZone.Name = value;
                        // Recalculation is called before SetCurveTimeZoneInfo stores the new info
                        // and its name.
                        m_pData.ReCalcTimeZoneValues(curveTimeZone, false);
                        m_pData.SetCurveTimeZoneInfo(curveTimeZone, value);

                        // Listeners get a single dataChanged update, only after both the
                        // recalculation and the store have run.
                        m_pData.Update(CTrendObiator.eEventId.dataChanged);
                    }
                }
            }
        }

        //-----------------------------------------------------------------------------
        // AddXData
        public int AddXData(long[] xValues, int dataCount)
        {
            if (m_pData != null)
            {
                ArrayList xData = new ArrayList();

                // Example: 10 values with dataCount 4 give 4 items. A dataCount of 0 or below
                // skips the loop, and that count is passed on. A null array throws
                // NullReferenceException here.
                int size = Math.Min(xValues.Length, dataCount);
                CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                bool isTimeZoneChanged = m_pData.GetTimeZoneChange();
               
                for (int i = 0; i < size; i++)
                {
                    // The long is widened to double; magnitudes above 2^53 may lose low digits.
                    double value = xValues[i];
                    if(pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            // Same argument order as the getters: curve info first, display info
                            // second.
                            pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                        }
                    CVariantValue<double> oblVal = new CVariantValue<double>(value);
                    xData.Add(oblVal);
                }
                // The count returned by the array replaces size and becomes this method's result.
                size = m_pData.AddXData(ref xData, size);

                // The list is local, so clearing it only empties this call's copy before
                // returning.
                xData.Clear();

                return size;
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // AddXData
        public int AddXData(DateTime[] xValues, int dataCount)
        {
            if (m_pData != null)
            {
                ArrayList xData = new ArrayList();

                // Same clipping as the long overload: the shorter of the array length and
                // dataCount.
                int size = Math.Min(xValues.Length, dataCount);
                CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                for (int i = 0; i < size; i++)
                {
                    // Each DateTime becomes an OLE date, e.g. noon on 31 December 1899 becomes
                    // 1.5.
                    double value = xValues[i].ToOADate();
                    if(pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                        }
                    CVariantValue<double> oblVal = new CVariantValue<double>(value);
                    xData.Add(oblVal);
                }
                size = m_pData.AddXData(ref xData, size);

                xData.Clear();

                return size;
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // AddXData
        public int AddXData(double[] xValues, int dataCount)
        {
            if (m_pData != null)
            {
                ArrayList xData = new ArrayList();

                // Values are already doubles, so only the optional zone conversion is applied.
                int size = Math.Min(xValues.Length, dataCount);
                CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                for (int i = 0; i < size; i++)
                {
                    double value = xValues[i];
                    if(pCurveTimeZone != null)
                        if (isTimeZoneChanged)
                        {
                            pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                        }
                    CVariantValue<double> oblVal = new CVariantValue<double>(value);
                    xData.Add(oblVal);
                }
                // Returns the array's count, which need not equal the number of items built here.
                size = m_pData.AddXData(ref xData, size);

                xData.Clear();

                return size;
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // AddYData
        public int AddYData(double[] yValues, int[] status, bool bAddStatus, int dataCount)
        {
            if (m_pData != null)
            {
                ArrayList yData = new ArrayList();
                ArrayList state = new ArrayList();

                // Clipping uses yValues only. status may be shorter or longer, and when bAddStatus
                // is false it is never read, so it may then be null.
                int size = Math.Min(yValues.Length, dataCount);

                for (int i = 0; i < size; i++)
                {
                    // GetValue boxes the element, so the variant is built from an object that
                    // holds a double.
                    CVariantValue<double> variant = new CVariantValue<double>(yValues.GetValue(i));
                    yData.Add(variant);
                    if (bAddStatus)
                    {
                        // Status entries missing at the end of status are skipped, so state can be
                        // shorter than yData: 5 values with 3 statuses give 5 and 3 entries.
                        if (i < status.Length)
                        {
                            CVariantValue<int> value = new CVariantValue<int>(status.GetValue(i));
                            state.Add(value);
                        }
                    }

                }
                // Both lists go by ref together with bAddStatus and the dataCount as the caller
                // gave it; the array's returned count is the result.
                size = m_pData.AddYData(ref yData, ref state, bAddStatus, dataCount);

                yData.Clear();
                state.Clear();

                return size;
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // AddYData
        public int AddYData(long[] yValues, int[] status, bool bAddStatus, int dataCount)
        {
            if (m_pData != null)
            {
                ArrayList yData = new ArrayList();
                ArrayList state = new ArrayList();

                int size = Math.Min(yValues.Length, dataCount);

                for (int i = 0; i < size; i++)
                {
                    // Here the boxed element is a long, even though it goes into a double variant.
                    CVariantValue<double> variant = new CVariantValue<double>(yValues.GetValue(i));
                    yData.Add(variant);
                    if (bAddStatus)
                    {
                        if (i < status.Length)
                        {
                            // Same status rule as the double overload: only indices inside status
                            // produce a state entry.
                            CVariantValue<int> value = new CVariantValue<int>(status.GetValue(i));
                            state.Add(value);
                        }
                    }

                }
                size = m_pData.AddYData(ref yData, ref state, bAddStatus, dataCount);

                yData.Clear();
                state.Clear();

                return size;
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // DeleteData
        public void DeleteData()
        {
            if (m_pData != null)
            {
                // Forwarded with no confirmation or count; a detached wrapper does nothing.
                m_pData.DeleteData();
            }
        }

        //-----------------------------------------------------------------------------
        // FindFirstXValue
        public int FindFirstXValue(double xValue, double tolerance)
        {
            if (m_pData != null)
            {
                // The array's index is returned unchanged. Detached also returns 0, which the
                // array may return as a real result.
                return m_pData.FindFirstXValue(xValue, tolerance);
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // FindFirstYValue
        public int FindFirstYValue(double yValue, double tolerance)
        {
            if (m_pData != null)
            {
                return m_pData.FindFirstYValue(yValue, tolerance);
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // FindNextXValue
        public int FindNextXValue(int start, double xValue, double tolerance)
        {
            if (m_pData != null)
            {
                // start, xValue and tolerance are forwarded unchecked; no index validation is done
                // here.
                return m_pData.FindNextXValue(start, xValue, tolerance);
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // FindNextYValue
        public int FindNextYValue(int start, double yValue, double tolerance)
        {
            if (m_pData != null)
            {
                // Same contract as FindNextXValue, applied to Y values without any zone
                // conversion.
                return m_pData.FindNextYValue(start, yValue, tolerance);
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // GetDataRange
        public bool GetDataRange(ref double pXMin, ref double pXMax, ref double pYMin, ref double pYMax)
        {
            if (m_pData != null)
            {
                // The caller's current values seed the variants, so they are also what the array
                // receives as inputs.
                CVariantValue<double> XMin = new CVariantValue<double>(pXMin);
                CVariantValue<double> XMax = new CVariantValue<double>(pXMax);
                CVariantValue<double> YMin = new CVariantValue<double>(pYMin);
                CVariantValue<double> YMax = new CVariantValue<double>(pYMax);

                // No time-zone conversion is applied to the X range here, unlike the bulk and
                // scalar X readers.
                bool retval = m_pData.GetDataRange(ref XMin, ref XMax, ref YMin, ref YMax);

                // Results are copied back into the caller's refs whether retval is true or false.
                XMin.GetValue(ref pXMin);
                XMax.GetValue(ref pXMax);
                YMin.GetValue(ref pYMin);
                YMax.GetValue(ref pYMax);

                return retval;
            }
            // Detached returns true and leaves all four refs as they were.
            return true;
        }

        //-----------------------------------------------------------------------------
        // GetXDataCount
        public int GetXDataCount()
        {
            if (m_pData != null)
            {
                return m_pData.GetXDataCount();
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // GetYDataCount
        public int GetYDataCount()
        {
            if (m_pData != null)
            {
                return m_pData.GetYDataCount();
            }
            return 0;
        }
        
        //-----------------------------------------------------------------------------
        // GetXData
        public int GetXData(int start, ref double[] pXValues, int dataCount, bool bDisplayData)
        {
            if (m_pData != null)
            {
                // With no X data the array is never asked, 0 is returned and pXValues keeps its
                // old array.
                if (m_pData.GetXDataCount() > 0)
                {
                   
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();
                    
                    ArrayList oblXValues = new ArrayList();

                    // retval is passed back as given and need not equal oblXValues.Count.
                    int retval = m_pData.GetXData(start, ref oblXValues, dataCount, bDisplayData);

                    /* copy ArrayList oblXValues into the caller's array */
                    if (oblXValues.Count > 0)
                    {

                        // A new array replaces the caller's, sized to what came back rather than
                        // to dataCount. If nothing came back, the caller keeps its old array and
                        // contents.
                        pXValues = new double[oblXValues.Count];
                        
                        for (int i = 0; i < oblXValues.Count; i++)
                        {
                            // Each item must be a CVariantValue<double>; any other type throws
                            // InvalidCastException.
                            CVariantValue<double> variant = (CVariantValue<double>)oblXValues[i];
                            variant.GetConvertValue(ref pXValues[i]);

                            if (pCurveTimeZone != null)
                                if (isTimeZoneChanged)
                                {
                                    // Converted in place in the output array, after the copy from
                                    // the variant.
                                    pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref pXValues[i]);
                                }

                        }

                    }
                    return retval;
                }
            }
            return 0;
            
        }

        //-----------------------------------------------------------------------------
        // GetXData
        public int GetXData(int start, ref long[] pXValues, int dataCount, bool bDisplayData)
        {
            if (m_pData != null)
            {
                if (m_pData.GetXDataCount() > 0)
                {
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();
                    
                    ArrayList oblXValues = new ArrayList();

                    int retval = m_pData.GetXData(start, ref oblXValues, dataCount, bDisplayData);

                    /* copy ArrayList oblXValues into the caller's array */
                    if (oblXValues.Count > 0)
                    {
                        // Sized like the double overload, to the number of returned items.
                        pXValues = new long[oblXValues.Count];
                        for (int i = 0; i < oblXValues.Count; i++)
                        {
                            double tmpValue = 0;

                            CVariantValue<double> variant = (CVariantValue<double>)oblXValues[i];
                            variant.GetConvertValue(ref tmpValue);

                            if (pCurveTimeZone != null)
                                if (isTimeZoneChanged)
                                {
                                    pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref tmpValue);
                                }

                            // The zone shift is applied to the full double first, and only then is
                            // the result truncated toward zero.
                            pXValues[i] = (long)tmpValue;
                        }

                    }
                    return retval;
                }
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // GetXData
        public int GetXData(int start, ref System.DateTime[] pXValues, int dataCount, bool bDisplayData)
        {
            if (m_pData != null)
            {
                if (m_pData.GetXDataCount() > 0)
                {
                    CTimeZoneValue pCurveTimeZone = m_pData.GetTimeZoneValue();
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();


                    ArrayList oblXValues = new ArrayList();

                    int retval = m_pData.GetXData(start, ref oblXValues, dataCount, bDisplayData);

                    /* copy ArrayList oblXValues into the caller's array */
                    if (oblXValues.Count > 0)
                    {
                        pXValues = new DateTime[oblXValues.Count];
                        for (int i = 0; i < oblXValues.Count; i++)
                        {
                            CVariantValue<double> variant = (CVariantValue<double>)oblXValues[i];

                            double tmpValue = 0;
                            
                            variant.GetConvertValue(ref tmpValue);

                            if (pCurveTimeZone != null)
                                if (isTimeZoneChanged)
                                {
                                    pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref tmpValue);
                                }

                            // Throws ArgumentException if the converted value falls outside the
                            // OLE date range.
                            pXValues[i] = DateTime.FromOADate(tmpValue);
                        }

                    }
                    return retval;
                }
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // GetYData
        public int GetYData(int start, ref double[] pYValues, ref int[] pState, bool bGetState, int dataCount, bool bDisplayData)
        {
            if (m_pData != null)
            {
                // With no Y data the array is never asked, and both caller arrays keep their old
                // contents.
                if (m_pData.GetYDataCount() > 0)
                {
                    ArrayList oblAllYValues = new ArrayList();
                    ArrayList oblAllState = new ArrayList();

                    int retval = m_pData.GetYData(start, ref oblAllYValues, ref oblAllState, bGetState, dataCount, bDisplayData);

                    /* copy ArrayList oblAllYValues into the caller's array */
                    if (oblAllYValues.Count > 0)
                    {

                        // The Y array is replaced only when at least one value came back.
                        pYValues = new double[oblAllYValues.Count];
                        
                        if (bGetState)
                        {
                            // pState is replaced only when states are requested; otherwise the
                            // caller's array is left as it was, even if it is null.
                            pState = new int[oblAllYValues.Count];
                        }
                        for (int i = 0; i < oblAllYValues.Count; i++)
                        {
                            CVariantValue<double> variant = (CVariantValue<double>)oblAllYValues[i];
                            variant.GetConvertValue(ref pYValues[i]);
                            // Entries past the returned state count stay 0, the default for a new
                            // int array.
                            if (i < oblAllState.Count)
                            {
                                if (bGetState)
                                {
                                    CVariantValue<int> value = (CVariantValue<int>)oblAllState[i];
                                    value.GetConvertValue(ref pState[i]);
                                }
                            }

                        }

                    }
                    return retval;
                    
                }                
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // GetYData
        public int GetYData(int start, ref long[] pYValues, ref int[] pState, bool bGetState, int dataCount, bool bDisplayData)
        {
            if (m_pData != null)
            {
                if (m_pData.GetYDataCount() > 0)
                {
                    ArrayList oblAllYValues = new ArrayList();
                    ArrayList oblAllState = new ArrayList();

                    int retval = m_pData.GetYData(start, ref oblAllYValues, ref oblAllState, bGetState, dataCount, bDisplayData);

                    /* copy ArrayList oblAllYValues into the caller's integer array */
                    if (oblAllYValues.Count > 0)
                    {

                        // Long output, but each item is still cast to CVariantValue<double> before
                        // reading.
                        pYValues = new long[oblAllYValues.Count];
                        
                        if (bGetState)
                        {
                            pState = new int[oblAllYValues.Count];
                        }

                        for (int i = 0; i < oblAllYValues.Count; i++)
                        {
                            CVariantValue<double> variant = (CVariantValue<double>)oblAllYValues[i];
                            // GetConvertValue fills a long directly, so any conversion from the
                            // stored double happens inside that call.
                            variant.GetConvertValue(ref pYValues[i]);
                            // Same two guards as the double overload, checked in the opposite
                            // order; the result is identical.
                            if (bGetState)
                            {
                                if (i < oblAllState.Count)
                                {

                                    CVariantValue<int> value = (CVariantValue<int>)oblAllState[i];
                                    value.GetConvertValue(ref pState[i]);

                                }
                            }

                        }

                    }
                    return retval;
                    
                }                
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // ReplaceXData
        public int ReplaceXData(int start, double[] xValues, int dataCount)
        {
            if (m_pData != null)
            {
                // Replacing needs existing X data; an empty curve returns 0 and is not touched.
                if (m_pData.GetXDataCount() > 0)
                {
                    ArrayList xData = new ArrayList();

                    int size = Math.Min(xValues.Length, dataCount);
                    // A fresh CTimeZoneValue is built from the curve zone info, so the null check
                    // below always passes and only the change flag decides whether values are
                    // converted.
                    CTimeZoneValue pCurveTimeZone = new CTimeZoneValue(m_pData.GetCurveTimeZoneInfo());
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    for (int i = 0; i < size; i++)
                    {
                        double value = xValues[i];
                        if(pCurveTimeZone != null)
                            if (isTimeZoneChanged)
                            {
                                // Same argument order as AddXData: curve info first, display info
                                // second.
                                pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                            }
                        CVariantValue<double> oblVal = new CVariantValue<double>(value);
                        xData.Add(oblVal);
                    }
                    // The array receives the dataCount as the caller gave it, together with the
                    // clipped list; its returned count becomes the result.
                    size = m_pData.ReplaceXData(start, xData, dataCount);

                    xData.Clear();

                    return size;
                }
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // ReplaceXData
        public int ReplaceXData(int start, DateTime[] xValues, int dataCount)
        {
            if (m_pData != null)
            {
                if (m_pData.GetXDataCount() > 0)
                {
                    ArrayList xData = new ArrayList();

                    int size = Math.Min(xValues.Length, dataCount);
                    CTimeZoneValue pCurveTimeZone = new CTimeZoneValue(m_pData.GetCurveTimeZoneInfo());
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    for (int i = 0; i < size; i++)
                    {
                        // Each DateTime goes in as an OLE date before the optional conversion.
                        double value = xValues[i].ToOADate();
                        if(pCurveTimeZone != null)
                            if (isTimeZoneChanged)
                            {
                                pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                            }

                        CVariantValue<double> oblVal = new CVariantValue<double>(value);
                        xData.Add(oblVal);
                    }
                    size = m_pData.ReplaceXData(start, xData, dataCount);

                    xData.Clear();

                    return size;
                }
            }
            return 0;
        }

         //-----------------------------------------------------------------------------
        // ReplaceXData
        public int ReplaceXData(int start, long[] xValues, int dataCount)
        {
            if (m_pData != null)
            {
                if (m_pData.GetXDataCount() > 0)
                {
                    ArrayList xData = new ArrayList();

                    int size = Math.Min(xValues.Length, dataCount);

                    CTimeZoneValue pCurveTimeZone = new CTimeZoneValue(m_pData.GetCurveTimeZoneInfo());
                    bool isTimeZoneChanged = m_pData.GetTimeZoneChange();

                    for (int i = 0; i < size; i++)
                    {
                        // The long is widened to double, with the same 2^53 precision limit as
                        // elsewhere.
                        double value = xValues[i];

                        if (pCurveTimeZone != null)
                            if (isTimeZoneChanged)
                            {
                                pCurveTimeZone.ConvertTo(m_pData.GetCurveTimeZoneInfo(), m_pData.GetDisplayTimeZoneInfo(), ref value);
                            }

                        CVariantValue<double> oblVal = new CVariantValue<double>(value);
                        xData.Add(oblVal);
                    }
                    size = m_pData.ReplaceXData(start, xData, dataCount);

                    xData.Clear();

                    return size;
                }
            }
            return 0;
        }
        //-----------------------------------------------------------------------------
        // ReplaceYData
        public int ReplaceYData(int start, double[] yValues, int[] status, bool bAddStatus, int dataCount)
        {
            if (m_pData != null)
            {
                // Replacing needs existing Y data; an empty curve returns 0.
                if (m_pData.GetYDataCount() > 0)
                {

                    ArrayList yData = new ArrayList();
                    ArrayList state = new ArrayList();

                    // Clipping uses yValues only; status follows the same rule as in AddYData.
                    int size = Math.Min(yValues.Length, dataCount);

                    for (int i = 0; i < size; i++)
                    {
                        CVariantValue<double> variant = new CVariantValue<double>(yValues.GetValue(i));
                        yData.Add(variant);
                        if (bAddStatus)
                        {
                            // Status entries missing at the end are not added, so state may hold
                            // fewer entries than yData.
                            if (i < status.Length)
                            {
                                CVariantValue<int> value = new CVariantValue<int>(status.GetValue(i));
                                state.Add(value);
                            }

                        }

                    }
                    // Lists are passed by value here, not by ref as in AddYData, together with the
                    // caller's dataCount.
                    size = m_pData.ReplaceYData(start, yData, state, bAddStatus, dataCount);

                    yData.Clear();
                    state.Clear();

                    return size;
                }
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // ReplaceYData
        public int ReplaceYData(int start, long[] yValues, int[] status, bool bAddStatus, int dataCount)
        {
            if (m_pData != null)
            {
                if (m_pData.GetYDataCount() > 0)
                {
                    ArrayList yData = new ArrayList();
                    ArrayList state = new ArrayList();

                    int size = Math.Min(yValues.Length, dataCount);

                    for (int i = 0; i < size; i++)
                    {
                        // The boxed element is a long, although it is wrapped as a double variant.
                        CVariantValue<double> variant = new CVariantValue<double>(yValues.GetValue(i));
                        yData.Add(variant);
                        if (bAddStatus)
                        {
                            if (i < status.Length)
                            {
                                CVariantValue<int> value = new CVariantValue<int>(status.GetValue(i));
                                state.Add(value);
                            }

                        }

                    }
                    // The array's returned count is the result; the local lists are cleared
                    // afterwards.
                    size = m_pData.ReplaceYData(start, yData, state, bAddStatus, dataCount);

                    yData.Clear();
                    state.Clear();

                    return size;
                }
            }
            return 0;
        }

        //-----------------------------------------------------------------------------
        // FindMinMaxXPos
        public bool FindMinMaxXPos(int startPos, int endPos, ref int minPos, ref int maxPos)
        {
            if (m_pData != null)
            {
                // Detached returns false and leaves minPos and maxPos as they were.
                return m_pData.FindMinMaxXPos(startPos, endPos, ref minPos, ref maxPos);
            }
            return false;
        }

        //-----------------------------------------------------------------------------
        // FindMinMaxYPos
        public bool FindMinMaxYPos(int startPos, int endPos, ref int minPos, ref int maxPos)
        {
            if (m_pData != null)
            {
                // Same as FindMinMaxXPos but over Y values, with the range bounds forwarded
                // unchecked.
                return m_pData.FindMinMaxYPos(startPos, endPos, ref minPos, ref maxPos);
            }
            return false;
        }

        //-----------------------------------------------------------------------------
        // GetVisibleDataCount
        public bool GetVisibleDataCount(ref int minPos, ref int maxPos)
        {
            if (m_pData != null)
            {
                // Results come back through the two refs. Detached returns false and leaves both
                // unchanged.
                return m_pData.GetVisibleDataCount(ref minPos, ref maxPos);
            }
            return false;
        }

    }

    //-----------------------------------------------------------------------------
    // CPictureHolder
    //-----------------------------------------------------------------------------
    class CPictureHolder
    {

        //-----------------------------------------------------------------------------
        // CreateEmpty
        internal void CreateEmpty()
        {

        }

        //-----------------------------------------------------------------------------
        // GetTypePicture
        internal int GetTypePicture()
        {
            // Always 0; no picture type is stored anywhere in this class.
            return 0;
        }
        
        //-----------------------------------------------------------------------------
        // SetPictureDispatch
        internal void SetPictureDispatch(CPictureHolder pPicture)
        {
            
        }

        //-----------------------------------------------------------------------------
        // GetPictureDispatch
        internal CPictureHolder GetPictureDispatch()
        {
            // Each call returns a new, empty holder, so two calls never yield the same instance.
            return new CPictureHolder();
        }

        //-----------------------------------------------------------------------------
        // CreateFromBitmap
        internal void CreateFromBitmap(Bitmap srcBitmap)
        {
            
        }

    }

}
