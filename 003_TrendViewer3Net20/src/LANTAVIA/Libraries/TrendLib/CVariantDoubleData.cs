/*
 * Event payload carrying five double values to observers. The constructor reads each input variant
 * into one reused scratch double and stores it in its own Double-typed CVariantValue. Each getter
 * returns Clone() of the matching field rather than the field itself.
 */
using System;
using LANTAVIA.Libraries.Core.Generic;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CVariantDoubleData</summary>
    internal class CVariantDoubleData : CEventData
    {
        #region Constructor/Destructor

        /// <summary>
        /// The private constructor leaves all five fields as freshly created Double variants with
        /// no copied input.
        /// </summary>
        private CVariantDoubleData(Int16 eventId)
            : base(eventId) { }

        public CVariantDoubleData(Int16 eventId, CVariantValue<double> value1, CVariantValue<double> value2,
                                         CVariantValue<double> value3, CVariantValue<double> value4,
                                         CVariantValue<double> value5)
            : base(eventId)
        {
            // The same scratch variable takes each input in turn, from value1 through value5,
            // before it is stored in the matching field.
            double value = 0.0;
            value1.GetValue(ref value);
            m_Value1.SetValue(value);
            value2.GetValue(ref value);
            m_Value2.SetValue(value);
            value3.GetValue(ref value);
            m_Value3.SetValue(value);
            value4.GetValue(ref value);
            m_Value4.SetValue(value);
            value5.GetValue(ref value);
            m_Value5.SetValue(value);

        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Each getter hands out a clone, so the caller receives a separate object from the stored
        /// field.
        /// </summary>
        internal CVariantValue<double> GetValue1() { return m_Value1.Clone(); }
        internal CVariantValue<double> GetValue2() { return m_Value2.Clone(); }
        internal CVariantValue<double> GetValue3() { return m_Value3.Clone(); }
        internal CVariantValue<double> GetValue4() { return m_Value4.Clone(); }
        internal CVariantValue<double> GetValue5() { return m_Value5.Clone(); }
        #endregion Public Methods

        #region Private Attributes
        /// <summary>
        /// Each field is created up front as a Double-typed variant, so the constructor only sets
        /// its value.
        /// </summary>
        private CVariantValue<double> m_Value1 = new CVariantValue<double>(TypeCode.Double);
        private CVariantValue<double> m_Value2 = new CVariantValue<double>(TypeCode.Double);
        private CVariantValue<double> m_Value3 = new CVariantValue<double>(TypeCode.Double);
        private CVariantValue<double> m_Value4 = new CVariantValue<double>(TypeCode.Double);
        private CVariantValue<double> m_Value5 = new CVariantValue<double>(TypeCode.Double);
        #endregion Private Attributes
    }
}
