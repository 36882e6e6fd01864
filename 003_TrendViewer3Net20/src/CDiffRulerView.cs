/*
 * Shows two rulers at once: the inherited m_Center as index 0 and m_DCenter as index 1. HitTest
 * records the grabbed ruler in m_pCenter, and later SetPosition calls with index -1 move that
 * ruler and keep m_pCenter on it. UpdateValues writes the readings for m_Center into the inherited
 * legend and those for m_DCenter into the second set m_Values, which Create links to that legend.
 */
using System.Drawing;

using LANTAVIA.Libraries.Core;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
  internal class CDiffRulerView : CRulerView
  {
    // DiffRuler center  
    private Point m_DCenter = Point.Empty;

    // temporary 
    private Point m_pCenter = Point.Empty;

    private void Swap()
    {
      if (m_RulerType == enumRulerStyle.rsHorizontalRuler)
      {
        if (m_Center.Y > m_DCenter.Y)
        {
          int y = m_Center.Y;
          m_Center.Y = m_DCenter.Y;
          m_DCenter.Y = y;
        }
      }
      else if (m_RulerType == enumRulerStyle.rsVerticalRuler)
      {
        if (m_Center.X > m_DCenter.X)
        {
          int x = m_Center.X;
          m_Center.X = m_DCenter.X;
          m_DCenter.X = x;
        }
      }
    }

    /// <summary>
    /// Checked before IsUpper, so when both rulers share a position the index-0 ruler is taken.
    /// </summary>
    private bool IsLower()
    {
      return m_pCenter == m_Center;
    }

    private bool IsUpper()
    {
      return m_pCenter == m_DCenter;
    }

    /// <summary>
    /// A horizontal ruler reads Y values and a vertical one reads X values. The &amp;= runs both
    /// updates and yields true only when both succeed. Any other ruler style returns false.
    /// </summary>
    protected internal override bool UpdateValues()
    {
      bool b = false;

      if (m_RulerType == enumRulerStyle.rsHorizontalRuler)
      {
        b = SetYValues(m_Center, m_pLegendWnd);
        b &= SetYValues(m_DCenter, m_Values);
      }
      else if (m_RulerType == enumRulerStyle.rsVerticalRuler)
      {
        b = SetXValues(m_Center, m_pLegendWnd);
        b &= SetXValues(m_DCenter, m_Values);
      }

      return b;
    }

    private CLegendValues m_Values = new CLegendValues();

    internal CDiffRulerView(int classId)
      : base(classId)
    {
      m_DCenter.X = -1;
      m_DCenter.Y = -1;
      m_pCenter = Point.Empty;
    }

    internal bool Create(CTrendScaleList pScaleList, CTrendCurveList pCurveList)
    {
      base.Create(pScaleList, pCurveList);
      m_Values.Create((CLegendValues)m_pLegendWnd);

      return true;
    }
    internal Point GetPosition()
    {
      return GetPosition(-1);
    }

    /// <summary>
    /// Index 0 and 1 pick a ruler. Any other index returns the grabbed ruler, or m_Center while
    /// m_pCenter still equals Point.Empty.
    /// </summary>
    internal override Point GetPosition(int index)
    {
      if (index == 0)
        return m_Center;
      else if (index == 1)
        return m_DCenter;
      else
      {
        if (m_pCenter != Point.Empty)
          return m_pCenter;

        return m_Center;
      }
    }

    internal void SetPosition(Point point)
    {
      SetPosition(point, -1);
    }

    /// <summary>
    /// Index 0 or 1 moves that ruler directly, and index -1 moves whichever ruler m_pCenter
    /// matches. m_pCenter then takes the new point, so the next drag step still matches. Example:
    /// m_Center (10,0), m_DCenter (50,0), m_DCenter grabbed; SetPosition((60,0), -1) moves
    /// m_DCenter and m_pCenter to (60,0).
    /// </summary>
    internal override void SetPosition(Point point, int index)
    {
      if (index == 0)
        m_Center = point;
      else if (index == 1)
        m_DCenter = point;

      if (m_pCenter != Point.Empty)
      {
        if (index == -1)
        {
          if (IsLower())
            m_Center = point;
          else if (IsUpper())
            m_DCenter = point;
        }
        m_pCenter = point;
      }
    }

    internal override short GetType()
    {
      return 2;
    }

    /// <summary>
    /// Returns 0 or 1, the indices GetPosition and SetPosition use, and records the hit ruler in
    /// m_pCenter, testing m_Center first. On a miss, m_pCenter keeps its previous value.
    /// </summary>
    internal override int HitTest(Point point, CRectEx rect)
    {
      int b = base.HitTest(point, rect);

      if (b == -1)
      {
        return -1;
      }

      if (HitTest(point, m_Center, rect))
      {
        m_pCenter = m_Center;
        return 0;
      }

      if (HitTest(point, m_DCenter, rect))
      {
        m_pCenter = m_DCenter;
        return 1;
      }

      return -1;
    }

    internal override void Draw(CTrendGraphics pdc, CRectEx rect, CRectEx trendRect)
    {
      if (m_RulerType == enumRulerStyle.rsNoRuler || !IsActive())
      {
        return;
      }

      DrawRuler(pdc, m_Center, rect, trendRect);
      DrawRuler(pdc, m_DCenter, rect, trendRect);
    }

    /// <summary>
    /// Index 0 places m_Center; every other index, including -1, places m_DCenter.
    /// </summary>
    public override void SetScValue(CTrendScale pScale, CVariantValue<double> value, int index)
    {
      if (index == 0)
      {
        GetPosition(pScale, value, ref m_Center);
        return;
      }
      GetPosition(pScale, value, ref m_DCenter);
      return;
    }
  }
}
