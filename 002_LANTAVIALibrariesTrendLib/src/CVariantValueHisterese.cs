/*
 * Extends a value range with a reference counter and an abstract Histerese step that maps one
 * value to another; the binary subclass returns 0 for values inside its fixed range of 0 to 0.1
 * and 1 for any other value.
 */
using System;

using LANTAVIA.Libraries.Core.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    public abstract class CVariantValueHisterese : CVariantValueRange
    {
        #region member

        private int m_AddRef;

        #endregion

        #region constructor

        public CVariantValueHisterese(double min, double max)
            : base(min, max)
        {
            m_AddRef = 0;
        }

        public CVariantValueHisterese(DateTime min, DateTime max)
            : base(min, max)
        {
            m_AddRef = 0;
        }

        public CVariantValueHisterese(CVariantValue<Double> min, CVariantValue<Double> max)
            : base(min, max)
        {
            m_AddRef = 0;
        }

        #endregion

        #region public

        protected void Dispose()
        {
        }

        public void AddRef()
        {
            m_AddRef++;
        }

        public void Release()
        {
            // The counter stops at zero, so extra Release calls have no effect.
            if (m_AddRef > 0) m_AddRef--;
        }

        public abstract CVariantValue<Double> Histerese(CVariantValue<Double> value);

        #endregion
    }

    public class CBinaryHisterese : CVariantValueHisterese
    {
        public CBinaryHisterese()
            : base(new CVariantValue<double>(0.0f), new CVariantValue<double>(0.1))
        {
        }

        /// <summary>
        /// Bounds are inclusive: 0.05 and 0.1 give 0, while 0.2 or -0.01 give 1.
        /// </summary>
        public override CVariantValue<double> Histerese(CVariantValue<double> value)
        {
            if (IsInRange(value))
            {
                return new CVariantValue<double>(0.0f);
            }
            else
            {
                return new CVariantValue<double>(1.0f);
            }
        }
    }
}
