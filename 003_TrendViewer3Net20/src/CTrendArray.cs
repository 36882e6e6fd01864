#region Using directives

using TrendViewer3.Net20;
using System;
using System.Collections;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using System.Runtime.CompilerServices;

#endregion
namespace TrendViewer3.Net20
{
	/// <summary>
	/// This class provide data to trendviewer
	/// </summary>
	public class CTrendArray : CCurveArray, ITrendSubObiator
	{

		#region Private Members
		/// <summary>
		/// Trendsub obiator member
		/// </summary>
		private ITrendSubObiator m_ITrendSubObiator = new CTrendSubObiator();
		/// <summary>
		/// The old cuurve position
		/// </summary>
		private int m_OldCyclePos;
		/// <summary>
		/// The old counter value
		/// </summary>
		private int m_OldCount;
		/// <summary>
		/// stress the used of CVariantValue<double> instead of CVariantValue
		/// </summary>
		private CVariantValue<double> m_TempYValue = new CVariantValue<double>(TypeCode.Empty);
		/// <summary>
		/// The temporary X value
		/// </summary>
		private CVariantValue<double> m_TempXValue;
		/// <summary>
		/// The temporary state
		/// </summary>
		private int m_TempStateValue = -1;
		/// <summary>
		/// Indicates whether[X value done]
		/// </summary>
		private bool m_bXValueDone;
		#endregion
		#region Public Functions
		/// <summary>
		/// Refreshes this instance.
		/// </summary>
		public void Refresh()
		{
			m_ITrendSubObiator.Refresh();
		}
		/// <summary>
		/// Updates the file at specific event Id
		/// </summary>
		public void Update(CTrendObiator.eEventId eventId)
		{
			this.m_ITrendSubObiator.Update(eventId);
		}
		/// <summary>
		/// Registers the colleague object
		/// </summary>
		public void Register(CTrendObiator pColleague)
		{
			m_ITrendSubObiator.Register(pColleague);
		}
		#endregion
		#region Private Functions
		/// <summary>
		/// Determines whether the Synce is changed.
		/// </summary>
		private bool IsSyncChanged()
		{
			int newCount = GetSyncCount();
			int newCyclePos = 0;
			if (IsCycle() && newCount == this.m_OldCount)
			{
				newCyclePos = GetSyncCyclePos(this.m_OldCyclePos);
			}
			if ((newCount == this.m_OldCount) && (newCyclePos == this.m_OldCyclePos))
			{
				return false;
			}
			this.m_OldCount = newCount;
			this.m_OldCyclePos = newCyclePos;
			return true;
		}
		/// <summary>
		/// Updates the data changed.
		/// </summary>
		private void UpdateDataChanged()
		{
			CTrendObiator.eEventId eventId = 
				(CTrendObiator.eEventId)(IsSyncChanged() ? 
				CTrendObiator.eEventId.dataSyncChanged : 
                CTrendObiator.eEventId.dataChanged);
			this.Update(eventId);
		}
		#endregion
		#region Internal Functions
        /// <summary>
        /// Initializes a new instance of the <see cref="CTrendArray"/> class.
        /// </summary>
        internal CTrendArray()
			: base()
		{
			this.m_OldCyclePos = 0;
			this.m_OldCount = 0;
			this.m_TempYValue.SetValue(0);
		}
        /// <summary>
        /// Initializes a new instance of the <see cref="CTrendArray"/> class.
        /// </summary>
        internal CTrendArray(CTrendObiator pObiator)
			: base()
		{
			this.m_OldCyclePos = 0;
			this.m_OldCount = 0;
		}
        /// <summary>
        /// Writes the X value to array.
        /// </summary>
        internal void WriteXValueToArray()
		{
			this.m_pXValues.AddValue(m_TempXValue, true);
			this.m_bXValueDone = false;
			this.UpdateDataChanged();
		}
        /// <summary>
        /// Writes the Y value to array.
        /// </summary>
        internal void WriteYValueToArray()
		{
			TypeCode value = Type.GetTypeCode(this.m_TempYValue.GetType());
			this.m_YValues.AddValue(this.m_TempYValue, false);
		}
        /// <summary>
        /// Writes the state value to array.
        /// </summary>
        internal void WriteStateValueToArray()
		{
			CVariantValue<int> stateValue = new CVariantValue<int>(TypeCode.Int32);
			stateValue.SetValue(this.m_TempStateValue);
			this.m_SValues.AddValue(stateValue, false);
			this.m_TempStateValue = -1;
		}
		#endregion
		#region CTrendArray lantaVia 3.2 interface
		/// <summary>
		/// Adds the X data.
		/// </summary>
		public int AddXData(ref ArrayList xValues, int dataCount)
		{
			int added = this.m_pXValues.SetArray(ref xValues, 0, dataCount, true);
			if (added > 0)
			{
				this.UpdateDataChanged();
			}
			return added;
		}
		/// <summary>
		/// Adds the Y data.
		/// </summary>
		public int AddYData(ref ArrayList yValues, ref ArrayList status, bool bAddStatus, int dataCount)
		{
			int added = this.m_YValues.SetArray(ref yValues, 0, dataCount, false);
			if (bAddStatus)
			{
				int addedStatus = this.m_SValues.SetArray(ref status, 0, dataCount, false);
				added = Math.Min(addedStatus, added);
			}
			if (added > 0)
			{
				this.UpdateDataChanged();
			}
			return added;
		}
		/// <summary>
		/// Deletes the data.
		/// </summary>
		public void DeleteData()
		{
			this.Clear();
			this.UpdateDataChanged();
		}
		/// <summary>
		/// Finds the first X value.
		/// </summary>
		public int FindFirstXValue(double xValue, double tolerance)
		{
			return this.FindNextXValue(0, xValue, tolerance);
		}
		/// <summary>
		/// Finds the first Y value.
		/// </summary>
		public int FindFirstYValue(double yValue, double tolerance)
		{
			return this.FindNextYValue(0, yValue, tolerance);
		}
		/// <summary>
		/// Finds the next X value.
		/// </summary>
		public int FindNextXValue(int start, double xValue, double tolerance)
		{
			CVariantValue<double> xValue2 = new CVariantValue<double>(TypeCode.Double);
			xValue2.SetValue(xValue);
			if (tolerance < 0)
			{
				return this.m_pXValues.FindGreaterEqual(start, xValue2);
			}
			else if (tolerance == 0)
			{
				return this.m_pXValues.Find(start, xValue2);
			}
			else
			{
                CVariantValue<double> epsilon = new CVariantValue<double>(TypeCode.Double);
                epsilon.SetValue(tolerance);
                return this.m_pXValues.FindEpsilon(start, xValue2, epsilon);
			}
		}
		/// <summary>
		/// Finds the next Y value.
		/// </summary>
		public int FindNextYValue(int start, double yValue, double tolerance)
		{
			CVariantValue<double> yValue2 = new CVariantValue<double>(TypeCode.Double);
			yValue2.SetValue(yValue);
			if (tolerance < 0)
			{
				return this.m_YValues.FindGreaterEqual(start, yValue2);
			}
			else if (tolerance == 0)
			{
				return this.m_YValues.Find(start, yValue2);
			}
			else
			{
                CVariantValue<double> epsilon = new CVariantValue<double>(TypeCode.Double);
                epsilon.SetValue(tolerance);
                return this.m_YValues.FindEpsilon(start, yValue2, epsilon);
			}
		}
		/// <summary>
		/// Gets the X data count.
		/// </summary>
		public int GetXDataCount()
		{
			return this.m_pXValues.GetCount();
		}
		/// <summary>
		/// Gets the Y data count.
		/// </summary>
		public int GetYDataCount()
		{
			return this.m_YValues.GetCount();
		}
		/// <summary>
		/// Gets the X data.
		/// </summary>
		public int GetXData(int start, ref ArrayList pXValues, int dataCount, bool bDisplayData)
		{
			if (dataCount <= 0)
			{
				return 0;
			}
			if (bDisplayData)
			{
				return this.m_pXValues.GetDisplayArray(ref pXValues, start, dataCount);
			}
			else
			{
				return this.m_pXValues.GetArray(ref pXValues, start, dataCount);
			}
		}
		/// <summary>
		/// Gets the Y data.
		/// </summary>
		public int GetYData(int start, ref ArrayList pYValues, ref ArrayList pState, bool bGetState, int dataCount, bool bDisplayData)
		{
			if (dataCount <= 0)
			{
				return 0;
			}
			int copied = 0;
			if (bDisplayData)
			{
				copied = (int)this.m_YValues.GetDisplayArray(ref pYValues, start, dataCount);
			}
			else
			{
				copied = (int)this.m_YValues.GetArray(ref pYValues, start, dataCount);
			}
			if (!bGetState)
			{
				return copied;
			}
			this.m_SValues.GetArray(ref pState, start, dataCount);
			return copied;
		}
		/// <summary>
		/// Replaces the X data.
		/// </summary>
		public int ReplaceXData(int start, ArrayList xValues, int dataCount)
		{
			int replaced = (int)this.m_pXValues.ReplaceArray(ref xValues, start, dataCount, true);
			if (replaced > 0)
			{
				this.Update(CTrendObiator.eEventId.dataSyncChanged);
			}
			return replaced;
		}
		/// <summary>
		/// Replaces the Y data.
		/// </summary>
		public int ReplaceYData(int start, ArrayList yValues, ArrayList status, bool bAddStatus, int dataCount)
		{
			if (!this.m_YValues.IsCycle())
			{
				if (start > (int)this.m_YValues.GetCount())
				{
					return 0;
				}
				if ((start + dataCount) > (int)this.m_YValues.GetCount())
				{
					dataCount = (int)this.m_YValues.GetCount() - start;
				}
			}
			int replaced = (int)this.m_YValues.ReplaceArray(ref yValues, start, dataCount, false);
			if (bAddStatus && (this.m_SValues.GetCount() == this.m_YValues.GetCount()))
			{
				int replacedStatus = (int)this.m_SValues.ReplaceArray(ref status, start, dataCount, false);
				replaced = Math.Min(replacedStatus, replaced);
			}
			if (replaced > 0)
			{
				this.Update(CTrendObiator.eEventId.dataSyncChanged);
			}
			return replaced;
		}
		/// <summary>
		/// Gets the X value.
		/// </summary>
		public void GetXValue(ref double value)
		{
			CVariantValue<double> lastValue = new CVariantValue<double>(TypeCode.Empty);
			lastValue = (CVariantValue<double>)this.m_pXValues.LastValue();
			lastValue.GetValue(ref value);
		}
		/// <summary>
		/// Gets the X value.
		/// </summary>
		public void GetXValue(ref DateTime value)
		{
			CVariantValue<double> lastValue = new CVariantValue<double>(TypeCode.Empty);
			lastValue = (CVariantValue<double>)this.m_pXValues.LastValue();
			double value2 = 0;
			lastValue.GetValue(ref value2);
			value = DateTime.FromOADate(value2);
		}
		/// <summary>
		/// Gets the X value.
		/// </summary>
		public void GetXValue(ref long value)
		{
			CVariantValue<double> lastValue = new CVariantValue<double>(TypeCode.Empty);
			lastValue = (CVariantValue<double>)this.m_pXValues.LastValue();
			Double value2 = new Double();
			lastValue.GetValue(ref value2);
			value = (long)value2;
		}
		/// <summary>
		/// Sets the X value.
		/// </summary>
		public void SetXValue(double newValue)
		{
			m_TempXValue = new CVariantValue<double>(TypeCode.Empty);
			m_TempXValue.SetConvertValue(newValue);
			this.m_bXValueDone = true;
			this.m_ITrendSubObiator.Update(CTrendObiator.eEventId.setCurveValue);
		}
		/// <summary>
		/// Sets the X value.
		/// </summary>
		public void SetXValue(DateTime newValue)
		{
			double temp = newValue.ToOADate();
			m_TempXValue = new CVariantValue<double>(TypeCode.Double);
			m_TempXValue.SetConvertValue(temp);
			this.m_bXValueDone = true;
			this.m_ITrendSubObiator.Update(CTrendObiator.eEventId.setCurveValue);
		}
		/// <summary>
		/// Gets the Y value.
		/// </summary>
		public void GetYValue(ref double value)
		{
			CVariantValue<double> lastValue = new CVariantValue<double>(TypeCode.Empty);
			lastValue = (CVariantValue<double>)this.m_YValues.LastValue();
			lastValue.GetValue(ref value);
		}
		/// <summary>
		/// Gets the Y value.
		/// </summary>
		public void GetYValue(ref long value)
		{
			CVariantValue<double> lastValue = new CVariantValue<double>(TypeCode.Empty);
			lastValue = (CVariantValue<double>)this.m_YValues.LastValue();
			double value2 = new Double();
			lastValue.GetValue(ref value2);
			value = (long)value2;
		}
		/// <summary>
		/// Sets the Y value.
		/// </summary>
		public void SetYValue(double newValue)
		{
            m_TempYValue = new CVariantValue<double>(TypeCode.Empty);
            m_TempYValue.SetConvertValue(newValue);
		}
		/// <summary>
		/// Sets the Y value.
		/// </summary>
		public void SetYValue(long newValue)
		{
            m_TempYValue = new CVariantValue<double>(TypeCode.Empty);
            m_TempYValue.SetConvertValue(newValue);
            this.m_ITrendSubObiator.Update(CTrendObiator.eEventId.setCurveValue);
		}
		/// <summary>
		/// Gets the state.
		/// </summary>
		public int GetState()
		{
			if (this.m_SValues.GetCount() == 0)
			{
				return CStateEntry.GetDefaultValid();
			}
			CVariantValue<int> lastValue = new CVariantValue<int>(TypeCode.Empty);
			lastValue = (CVariantValue<int>)this.m_SValues.LastValue();
			int value = 0;
			lastValue.GetValue(ref value);
			return value;
		}
		/// <summary>
		/// Sets the state.
		/// </summary>
		public void SetState(int newValue)
		{
			m_TempStateValue = newValue;
			this.m_ITrendSubObiator.Update(CTrendObiator.eEventId.setCurveValue);
		}
		/// <summary>
		/// Gets the X offset.
		/// </summary>
		public double GetXOffset()
		{
			CVariantValue<double> object2 = this.m_pXValues.GetOffset();
			Double value = new Double();
			object2.GetValue(ref value);
			return value;
		}
		/// <summary>
		/// Sets the X offset.
		/// </summary>
		public void SetXOffset(double newValue)
		{
			CVariantValue<double> object2 = new CVariantValue<double>(TypeCode.Double);
			object2.SetValue(newValue);
			this.m_pXValues.SetOffset(object2);
		}
		/// <summary>
		/// Gets the X gain.
		/// </summary>
		public double GetXGain()
		{
			CVariantValue<double> object2 = this.m_pXValues.GetGain();
			Double value = new Double();
			object2.GetValue(ref value);
			return value;
		}
		/// <summary>
		/// Sets the X gain.
		/// </summary>
		public void SetXGain(double newValue)
		{
			CVariantValue<double > object2 = new CVariantValue<double>(TypeCode.Double);
			object2.SetValue(newValue);
			this.m_pXValues.SetGain(object2);
		}
		/// <summary>
		/// Gets the Y offset.
		/// </summary>
		public double GetYOffset()
		{
			CVariantValue<double > object2 = this.m_YValues.GetOffset();
			Double value = new Double();
			object2.GetValue(ref value);
			return value;
		}
		/// <summary>
		/// Sets the Y offset.
		/// </summary>
		public void SetYOffset(double newValue)
		{
			CVariantValue<double> object2 = new CVariantValue<double>(TypeCode.Double);
			object2.SetValue(newValue);
			this.m_YValues.SetOffset(object2);
		}
		/// <summary>
		/// Gets the Y gain.
		/// </summary>
		public double GetYGain()
		{
			CVariantValue<double> object2 = this.m_YValues.GetGain();
			Double value = new Double();
			object2.GetValue(ref value);
			return value;
		}
		/// <summary>
		/// Sets the Y gain.
		/// </summary>
		public void SetYGain(double newValue)
		{
			CVariantValue<double> object2 = new CVariantValue<double>(TypeCode.Double);
			object2.SetValue(newValue);
			this.m_YValues.SetGain(object2);
		}
		/// <summary>
		/// Gets the max data sets.
		/// </summary>
		public int GetMaxDataSets()
		{
			if (!this.IsCycle())
			{
				return 0;
			}
			return this.GetBound();
		}
		/// <summary>
		/// Sets the max data sets.
		/// </summary>
		public void SetMaxDataSets(int newValue)
		{
			this.SetBound(newValue);
			if (newValue == 0)
			{
				this.StopCycle();
			}
			else
			{
				this.StartCycle();
			}
			this.Refresh();
		}
		/// <summary>
		/// Gets the data range.
		/// </summary>
		public bool GetDataRange(ref CVariantValue<double> pXMin, ref CVariantValue<double> pXMax, ref CVariantValue<double> pYMin, ref CVariantValue<double> pYMax)
		{
			CVariantValueRange xRange = new CVariantValueRange();
			CVariantValueRange yRange = new CVariantValueRange();
			this.GetXYRange(ref xRange, ref yRange);
			pXMin = (CVariantValue<double>)xRange.GetMin();
			pXMax = (CVariantValue<double>)xRange.GetMax();
			pYMin = (CVariantValue<double>)yRange.GetMin();
			pYMax = (CVariantValue<double>)yRange.GetMax();
			return true;
		}
		/// <summary>
		/// Finds the min max X pos.
		/// </summary>
		public bool FindMinMaxXPos(int startPos, int endPos, ref int minPos, ref int maxPos)
		{
			int start = 0;
			if (endPos < startPos)
			{
				start = endPos;
				endPos = startPos;
				startPos = start;
			}
			if (startPos < 0 || endPos < 0)
			{
				this.m_pXValues.FindMinMax(ref minPos, ref maxPos);
			}
			else
			{
				this.m_pXValues.FindMinMax(startPos, endPos - startPos, ref minPos, ref maxPos);
			}
			return true;
		}
		/// <summary>
		/// Finds the min max Y pos.
		/// </summary>
		public bool FindMinMaxYPos(int startPos, int endPos, ref int minPos, ref int maxPos)
		{
			int start = 0;
			if (endPos < startPos)
			{
				start = endPos;
				endPos = startPos;
				startPos = start;
			}
			if (startPos < 0 || endPos < 0)
			{
				this.m_YValues.FindMinMax(ref minPos, ref maxPos);
			}
			else
			{
				this.m_YValues.FindMinMax(startPos, endPos - startPos, ref minPos, ref maxPos);
			}
			return true;
		}
		/// <summary>
		/// Gets the visible data count.
		/// </summary>
		public bool GetVisibleDataCount(ref int minPos, ref int maxPos)
		{
			this.GetCurXValueRange(ref minPos, ref maxPos);
			return true;
		}
		/// <summary>
		/// Determines whether the Temporay Y value is already set.
		/// </summary>
		public bool IsSetTempYValue()
		{
			return !m_TempYValue.IsEmpty; 
		}

        #endregion
    }

}
