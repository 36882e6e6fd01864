/*
 * Event payload holding two doubles, copied either from a pair of variant values or from a range's
 * minimum and maximum. The getters return clones of the stored variants rather than the fields
 * themselves.
 */
using System;
using LANTAVIA.Libraries.Core.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CVariantValueData</summary>
    internal class CVariantData : CEventData
    {
        #region Constructor/Destructor
        private CVariantData(Int16 eventId): base(eventId) { }

        internal CVariantData (Int16 eventId, CVariantValue<double> value1, CVariantValue<double> value2)
            : base(eventId)
        {
            // One scratch double is reused for both reads.
            double value = 0.0;
            value1.GetValue (ref value);
            m_Value1.SetValue (value);
            value2.GetValue (ref value);
            m_Value2.SetValue (value);
        }

        internal CVariantData (Int16 eventId, CVariantValueRange range)
            : base(eventId)
        {
            double value = 0.0;
            range.GetMin().GetValue (ref value);
            // The range path stores through SetConvertValue, while the pair constructor uses
            // SetValue.
            m_Value1.SetConvertValue (value);
            range.GetMax().GetValue (ref value);
            m_Value2.SetConvertValue (value);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Returns Clone() of the stored variant, not the field itself.
        /// </summary>
        internal CVariantValue<double> GetValue1 () { return m_Value1.Clone(); }
        internal CVariantValue<double> GetValue2 () { return m_Value2.Clone(); }
        #endregion Public Methods

        #region Private Attributes
        /// <summary>
        /// The fields are created already typed as Double, so the constructors only set their
        /// values.
        /// </summary>
        private CVariantValue <double> m_Value1 = new CVariantValue<double> (TypeCode.Double);
        private CVariantValue<double> m_Value2 = new CVariantValue<double> (TypeCode.Double);
        #endregion Private Attributes
    }
}
