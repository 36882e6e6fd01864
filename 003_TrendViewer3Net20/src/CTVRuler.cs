/*
 * Exposes a ruler to COM clients as a thin wrapper around a CLegendView. Each property and method
 * forwards to the attached ruler, unwrapping scale and curve wrappers with GetObject and
 * converting CVariantValue<double> values to and from plain doubles. While no ruler is attached,
 * getters return fixed defaults and setters do nothing, so a detached wrapper raises no error.
 */
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
  [System.Runtime.InteropServices.ComVisible(true)]
  public class CTVRuler
  {
    private CLegendView m_pRuler;

    /// <summary>
    /// Leaves the wrapper detached; the internal constructor attaches a ruler on creation.
    /// </summary>
    private CTVRuler()
    {
      m_pRuler = null;
    }

    internal CTVRuler(ref CLegendView ruler)
    {
      this.Attach(ref ruler);
    }

    internal void Dispose()
    {
    }

    internal void Attach(ref CLegendView pRuler)
    {
      m_pRuler = pRuler;
    }

    internal CLegendView GetObject()
    {
      return m_pRuler;
    }

    /// <summary>
    /// The detached default is true, as it is for Visible; ViewType falls back to rsNoRuler and
    /// LineStyle to null.
    /// </summary>
    public bool CustomStyle
    {
      get
      {
        if (m_pRuler != null)
        {
          return m_pRuler.GetCustomStyle();
        }

        return true;
      }
      set
      {
        if (m_pRuler != null)
        {
          m_pRuler.SetCustomStyle(value);
        }
      }
    }

    public enumRulerStyle ViewType
    {
      get
      {
        if (m_pRuler != null)
        {
          return m_pRuler.GetViewType();
        }

        return enumRulerStyle.rsNoRuler;
      }
      set
      {
        if (m_pRuler != null)
        {
          m_pRuler.SetViewType(value);
        }
      }
    }

    public bool Visible
    {
      get
      {
        if (m_pRuler != null)
        {
          return m_pRuler.GetVisible();
        }

        return true;
      }
      set
      {
        if (m_pRuler != null)
        {
          m_pRuler.SetVisible(value);
        }
      }
    }

    public CTVLineStyle LineStyle
    {
      get
      {
        if (m_pRuler != null)
        {
          // Each read builds a new CTVLineStyle around the ruler's current line style.
          CLineStyle ls = m_pRuler.GetLineStyle();
          CTVLineStyle pLneRule = new CTVLineStyle(ref ls);
          return pLneRule;
        }

        return null;
      }
      private set
      {
      }
    }

    /// <summary>
    /// Reports true, with pX and pY left as passed, when no ruler is attached.
    /// </summary>
    public bool GetPosition(ref int pX, ref int pY)
    {
      if (m_pRuler != null)
      {
        bool retVal = m_pRuler.GetPosition(ref pX, ref pY);
        return retVal;
      }

      return true;
    }

    public bool SetPosition(int x, int y)
    {
      if (m_pRuler != null)
      {
        return m_pRuler.SetPosition(x, y);
      }

      return true;
    }

    /// <summary>
    /// bInRange passes straight through to the ruler, and the returned variant is unwrapped into d.
    /// The method returns 0.0 when the ruler or scale is missing, the same value that a reading of
    /// zero gives.
    /// </summary>
    public double GetScValue(CTVXScale tvXScale, ref bool bInRange, short index)
    {
      if (m_pRuler != null && tvXScale != null)
      {
        CVariantValue<double> value = new CVariantValue<double>();
        value = m_pRuler.GetScValue(tvXScale.GetObject(), ref bInRange, index);
        double d = 0.0;
        value.GetValue(ref d);
        return d;
      }

      return 0.0;
    }

    /// <summary>
    /// Both the ruler and the scale must be present; otherwise the value is dropped.
    /// </summary>
    public void SetScValue(CTVXScale tvXScale, double value, short index)
    {
      if (m_pRuler != null && tvXScale != null)
      {
        CVariantValue<double> scValue = new CVariantValue<double>(value);
        m_pRuler.SetScValue(tvXScale.GetObject(), scValue, index);
      }
    }

    public double GetScValue(CTVYScale tvYScale, ref bool bInRange, short index)
    {
      if (m_pRuler != null && tvYScale != null)
      {
        CVariantValue<double> value = new CVariantValue<double>();
        value = m_pRuler.GetScValue(tvYScale.GetObject(), ref bInRange, index);
        double d = 0.0;
        value.GetValue(ref d);
        return d;
      }

      return 0.0;
    }

    public void SetScValue(CTVYScale tvYScale, double value, short index)
    {
      if (m_pRuler != null && tvYScale != null)
      {
        CVariantValue<double> scValue = new CVariantValue<double>(value);
        m_pRuler.SetScValue(tvYScale.GetObject(), scValue, index);
      }
    }

    /// <summary>
    /// pValue seeds the variant handed to the ruler, and after the call GetConvertValue writes the
    /// variant's value back into pValue. The method returns false, with pValue unchanged, when the
    /// ruler or curve is missing.
    /// </summary>
    public bool GetCurveValue(CTVCurve tvCurve, ref double pValue, short index)
    {
      if (m_pRuler != null && tvCurve != null)
      {
        CVariantValue<double> tempValue = new CVariantValue<double>(pValue);
        bool b = m_pRuler.GetCurveValue(tvCurve.GetObject(), tempValue, index);
        tempValue.GetConvertValue(ref pValue);
        return b;
      }

      return false;
    }

    public void SetCurveValue(CTVCurve tvCurve, double value, short index)
    {
      if (m_pRuler != null && tvCurve != null)
      {
        CVariantValue<double> cVariantValue = new CVariantValue<double>(value);
        m_pRuler.SetCurveValue(tvCurve.GetObject(), cVariantValue, index);
      }
    }
  }
}
