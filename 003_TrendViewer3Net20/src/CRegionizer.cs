/*
 * This is the shared base for trend-window layout. It owns every computed region (trend, curve,
 * curve window, scales, buttons, legend) and one curve, scale and legend regionizer chosen by view
 * type. Calculate sets the trend region and lets the legend take its share. It then calls the
 * view-specific CalcCurveScale to place the scales and curves, and finally places the curve
 * buttons either inside the scale legends or above the curves. Most other members forward straight
 * to the shared region data.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;


namespace TrendViewer3.Net20
{
    internal abstract class CRegionizer
    {
        private CRegionData m_RegionData = new CRegionData();
        /// <summary>
        /// The legend regionizer shrinks the trend area, and CalcCurveScale then lays out within
        /// what is left.
        /// </summary>
        private CRectEx m_TrendRegion = new CRectEx(); //the whole region of the trendwindow
        private CCurveRegion m_CurveRegion = new CCurveRegion(); //the virtual region of the Curve, that also may contain a ruler (followes scalegroup-entrys)
        
        private CRectEx m_CurveWindow = new CRectEx(); //is the window for fixed scaling for fixed windows or total curve size for autoscaling windows(changes with ScaleGroups)
        private CCurveRegions m_CurveRegions = new CCurveRegions();  //regions of the curves
        private CScaleRegions m_ScaleRegions = new CScaleRegions();

        private CButtonRegions m_CurveButtonRegions = new CButtonRegions();
        private CButtonRegions m_FMButtonRegions = new CButtonRegions();
        private CButtonRegions m_ScaleButtonRegions = new CButtonRegions();
        private CButtonRegions m_SizeButtonRegions = new CButtonRegions();

        private CLegendRegion m_LegendRegion = new CLegendRegion();

        /// <summary>
        /// These three are created once in the constructor, chosen by view type, and are released
        /// by Dispose.
        /// </summary>
        private CCurveRegionizer m_pCurveRegionizer;
        private CScaleRegionizer m_pScaleRegionizer;
        private CLegendRegionizer m_pLegendRegionizer;

        internal CRegionizer(short type, CRectEx curveRect) : this(type, curveRect, null)
        {
        }

        internal CRegionizer(short type, CRectEx curveRect, CRegionData regionData)
        {
            // The trend region stays empty until Calculate sets it.
            m_TrendRegion = new CRectEx(0, 0, 0, 0); //.the whole region of the trendwindow
            m_CurveWindow = new CRectEx(curveRect.X, curveRect.Y, curveRect.Width, curveRect.Height);

            m_ScaleRegions = new CScaleRegions(33);
            m_CurveRegions = new CCurveRegions(33);

            m_CurveButtonRegions = new CButtonRegions(33);
            m_FMButtonRegions = new CButtonRegions(33);
            m_ScaleButtonRegions = new CButtonRegions(33);
            m_SizeButtonRegions = new CButtonRegions(33);

            m_LegendRegion = new CLegendRegion();

            // Only the scale regionizer depends on the view type. Fixed windows get
            // CFixWindowScaleRegionizer, and every other type, including unknown ones, gets the
            // classic one.
            switch (type)
            {
                case (short)enumCurveViewTypes.cvt_Classic:
                    m_pCurveRegionizer = new CCurveRegionizer();//the virtual region of the Curve, that also may contain a ruler (followes scalegroup-entrys)
                    m_pScaleRegionizer = new CClassicScaleRegionizer();
                    m_pLegendRegionizer = new CLegendRegionizer();
                    break;
                case (short)enumCurveViewTypes.cvt_FixWindow:
                    m_pCurveRegionizer = new CCurveRegionizer();//the virtual region of the Curve, that also may contain a ruler (followes scalegroup-entrys)
                    m_pScaleRegionizer = new CFixWindowScaleRegionizer();
                    m_pLegendRegionizer = new CLegendRegionizer();
                    break;
                default:
                    m_pCurveRegionizer = new CCurveRegionizer();//the virtual region of the Curve, that also may contain a ruler (followes scalegroup-entrys)
                    m_pScaleRegionizer = new CClassicScaleRegionizer();
                    m_pLegendRegionizer = new CLegendRegionizer();
                    break;
            }
            m_pScaleRegionizer.SetViewType(type);

            // A null regionData keeps the default instance created by the field initializer.
            if (regionData != null)
                m_RegionData = regionData;
        }

        internal void Dispose()
        {
            // Dispose only drops the references. Afterwards GetLegendRegionCell still answers,
            // with an empty rectangle, because of its null check.
            if (m_pCurveRegionizer != null)
            {
                m_pCurveRegionizer = null;
            }
            if (m_pScaleRegionizer != null)
            {
                m_pScaleRegionizer = null;
            }
            if (m_pLegendRegionizer != null)
            {
                m_pLegendRegionizer = null;
            }
        }

        internal CRectEx GetLegendRegionCell(int index)
        {
            CRectEx legendRect = new CRectEx(0,0,0,0);
            if (m_pLegendRegionizer != null)
                legendRect = m_pLegendRegionizer.GetLegendRegionCell(index);
            return legendRect;
        }

        /// <summary>
        /// Derived views implement this to place scales and curves. On entry scaleCurveRegion is
        /// the trend rectangle left after the legend.
        /// </summary>
        internal abstract void CalcCurveScale(ref CRectEx scaleCurveRegion, CBitmask groupMask, CTrendCurveList curveList, CTrendScaleList scaleList, CButtonList pButtonList);
        //this method is overridden
        internal CRectEx GetTrendRegion()
        {
            // Callers receive Clone() rather than the field, while SetTrendRegion stores the
            // rectangle it is given.
            return m_TrendRegion.Clone();
        }

        internal void SetTrendRegion(CRectEx newRect)
        {
            m_TrendRegion = newRect;

        }

        /// <summary>
        /// This returns the same instance as GetRegionData.
        /// </summary>
        internal CRegionData GetRegionData1()
        {
            return m_RegionData;
        }
        internal void SetRegionData1(CRegionData rDatas)
        {
            m_RegionData = rDatas;
        }
        internal CRegionData GetRegionData()
        {
            return m_RegionData;
        }


        /// <summary>
        /// This hands out Clone() of the stored region. The derived CalcCurveScale methods edit
        /// what they get and store it back through SetCurveRegion.
        /// </summary>
        internal CCurveRegion GetCurveRegion()
        {
            return m_CurveRegion.Clone();
        }

        internal void SetCurveRegion(CCurveRegion region)
        {
            m_CurveRegion = region;
        }

        internal CCurveRegions GetCurveRegions()
        {
            return m_CurveRegions.Clone();
        }


        internal void SetCurveRegions(CCurveRegions regions)
        {
            m_CurveRegions = regions;
        }


        /// <summary>
        /// Unlike the curve getters, the scale, button and legend getters return the fields
        /// themselves, so the regionizers fill them in place.
        /// </summary>
        internal CScaleRegions GetScaleRegions()
        {
            return m_ScaleRegions;
        }

        internal CButtonRegions GetCurveButtonRegions()
        {
            return m_CurveButtonRegions;
        }

        internal CButtonRegions GetFMButtonRegions()
        {
            return m_FMButtonRegions;
        }

        internal CButtonRegions GetScaleButtonRegions()
        {
            return m_ScaleButtonRegions;
        }

        internal CButtonRegions GetSizeButtonRegions()
        {
            return m_SizeButtonRegions;
        }

        internal CLegendRegion GetLegendRegion()
        {
            return m_LegendRegion;
        }

        internal CCurveRegionizer GetCurveRegionizer()
        {
            return m_pCurveRegionizer;
        }

        internal CScaleRegionizer GetScaleRegionizer()
        {
            return m_pScaleRegionizer;
        }
        internal CLegendRegionizer GetLegendRegionizer()
        {
            return m_pLegendRegionizer;
        }


        /// <summary>
        /// These accessors, down to GetFontSize, read or write the shared region data and change no
        /// layout until the next Calculate.
        /// </summary>
        internal bool GetFixedFont()
        {
            return m_RegionData.GetFixedFont();
        }

        internal void SetFixedFont(bool enable)
        {
            m_RegionData.SetFixedFont(enable);
        }


        internal void SetFixedFontSize(int size)
        {
            m_RegionData.SetFixedFontSize(size);
        }
        internal bool GetOverviewBars()
        {
            return m_RegionData.GetOverviewBars();
        }

        internal void SetOverviewBars(bool enable)
        {
            m_RegionData.SetOverviewBars(enable);
        }

        internal bool GetScaleLegends()
        {
            return m_RegionData.GetScaleLegends();
        }

        internal void SetScaleLegends(bool enable)
        {
            m_RegionData.SetScaleLegends(enable);
        }

        internal bool GetRotated()
        {
            return m_RegionData.GetRotated();
        }

        internal void SetRotated(bool enable)
        {
            m_RegionData.SetRotated(enable);
        }


        internal double GetFontScaleFactor()
        {
            return m_RegionData.GetFontScaleFactor();
        }

        internal void SetFontScaleFactor(double factor)
        {
            m_RegionData.SetFontScaleFactor(factor);
        }


        internal double GetScaleWidthFactor()
        {
            return m_RegionData.GetScaleWidthFactor();
        }

        internal void SetScaleWidthFactor(double factor)
        {
            m_RegionData.SetScaleWidthFactor(factor);
        }


        internal double GetMarginFactor(int index)
        {
            return m_RegionData.GetMarginFactor (index);
        }

        internal void SetMarginFactor(int index, double factor)
        {
            m_RegionData.SetMarginFactor(index, factor);
        }


        /// <summary>
        /// The margin factors are overwritten with the margins that GetMaxScaleMargin derives from
        /// the current scales.
        /// </summary>
        internal void CalcScaleMargin(CTrendScaleList scaleList)
        {
            CRectDbl margin = GetMaxScaleMargin(scaleList);
            m_RegionData.SetMarginFactor(margin);
        }


        /// <summary>
        /// Left and right scales keep the top and bottom margin factors, and first and bottom
        /// scales keep the left and right ones. Margins on an axis without such scales stay 0. For
        /// example, with scales only on the left, the result keeps the top and bottom factors and
        /// has left and right at 0. An empty list gives all zeros.
        /// </summary>
        internal CRectDbl GetMaxScaleMargin(CTrendScaleList scaleList)
        {

            CRectDbl _margin = new CRectDbl(0, 0, 0, 0);
            CRectDbl factorMargin = m_RegionData.GetMarginFactor();


            for (int index = 0; index < scaleList.GetCount(); index++)
            {
                CTrendScale scale = scaleList.GetScale(index);
                CScalePosition position = scale.GetPosition();
                CScalePosition.eScaleGroup group = CScalePosition.eScaleGroup.sgInvalid;
                short _col = 0;
                short _row = 0;
                position.GetViewPosition(ref group, ref _col, ref _row);

                if ((group == CScalePosition.eScaleGroup.sgLeft) | (group == CScalePosition.eScaleGroup.sgRight))
                {
                    _margin.SetTop(System.Math.Max(_margin.GetTop(), factorMargin.GetTop()));
                    _margin.SetBottom(System.Math.Max(_margin.GetBottom(), factorMargin.GetBottom()));
                }
                else if ((group == CScalePosition.eScaleGroup.sgFirst) | (group == CScalePosition.eScaleGroup.sgBottom))
                {

                    _margin.SetLeft(System.Math.Max(_margin.GetLeft(), factorMargin.GetLeft()));
                    _margin.SetRight(System.Math.Max(_margin.GetRight(), factorMargin.GetRight()));
                }
            }


            return _margin;
        }

        internal enumCurveButtons GetCurveButtons()
        {
            return m_RegionData.GetCurveButtons();
        }

        internal void SetCurveButtons(enumCurveButtons style)
        {
            m_RegionData.SetCurveButtons(style);
        }


        internal bool GetCalculateFont()
        {
            return m_RegionData.GetCalculateFont();
        }

        internal void SetCalculateFont(bool enable)
        {
            m_RegionData.SetCalculateFont(enable);
        }
        internal Point GetPrintOffset()
        {
            return m_RegionData.GetPrintOffset();
        }

        internal void SetPrintOffset(Point offSet)
        {
            m_RegionData.SetPrintOffset(offSet);
        }

        internal bool IsLeft()
        {
            return m_RegionData.IsLeft();
        }
        internal bool IsTop()
        {
            return m_RegionData.IsTop(); ;
        }
        internal bool IsRight()
        {
            return m_RegionData.IsRight();
        }
        internal bool IsBottom()
        {
            return m_RegionData.IsBottom();
        }
        internal bool IsVisible()
        {
            return m_RegionData.IsVisible();
        }

        internal enumPrintLegendStyles GetLegendPos()
        {
            //Printing
            return m_RegionData.GetLegendPos();
        }
        internal void SetLegendPos(enumPrintLegendStyles legendPos)
        {
            //Printing
            m_RegionData.SetLegendPos(legendPos);
        }
        internal Size GetLegendCellSize()
        {
            return m_RegionData.GetLegendCellSize();
        }

        internal void SetLegendCellSize(Size cellSize)
        {
            m_RegionData.SetLegendCellSize(cellSize);
        }


        internal int GetFontSize()
        {
            return m_RegionData.GetFontSize();
        }

        /// <summary>
        /// A non-positive width or height is rejected and leaves the window unchanged. For example,
        /// left 10, top 20, width 300, height 200 give right 310 and bottom 220.
        /// </summary>
        internal bool SetCurveRect(int left, int top, int width, int height)
        {
            if ((width <= 0) | (height <= 0))
                return false;
            m_CurveWindow.Top = top;
            m_CurveWindow.Bottom = top + height;
            m_CurveWindow.Left = left;
            m_CurveWindow.Right = left + width;

            return true;
        }


        internal CRectEx GetCurveRect()
        {
            return m_CurveWindow.Clone() ;
        }




        /// <summary>
        /// The whole layout runs in a fixed order: legend, then scales and curves, then curve
        /// buttons. Each step uses the rectangles the step before it produced.
        /// </summary>
        internal bool Calculate(ref CRectEx trendRect, CBitmask groupMask, CTrendCurveList curveList, CTrendScaleList scaleList, ref CButtonList pButtonList)
        {
            SetTrendRegion(trendRect);
            CLegendRegionizer pLegendRegionizer = GetLegendRegionizer();
            CRegionData regionData = this.GetRegionData();

            // This is taken before CalcCurveScale runs, so the curve bounds used below are the
            // ones from before this layout pass.
            CCurveRegion curveRegion = this.GetCurveRegion();
            CLegendRegion legendRect = GetLegendRegion();

            // The legend may shrink trendRect, which is passed by ref, before the scales and
            // curves are fitted into it.
            pLegendRegionizer.Calculate(curveList, ref regionData,ref trendRect,ref legendRect);

            CRectEx curveScaleRegion = new CRectEx(0, 0, 0, 0);
            curveScaleRegion = trendRect.Clone();
            CalcCurveScale(ref curveScaleRegion, groupMask, curveList, scaleList, pButtonList);

            CButtonRegions curveButtonRegion = this.GetCurveButtonRegions();
            CRectEx curveregion = new CRectEx(curveRegion.Left, curveRegion.Top, curveRegion.Right, curveRegion.Bottom);


            // Buttons are drawn inside the scales only when that style is chosen and the scale
            // legends actually have width; in that case the scale regions are re-applied to the
            // scale list afterwards. Otherwise the buttons are placed above the curves.
            if ((regionData.GetCurveButtons() == enumCurveButtons.cbScale) && (this.GetScaleRegionizer().LegendWidth() > 0))
            {
                CScaleRegions scaleRegions = this.GetScaleRegions();
                this.GetScaleRegionizer().CalcButtonScale(curveScaleRegion, curveList, scaleList, ref curveButtonRegion, ref scaleRegions, regionData);
                scaleList.SetRegions(this.GetScaleRegions(), this.GetTrendRegion(), curveregion);
            }
            else
            {
                this.GetScaleRegionizer().CalcButtonTop(GetScaleRegionizer().GetInnerRect(),trendRect, curveList, regionData, ref curveButtonRegion, this.GetScaleRegions());
            }


            // The curve button list receives the regions only after the button layout has filled
            // them.
            CTrendButtonList CurveButtonTclList = pButtonList.GetCurveButtonList();
            CurveButtonTclList.SetButtonRegion(this.GetCurveButtonRegions());

            return true;
        }
    }
}
