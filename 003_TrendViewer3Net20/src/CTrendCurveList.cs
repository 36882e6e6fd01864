/*
 * Holds the trend's curves and keeps a second, priority-ordered list of them that sets the drawing
 * order. It derives each scale's data range from the union of the ranges of the curves on that
 * scale, and updates it when a curve's data, priority, type or Y scale changes. It also manages
 * shared X scales and the single curve used for XY display. Drawing runs in two passes over the
 * priority list, regions first and curves second, while hit tests walk the curves in list order.
 * Most lookups go through GetCurve and GetCurves4Scales, which filter curves by scale.
 */
using System;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
	internal class CTrendCurveList : CTrendObiatorList 
	{
		
		// Construction/Destruction
		internal CTrendCurveList()
			: base(enumObiatorClasses.CURVE_LIST, false)
		{
			// Both constructors repeat the field initializers; only the deleteAll flag passed to
			// the base differs.
			m_pXYCurve = null;
			m_BackColor = Color.FromArgb(255,255,255);
			m_ForeColor = Color.FromArgb(192,192,192);
			m_DrawCurveRegions = true;
		}

		internal CTrendCurveList(bool deleteAll)
			: base(enumObiatorClasses.CURVE_LIST, deleteAll)
		{
			m_pXYCurve = null;
			m_BackColor = Color.FromArgb(255, 255, 255);
			m_ForeColor = Color.FromArgb(192, 192, 192);
			m_DrawCurveRegions = true;
		}
		
		internal void Dispose()
		{
		}
						
		internal void CreateTestData(int count)
		{
			// Curve 0 gets a straight line over 0 to 100; every later curve is grown by count and
			// filled with its own sample of one shared sinus group.
			CTrendCurve pCurve = GetCurve(0);
			if(null != pCurve)
			{
				CCurveSimpleLine pSimpleLine = new CCurveSimpleLine(0.0, 100.0, 0.0, 100.0);
				CCurvePolynom pCurvePolynom = pSimpleLine;
				pCurve.CreateTestData(ref pCurvePolynom);
			}

			int nMaxCurves = GetCount();
			CCurveSinusGroup pCurveSinusGroup = 
				new CCurveSinusGroup
				(
				0.0, 100.0, 
				0.0, 100, nMaxCurves);

			for(int i = 1; i < nMaxCurves; i++)
			{
				pCurve = GetCurve(i);
				if(null != pCurve)
				{
					((CCurvePolynom)pCurveSinusGroup).SetSample(i);
					pCurve.Increase(count);
					CCurvePolynom pCurve1 = pCurveSinusGroup;
					pCurve.CreateTestData(ref pCurve1);
				}
			}
		}

		// Operations

		internal void ClearPriority()
		{
			// Rebuilds the priority list in plain list order with every priority reset to 0, so
			// earlier priority settings are lost.
			m_TrendCurvePriorityList.RemoveAll();
			int nMax = GetCount();
			for (int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				pCurve.SetPriority(0);
				CTrendObiator pObiator = pCurve;
				m_TrendCurvePriorityList.Add(pObiator, true);
			}
		}


		internal void DeleteCurves(int curves, ref CSubiator pSubiator)
		{

			int nMax = GetCount();
			// Curves are taken from the end, so with 5 curves and curves = 2, indices 4 and then 3
			// are removed; the fixed nMax keeps the earlier indices valid.
			if (curves > nMax)
				curves = nMax;  // limit to maximum (though it shouldn't happen)

			for (int i = 0; i < curves; i++)
			{
				// delete from the end of the list (earlier curves have high priority)
				CTrendCurve pCurve = GetCurve(nMax - 1 - i);
				// Each curve is deregistered from the subiator before it leaves the list, and the
				// priority list is rebuilt afterwards because it still refers to the removed
				// curves.
				pSubiator.Deregister(pCurve);
				CTrendObiator cto = pCurve;
				Remove(cto);
				pCurve = null;
			}

			ClearPriority();
		}

		internal void GetXRange(ref CVariantValueRange xRange)
		{
			// Expects at least one curve, because curve 0 is used unchecked as the starting range.
			CTrendCurve pCurve = GetCurve(0);
			bool bRangeSet = pCurve.GetXRange(ref xRange);

			CVariantValueRange rgCurveRange = new CVariantValueRange();

			// loop thru the curve's to find the
			// x range to fit all the curves
			for (int i = 1; i < GetCount(); i++)
			{
				pCurve = GetCurve(i);
				if (pCurve.GetXRange(ref rgCurveRange))
				{
					// bRangeSet records whether xRange holds anything yet; an empty bound is also
					// replaced. Example: curve 0 [10,50] and curve 1 [0,40] give [0,50].
					if (!bRangeSet)  // if there isn't already a range then copy it...
					{
						xRange.SetMin(rgCurveRange.GetMin());
						xRange.SetMax(rgCurveRange.GetMax());
						bRangeSet = true;
					}
					else  // ...otherwise expand to fit new range over the old
					{
						if (xRange.GetMin().IsEmpty || xRange.GetMin() > rgCurveRange.GetMin())
							xRange.SetMin(rgCurveRange.GetMin());

						if (xRange.GetMax().IsEmpty || xRange.GetMax() < rgCurveRange.GetMax())
							xRange.SetMax(rgCurveRange.GetMax());
					}
				}
			}
		}

		internal void GetYRange(ref CVariantValueRange yRange)
		{
			// Starts from curve 0's Y range and widens the min and max with every later curve that
			// reports a range.
			CTrendCurve pCurve = GetCurve(0);
			pCurve.GetYRange(ref yRange);

			CVariantValueRange rgCurveRange = new CVariantValueRange();

			// loop thru the curve's to find the
			// y range to fit all the curves
			for (int i = 1; i < GetCount(); i++)
			{
				CTrendCurve pCurve1 = GetCurve(i);
				if (pCurve1.GetYRange(ref rgCurveRange))
				{
					if (yRange.GetMin() > rgCurveRange.GetMin())
						yRange.SetMin(rgCurveRange.GetMin());

					if (yRange.GetMax() < rgCurveRange.GetMax())
						yRange.SetMax(rgCurveRange.GetMax());
				}
			}
		}

		internal void GetXYRange(ref CVariantValueRange xRange, ref CVariantValueRange yRange)
		{
			GetXRange(ref xRange);
			GetYRange(ref yRange);
		}

		internal CTrendCurve GetXYCurve()
		{
			return m_pXYCurve;
		}

		internal void SetSharedX(CTrendScale pXScale, bool enable)
		{
			// Collects the curves on the X scale and returns if there are none.
			CTrendCurveList temp = new CTrendCurveList(false);
			// First: Get CycleUpdateCurve's (we need cycle update curves for shared scales)
			if (0 == GetCurves4Scales(pXScale, null, false, ref temp))
				return;

			CTrendCurveList curveList = temp;

			// Second: Check cycle curves
			CTrendCurveList temp2 = new CTrendCurveList(false);
			// The length search uses only the curves whose arrays are not cycle curves, when any
			// exist; otherwise it uses all of the scale's curves.
			if (0 != temp.GetCycleCurves(false, ref temp2))
			{
				curveList = temp2;
			}

			// Third: Search for the curve with the greater array length
			CTrendCurve pMaxLenCurve = null;
			// When disabling, pMaxLenCurve stays null, so every curve's shared pointer is cleared.
			if (enable)
				pMaxLenCurve = curveList.GetCurveOfMaxLen((short)enumCurveArrayDefines.cadBoundSyncCount);

			// Fourth: Set shared pointer for each curve and check usability for XY in YScale
			for (int i = 0; i < temp.GetCount(); i++)
			{
				CTrendCurve pCurve = temp.GetCurve(i);
				pCurve.SetSharedX(ref pMaxLenCurve);
				CTrendScale pYScale = pCurve.GetYScale();
				pYScale.SetXYUsable(enable);
			}
		}

		internal void SetXYScale(CTrendScale pYScale)
		{
			if(null == pYScale)
			{
				m_pXYCurve = null;
				return;
			}

			CTrendCurve pCurve = null;

			// The loop does not break, so the last curve on the Y scale wins; if no curve matches,
			// the XY curve becomes null.
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pTmpCurve = GetCurve(i);
				if(pTmpCurve.GetYScale() == pYScale)
					pCurve = pTmpCurve;
			}
			m_pXYCurve = pCurve;
		}

		internal bool CheckYScaleAsXY(CTrendScale pYScale)
		{
			// First: Init Y Scale such that it is not usable for XY display
			pYScale.SetXYUsable(false);

			// Second: Get Curves for Y Scale
			CTrendCurveList curveList = new CTrendCurveList(false);
			if (0 == GetCurves4Scales(null, pYScale, false, ref curveList))
				return false;				// Not usable for XY

			// Third: Check whether there is more than one shared x scale in the scale curves
			CTrendScaleList saTrendScaleList = new CTrendScaleList();
			// GetXScales appends to the list, which starts empty here; the scale is usable only
			// when exactly one entry comes back and that X scale is shared.
			int c = curveList.GetXScales(ref saTrendScaleList);
			if (1 != c)
				return false;				// Not usable for XY

			CTrendScale pXScale = saTrendScaleList.GetScale(0);
			if(!pXScale.GetShared())
				return false;							// Not usable for XY

			// the Scale is usable
			pYScale.SetXYUsable(true);
			return true;
		}

		internal bool DataChanged(ref CTrendCurve pCurve)
		{
			CVariantValueRange preXYRange = new CVariantValueRange();
			CVariantValueRange preYRange = new CVariantValueRange();
			// These are the curve's own ranges; they are compared below with the ranges its scales
			// currently hold.
			pCurve.GetXYRange(ref preXYRange, ref preYRange);

			CTrendScale pScale;
			// A curve that moved between scales leaves its old scale recorded; that scale's range
			// is recomputed without it and the marker is cleared. This step does not affect the
			// return value.
			if (null != pCurve.GetOldXScale())
			{
				// update TrendXScale::m_rgXDataRange for old Trend X scale
				pScale = pCurve.GetOldXScale();
				UpdateXDataRange(ref pScale);
				pCurve.SetOldXScale(null);
				// No need to take care of XY flag of new scale,
				// because adding or removing curves is not supported
			}
			if (null != pCurve.GetOldYScale())
			{
				// update TrendYScale::m_rgYDataRange for old Trend Y scale
				pScale = pCurve.GetOldYScale();
				UpdateYDataRange(ref pScale);
				pCurve.SetOldYScale(null);
				// No need to take care of XY flag of new scale,
				// because adding or removing curves is not supported
			}

			CTrendScale pXScale = null;
			pXScale = pCurve.GetXScale();
			bool xRangeChanged = false;
			if (null != pXScale)
			{
				CVariantValueRange rgXRange = new CVariantValueRange();
				rgXRange = pXScale.GetDataRange();
				CVariantValue<double> minXValue = new CVariantValue<double>(TypeCode.Empty);
				minXValue.SetConvertValue(rgXRange.GetMin());
				CVariantValue<double> maxXValue = new CVariantValue<double>(TypeCode.Empty);
				maxXValue.SetConvertValue(rgXRange.GetMax());
				// Non-short-circuit OR: either bound differing marks the range as changed.
				xRangeChanged = (minXValue != preXYRange.GetMin() | maxXValue != preXYRange.GetMax());
			}

			CTrendScale pYScale = null;
			pYScale = pCurve.GetYScale();
			bool yRangeChanged = false;
			if (null != pYScale)
			{
				CVariantValueRange rgYRange = pYScale.GetDataRange();
				CVariantValue<double> minYValue = rgYRange.GetMin();
				CVariantValue<double> maxYValue = rgYRange.GetMax();
				yRangeChanged = (minYValue != preYRange.GetMin() | maxYValue != preYRange.GetMax());
			}

			// Returns false when both scales already match the curve, or when a recompute finds no
			// curves on the scale.
			if (!xRangeChanged && !yRangeChanged)
				return false;

			if(	xRangeChanged && 
				!UpdateXDataRange(ref pXScale))
				return false;

			if(	yRangeChanged && 
				!UpdateYDataRange(ref pYScale))
				return false;

			return true;
		}
		
		internal bool UpdateXDataRange(ref CTrendScale pXScale)
		{
			CVariantValueRange rgXRange = new CVariantValueRange();

			// init curve list with curves that belong to the Trend XScale
			CTrendCurveList curveArray = new CTrendCurveList();
			// A scale with no curves is reset to [0,0]; the non-empty check also guarantees that
			// GetXRange below finds a curve 0.
			if (0 == GetCurves4Scales(pXScale, null, false, ref curveArray))
			{
				rgXRange.SetMinMax(new CVariantValue<double>(0), new CVariantValue<double>(0));
				pXScale.SetDataRange(rgXRange);
				return false;
			}

			curveArray.GetXRange(ref rgXRange);
			pXScale.SetDataRange(rgXRange);

			return true;
		}

		internal bool UpdateYDataRange(ref CTrendScale pYScale)
		{
			CVariantValueRange rgYRange = new CVariantValueRange();

			// init curve list with curves that belong to the Trend YScale
			CTrendCurveList curveArray = new CTrendCurveList();
			if (0 == GetCurves4Scales(null, pYScale, false, ref curveArray))
			{
				rgYRange.SetMinMax(new CVariantValue<double>(0), new CVariantValue<double>(0));
				pYScale.SetDataRange(rgYRange);
				return false;
			}

			curveArray.GetYRange(ref rgYRange);
			pYScale.SetDataRange(rgYRange);

			return true;
		}

		/// <summary>
		/// Expects a non-empty priority list. The search assumes the list rises by priority, with
		/// equal priorities ordered by curve index.
		/// </summary>
		internal bool PriorityChanged(ref CTrendCurve pCurve)
		{
			int nReleasePos = -1;
			int nFindPos = -1;
			int nPriority = pCurve.GetPriority();

			int nMax = m_TrendCurvePriorityList.GetCount();
			CTrendCurve pTmpCurve = m_TrendCurvePriorityList.GetTData(nMax - 1);
			int nTmpPriority = pTmpCurve.GetPriority();
			int i = 0;

			// Example: priorities A0, B0, C2, D5 with B set to 3. The scan records B at 1 and
			// stops at D (5 ≥ 3), so nFindPos is 2 and Move gets target 2 and source 1.
			if(nPriority <= nTmpPriority)
			{
				for(; i < m_TrendCurvePriorityList.GetCount(); i++)
				{
					pTmpCurve = m_TrendCurvePriorityList.GetTData(i);
					if(pTmpCurve == pCurve)
						nReleasePos = i;
					else
					{
						int nCurPriority = pTmpCurve.GetPriority();
						if(	nCurPriority >= nPriority 
							&& !(nCurPriority == nPriority 
							&& pTmpCurve.GetIndex() < pCurve.GetIndex()))
						{
							nFindPos = i > 0 ? i - 1 : 0;
							break;
						}
					}
				}
			}
			// A priority above the last entry's priority goes to the last position.
			if(nFindPos == -1)
				nFindPos = nMax - 1;

			// continue searching the release position of the curve
			for(; nReleasePos == -1 && i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				pTmpCurve = m_TrendCurvePriorityList.GetTData(i);
				if(pTmpCurve == pCurve)
					nReleasePos = i;
			}

			if(nReleasePos == -1 || nFindPos == -1)
				return false;

			CTrendObiator pObiator = pCurve;
			return m_TrendCurvePriorityList.Move(nFindPos, ref pObiator, nReleasePos);
		}

		internal bool CurveTypeChanged(ref CTrendCurve pCurve)
		{
			enumCurveTypes type = pCurve.GetTypeTrendCurve();

			for(int i = 0; i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				CTrendCurve pTmpCurve = GetCurve(i);
				if(pTmpCurve != pCurve && pTmpCurve.GetYScale() == pCurve.GetYScale())
				{
					// A binary curve makes every other curve on its Y scale binary; a non-binary
					// one resets any binary curves on that scale.
					if(type == enumCurveTypes.tcBinary)
						pTmpCurve.SetBinary();
					else if(pTmpCurve.GetTypeTrendCurve() == enumCurveTypes.tcBinary)
						pTmpCurve.ResetBinary();
				}
			}
			return true;
		}

		internal bool CurveYScaleChanged(ref CTrendCurve pCurve)
		{
			enumCurveTypes type = enumCurveTypes.tcLinear;

			for(int i = 0; i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				CTrendCurve pTmpCurve = GetCurve(i);
				if(pTmpCurve != pCurve && pTmpCurve.GetYScale() == pCurve.GetYScale())
				{
					type = pTmpCurve.GetTypeTrendCurve();
					// Setting i to the count ends the loop at the first other curve on the same Y
					// scale, whose type is adopted.
					i = m_TrendCurvePriorityList.GetCount();
				}
			}

			// With no other curve on the scale, type stays linear, so a binary curve is reset.
			if(	pCurve.GetTypeTrendCurve() != enumCurveTypes.tcBinary 
				&& type == enumCurveTypes.tcBinary)
				pCurve.SetBinary();
			else if(pCurve.GetTypeTrendCurve() == enumCurveTypes.tcBinary 
				&& type != enumCurveTypes.tcBinary)
				pCurve.ResetBinary();
			return true;
		}

		internal void SetFloodEnabled(bool enable)
		{
			// set flood enable for the y scales
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				pCurve.SetFloodEnabled(enable);
			}
		}

		internal CTrendCurve GetCurve(int index)
		{
			CTrendObiator pObiator = m_ObjectList[index];
			// An empty slot or an object of another class yields null instead of a cast failure.
			if(pObiator == null || !CheckClassId(pObiator))
				return null;
			return (CTrendCurve)pObiator;
		}

		internal bool CurveValueAdded(CTrendCurve pCurve)
		{
			CTrendXScale pXScale = (CTrendXScale)pCurve.GetXScale();

			// Only curves on a shared X scale are collected here; for them, values are written
			// only once every enabled curve on that scale holds a temporary Y value.
			if(!pXScale.GetShared())
				return false;

			for(int i = 0; i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				CTrendCurve pTmpCurve = GetCurve(i);

				if(	pXScale == pTmpCurve.GetXScale()
					&& pTmpCurve.GetEnabled()
					&& !pTmpCurve.IsSetTempYValue())
					return false;
			}

			// All enabled curves on the scale then write their Y and state values together, and
			// the X value is written once, by the curve that added it.
			for(int i = 0; i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				CTrendCurve pTmpCurve = GetCurve(i);

				if(	pXScale == pTmpCurve.GetXScale()
					&& pTmpCurve.GetEnabled())
				{
					pTmpCurve.WriteYValueToArray();
					pTmpCurve.WriteStateValueToArray();
				}
			}

			pCurve.WriteXValueToArray();
			return true;
		}

		internal void Update()
		{
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				CTrendScale pXScale = pCurve.GetXScale();
				CTrendScale pYScale = pCurve.GetYScale();
				// A curve missing either scale has its state reset before it updates.
				if(null == pXScale || null == pYScale)
					pCurve.ResetState();
				pCurve.Update();
			}
		}

		internal void SetRegions(CCurveRegions regions)
		{
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				// Regions are matched to curves by list index.
				pCurve.SetRegion(regions[i]);
			}
		}

		internal void Draw(CTrendGraphics pdc)
		{
			//  Pass0: Draw the Curve Regions
			CTrendScale pXYYScale = m_pXYCurve == null ? null : m_pXYCurve.GetYScale();

			for(int i = 0; i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				CTrendCurve pCurve = m_TrendCurvePriorityList.GetTData(i);
				CCurveRegion pRegion = pCurve.GetRegion();
				// Pass 0 draws partition regions in the fore color, before any curve, so curves
				// are drawn over them.
				if(pRegion.GetDrawPartition())
				{
					pCurve.DrawRegion(pdc, m_ForeColor);
				}
			}
			
			//  Pass1: Draw the Trend Curves
			for(int i = 0; i < m_TrendCurvePriorityList.GetCount(); i++)
			{
				CTrendCurve pCurve = m_TrendCurvePriorityList.GetTData(i);
				// The XY curve and every curve on its Y scale are left out; each drawn curve gets
				// the XY curve.
				if(pCurve != m_pXYCurve && pXYYScale != pCurve.GetYScale())
					pCurve.Draw(pdc, m_pXYCurve);
			}
		}

		internal CTrendCurve HitTest(Point point, ref int item, ref int data, uint nFlags)
		{
			CTrendCurve pHitCurve = null;
			// item receives the hit state, not nCurItem, and -1 in both item and data means no
			// hit.
			item = -1;
			data = -1;

			int nCurData = 0, nCurItem = 0;
			bool bCurXTransformed = false;

			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				// sync curves; check while mouse move; doesn't take care for mouse button
				if (!pCurve.GetRulerViewSync())
				{
					int nState = pCurve.HitTest(point, ref nCurData, ref nCurItem, ref bCurXTransformed, nFlags);
					if (nState == (int)enumHitTestCurveState.cpOnCurvePos)
					{
						item = nState;
						data = nCurData;
						pHitCurve = pCurve;
					}
				}
				if (pCurve.IsActive())
				{
					int nState = pCurve.HitTest(point, ref nCurData, ref nCurItem, ref bCurXTransformed, nFlags);
					// Active curves win with any state at or above on-curve that is not below the
					// current state, so on a tie the later curve wins.
					if (nState >= (int)enumHitTestCurveState.cpOnCurvePos && nState >= item)
					{
						item = nState;
						data = nCurData;
						pHitCurve = pCurve;
					}
				}
			}
			
			return pHitCurve;
		}

		internal int GetScales(ref CTrendScaleList scaleList)
		{
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
                CTrendObiator pTrendObiator1 = pCurve.GetXScale();
                CTrendObiator pTrendObiator2 = pCurve.GetYScale();
                // The X and Y scales of every curve are appended, and the count returned includes
                // entries the list already held.
                scaleList.Add(pTrendObiator1, true);
                scaleList.Add(pTrendObiator2, true);
			}
			return scaleList.GetCount();
		}

		internal int HitTest(Point point, ref CTrendScaleList scaleList)
		{
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				if(pCurve.IsActive())
				{
					CCurveRegion pRegion = pCurve.GetRegion();
					// The first active curve whose region contains the point returns the scales of
					// all curves, not just its own.
					if(pRegion.PtInRect(point))
					{
						return GetScales(ref scaleList);
					}
				}
			}
			return 0;
		}

		
		internal void Register(CSubiator pSubiator)
		{
			Register(pSubiator, 0);
		}
		internal void Register(CSubiator pSubiator, int first)
		{
			// first lets registration start partway through the list.
			for(int i = first; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
                CObsleague pObsleague = pCurve;
                pSubiator.Register(pObsleague);
			}
		}

		internal int GetEnabledCount()
		{
			int nCount = 0;
			for(int i = 0; i < GetCount(); i++)
			{
				CTrendCurve pCurve = GetCurve(i);
				if(pCurve.GetEnabled())
					nCount++;
			}
			return nCount;
		}

		// Accesobjects

		internal Color GetBackColor()
		{
			return m_BackColor;
		}

		internal void SetBackColor(Color color)
		{
			m_BackColor = color;
		}

		internal Color GetForeColor()
		{
			return m_ForeColor;
		}

		internal void SetForeColor(Color color)
		{
			m_ForeColor = color;
		}

		internal bool GetDrawCurveRegions()
		{
			return m_DrawCurveRegions;
		}

		internal void SetDrawCurveRegions(bool newValue)
		{
			m_DrawCurveRegions = newValue;
		}

		internal void XScaleTimeZoneChanged(CTrendScale pXScale)
		{
			CTrendCurveList curveList = new CTrendCurveList();
			if (0 == GetCurves4Scales(pXScale, null, false, ref curveList))
				return;

			// Each curve's data is recalculated and switched to the scale's time zone before a
			// dataChanged update is raised.
			for (int k = 0; k < curveList.GetCount(); k++)
			{
				CTrendCurve pCurve = curveList.GetCurve(k);
				CTrendArray pData = pCurve.GetData();			 
				pData.ReCalcTimeZoneValues(pXScale.GetTimeZoneInfo(), true);
				pData.SetDisplayTimeZoneInfo(pXScale.GetTimeZoneInfo());
				pData.Update(CTrendObiator.eEventId.dataChanged);
			}
		}

		internal void SetToolTipWindow(CTrendCurve pDestCurve, CTooltip newValue)
		{
			// A null curve is ignored.
			if (null != pDestCurve) 
				pDestCurve.SetToolTipWindow(newValue);
		}

        // -- Private Helping Methods

        private int GetCurves4Scales(CTrendScale pXScale, CTrendScale pYScale,
            bool and, ref CTrendCurveList curveList)
        {
            // The target list is cleared first, so the return value counts only the matching
            // curves.
            curveList.RemoveAll();
            // With only one scale given, AND mode falls back to OR; for example an X scale with a
            // null Y scale selects every curve on that X scale.
            if (null == pXScale || null == pYScale)
                and = false; // change operation mode to logical OR -> we need at least one valid scale
            for (int i = 0; i < GetCount(); i++)
            {
                CTrendCurve pTmpCurve = GetCurve(i);
                bool bXScale = (null != pXScale) && pXScale == pTmpCurve.GetXScale();
                bool bYScale = (null != pYScale) && pYScale == pTmpCurve.GetYScale();
                bool bCondition = (and && bXScale && bYScale) || (!and && (bXScale || bYScale));
                if (bCondition)
                {
                    CTrendObiator pTrendObiator = pTmpCurve;                    
                    curveList.Add(pTrendObiator, true);                    
                }
            }
            return curveList.GetCount();
        }

        private int GetXScales(ref CTrendScaleList scaleList)
        {
            // Appends without clearing, so the count includes what the caller's list already held.
            for (int i = 0; i < GetCount(); i++)
            {
                CTrendCurve pCurve = GetCurve(i);
                CTrendObiator pTrendObiator = pCurve.GetXScale();
                scaleList.Add(pTrendObiator, true);
            }
            return scaleList.GetCount();
        }
        
        private int GetYScales(ref CTrendScaleList scaleList)
        {
            for (int i = 0; i < GetCount(); i++)
            {
                CTrendCurve pCurve = GetCurve(i);
                CTrendObiator pTrendObiator = pCurve.GetYScale();
                scaleList.Add(pTrendObiator, true);
            }
            return scaleList.GetCount();
        }
        
        private int GetCycleCurves(bool isCycle, ref CTrendCurveList curveList)
        {
            for (int i = 0; i < GetCount(); i++)
            {
                CTrendCurve pCurve = GetCurve(i);
                CCurveArray pCurveArray = pCurve.GetCurveArray();
                // Appends every curve whose array's cycle flag equals isCycle.
                if (pCurveArray.IsCycle() == isCycle)
                {
                    CTrendObiator pTrendObiator = pCurve;                    
                    curveList.Add(pTrendObiator, true);
                }
            }
            return curveList.GetCount();
        }

        private CTrendCurve GetCurveOfMaxLen()
        {
            // The default length measure is the sync count.
            return GetCurveOfMaxLen((short)enumCurveArrayDefines.cadSampleCount);
            
        }
        
        private CTrendCurve GetCurveOfMaxLen(short type)
        {
            CTrendCurve pCurveMax = null;
            int iCurrentLenMax = 0;
            for (int i = 0; i < GetCount(); i++)
            {
                CTrendCurve pCurve = GetCurve(i);
                CCurveArray pCurveArray = pCurve.GetCurveArray();
                int len = 0;
                if (type == (short)enumCurveArrayDefines.cadSampleCount)
                    len = pCurveArray.GetSyncCount();
                else if (type == (short)enumCurveArrayDefines.cadSyncSize)
                    len = pCurveArray.GetSize();
                else
                    len = pCurveArray.GetBound();

                // Strictly greater, so the first longest curve wins on a tie, and if every length
                // is zero the result is null.
                if (len > iCurrentLenMax)
                {
                    pCurveMax = pCurve;
                    iCurrentLenMax = len;
                }
            }
            return pCurveMax;
        }
	

        // -- Member attributes
        private CTrendCurvePrioList m_TrendCurvePriorityList = new CTrendCurvePrioList(eIndexType.idtCurve);
        /// <summary>
        /// Set by SetXYScale; Draw leaves it and its Y scale's curves out and passes it to every
        /// other curve.
        /// </summary>
        private CTrendCurve m_pXYCurve;
        private Color m_BackColor = Color.FromArgb(255, 255, 255);
        private Color m_ForeColor = Color.FromArgb(192, 192, 192);
        private bool m_DrawCurveRegions = true;
           
	}
};
