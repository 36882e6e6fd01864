using System.Runtime.InteropServices;

using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;
using LANTAVIA.Libraries.Core.Generic;

namespace TrendViewer3.Net20
{
    // Enable you to control the relationship of your .NET code to a 
    // visible COM application, so that the .NET code manipulates the
    // application through the application's trappable COM API.
    [ComVisible(true)]
    public class CTVCrosshair
    {
        #region Fields (1) 

        private CLegendView m_pCrosshair;

        #endregion Fields 

        #region Constructors (2) 

        /// <summary>
        /// Standard c'tor of the class CTVCrosshair.
        /// </summary>
        /// <see cref="CTVCrosshair"/>
        private CTVCrosshair()
        {
            m_pCrosshair = null;
        }

        /// <summary>
        /// Copy c'tor of the class CTVCrosshair.
        /// </summary>
        /// <param name="ruler">a reference to the CLegendView object to copy</param>
        /// <see cref="CTVCrosshair"/>
        internal CTVCrosshair(ref CLegendView ruler)
        {
            Attach(ref ruler);
        }
        #endregion Constructors 

        #region Methods (8) 

        // Public Methods (4) 

        public int GetCurvePos(CTVCurve tvCurve)
        {
            CTrendCurve curve = tvCurve.GetObject();

            if (m_pCrosshair != null && curve != null)
                return m_pCrosshair.GetCurvePos(curve);
            return -1;
        }

        /// <summary>
        /// deliver the position of the crosshair
        /// </summary>
        /// <param name="pX">position in x</param>
        /// <param name="pY">position in y</param>
        public bool GetPosition(ref int pX, ref int pY)
        {
            if (m_pCrosshair != null)
            {
                bool result = m_pCrosshair.GetPosition(ref pX, ref pY);
                return result;
            }
            return true;
        }

        // Private Methods (1) 

        private CTVCurve GetCurveData(long pos)
        {
            if (m_pCrosshair != null)
            {
                CTrendCurve curve =  m_pCrosshair.GetCurveData(pos);                
                CTVCurve tvCurve = new CTVCurve(ref curve);
                return tvCurve;
            }
            return null;
        }

        public double GetScValue(CTVXScale tvXScale, ref bool bInRange)
        {
            CTrendScale xScale = tvXScale.GetObject();

            if (m_pCrosshair != null && xScale != null)
            {
                CVariantValue<double> posValue = m_pCrosshair.GetScValue(xScale, ref bInRange, 0);
                double pos = 0.0;
                posValue.GetConvertValue(ref pos);
                return pos;
            }
            return 0.0;
        }
        public double GetScValue(CTVYScale tvYScale, ref bool bInRange)
        {
            CTrendScale yScale = tvYScale.GetObject();

            if (m_pCrosshair != null && yScale != null)
            {
                CVariantValue<double> posValue = m_pCrosshair.GetScValue(yScale, ref bInRange, 0);
                double pos = 0.0;
                posValue.GetConvertValue(ref pos);
                return pos;
            }
            return 0.0;
        }

        // Internal Methods (3) 

        /// <summary>
        /// Frees the data of the object
        /// </summary>
        internal void Dispose()
        {
        }
        
        /// <summary>
        /// Attaches an existing CLegendView object
        /// </summary>
        /// <param name="pRuler">a reference to the CLegendView object to attach</param>
        /// <see cref="CLegendView"/>
        internal void Attach(ref CLegendView pRuler)
        {
            m_pCrosshair = pRuler;
        }
        /// <summary>
        /// delivers the reference to the CLegendView object
        /// </summary>
        /// <return>reference to the CLegendView object</return>
        /// <see cref="CLegendView"/>
        internal CLegendView GetObject()
        {
            return m_pCrosshair;
        }

        #endregion Methods 

        #region Properties (2) 

        public bool Enabled
        {
            get
            {
                if (m_pCrosshair != null)
                    return m_pCrosshair.GetEnabled();
                return false;
            }
            set
            {
                if (m_pCrosshair != null)
                {
                    m_pCrosshair.SetEnabled(value);
                    if(!value)
                        m_pCrosshair.SetVisible(value);
                }
            }
        }
        public bool Visible
        {
            get
            {
                if (m_pCrosshair != null)
                    return m_pCrosshair.GetVisible();
                return false;
            }
            set
            {
            }
        }

        #endregion Properties 
    }
}
