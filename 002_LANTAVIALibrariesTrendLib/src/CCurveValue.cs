/*
 * Holds one curve point as three variant values: x and y as doubles and a state as int. The
 * constructor and Set store clones of what they are given. The getters hand out the stored
 * instances themselves, so changing a returned value changes the point.
 */
using System;
using LANTAVIA.Libraries.Core.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>
    /// one point of a curve: x value, y value and state
    /// </summary>
    public class CCurveValue
    {
        #region member

        private CVariantValue<double> m_X;
        private CVariantValue<double> m_Y;
        private CVariantValue<int> m_State;

        #endregion
        #region constructor

        public CCurveValue()
        {
            m_X = new CVariantValue<double>(TypeCode.Double);
            m_Y = new CVariantValue<double>(TypeCode.Double);
            // The state starts with TypeCode.Empty, so it reads as IsEmpty until a value is set.
            m_State = new CVariantValue<int>(TypeCode.Empty);
        }

        public CCurveValue(CVariantValue<double> x, CVariantValue<double> y, CVariantValue<int> state)
        {
            // Cloning keeps the point apart from the caller's instances, so changing them later
            // leaves this point as it is.
            m_X = x.Clone();
            m_Y = y.Clone();
            m_State = state.Clone();
        }

        #endregion
        #region public

        public CVariantValue<double> GetX
        {
            get { return m_X; }
        }

        public CVariantValue<double> GetY
        {
            get { return m_Y; }
        }

        public CVariantValue<int> GetState
        {
            get { return m_State; }
        }

        public void Set(CVariantValue<double> x, CVariantValue<double> y)
        {
            m_X = x.Clone();
            m_Y = y.Clone();
        }

        public void SetY(double y)
        {
            // SetValue also sets the type code to Double, so an empty y becomes non-empty here.
            m_Y.SetValue(y);
        }

        #endregion
    }
}
