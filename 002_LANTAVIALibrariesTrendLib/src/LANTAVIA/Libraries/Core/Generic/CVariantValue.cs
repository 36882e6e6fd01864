using System;

namespace LANTAVIA.Libraries.Core.Generic
{
    /// <summary>
    /// Variant value: a value stored as T together with the TypeCode it stands for.
    /// A value created with TypeCode.Empty holds nothing (IsEmpty).
    /// </summary>
    public class CVariantValue<T>
    {
        #region member

        private T m_Value;
        private TypeCode m_DataType;

        #endregion
        #region constructor

        public CVariantValue()
        {
            m_DataType = TypeCode.Empty;
        }

        public CVariantValue(TypeCode dataType)
        {
            m_DataType = dataType;
        }

        /// <summary>
        /// The numeric constructors box the value and go through the object constructor, whose last
        /// branch stores it with T's own type code: new CVariantValue&lt;double&gt;(3) holds 3.0 as
        /// Double.
        /// </summary>
        public CVariantValue(int value) : this((object)value) { }

        public CVariantValue(double value) : this((object)value) { }

        public CVariantValue(float value) : this((object)value) { }

        public CVariantValue(CVariantValue<T> value) : this((object)value) { }

        /// <summary>
        /// Dispatches on what is passed: a boxed TypeCode only sets the code, another
        /// CVariantValue&lt;T&gt; is copied value and code, null gives an empty value, and anything
        /// else is converted.
        /// </summary>
        public CVariantValue(object value)
        {
            if (value is TypeCode)
            {
                m_DataType = (TypeCode)value;
            }
            else if (value is CVariantValue<T>)
            {
                CVariantValue<T> source = (CVariantValue<T>)value;
                m_Value = source.m_Value;
                m_DataType = source.m_DataType;
            }
            else if (value == null)
            {
                m_DataType = TypeCode.Empty;
            }
            else
            {
                m_DataType = Type.GetTypeCode(typeof(T));
                m_Value = (T)ConvertTo(value, m_DataType, typeof(T));
            }
        }

        #endregion
        #region properties

        public TypeCode DataType
        {
            get { return m_DataType; }
        }

        public bool IsNull
        {
            // Zero counts as null as well as empty, so a Double value of 0.0 gives true.
            get { return IsEmpty || ToDouble(m_Value) == 0.0; }
        }

        public bool IsEmpty
        {
            get { return m_DataType == TypeCode.Empty; }
        }

        #endregion
        #region public

        public void SetNull()
        {
            // An empty value first takes T's type code, and is then set to zero converted to the
            // current code.
            if (IsEmpty)
            {
                m_DataType = Type.GetTypeCode(typeof(T));
            }
            m_Value = (T)ConvertTo(0.0, m_DataType, typeof(T));
        }

        public CVariantValue<T> Clone()
        {
            // Goes through the copy branch of the object constructor, so the new instance takes
            // over both value and type code.
            return new CVariantValue<T>(this);
        }

        public void GetValue(ref T value)
        {
            value = m_Value;
        }

        public void SetValue(T value)
        {
            m_Value = value;
            m_DataType = Type.GetTypeCode(typeof(T));
        }

        public void GetConvertValue(ref double value)
        {
            value = ToDouble(m_Value);
        }

        public void GetConvertValue(ref int value)
        {
            // Convert.ChangeType rounds to the nearest integer, with halves going to even: 2.5
            // gives 2 and 3.7 gives 4.
            value = (int)ConvertTo(m_Value, TypeCode.Int32, typeof(int));
        }

        public void GetConvertValue(ref long value)
        {
            value = (long)ConvertTo(m_Value, TypeCode.Int64, typeof(long));
        }

        public void GetConvertValue(ref object value)
        {
            // Empty gives null; otherwise the value is boxed as its type code's own type, so an
            // Int32 code yields an int.
            value = IsEmpty ? null : ConvertTo(m_Value, m_DataType, null);
        }

        public void SetConvertValue(double value)
        {
            // An empty value adopts T's type code first. The double is then converted to the
            // current code and back to T, so with code Int32 and T double, 2.7 is stored as 3.0.
            if (IsEmpty)
            {
                m_DataType = Type.GetTypeCode(typeof(T));
            }
            m_Value = (T)ConvertTo(value, m_DataType, typeof(T));
        }

        public void SetConvertValue(CVariantValue<T> value)
        {
            // The source's code is adopted only when this value is empty. An empty source then
            // leaves default(T), and if both were empty the result stays empty.
            if (IsEmpty)
            {
                m_DataType = value.m_DataType;
            }
            if (value.IsEmpty)
            {
                m_Value = default(T);
                return;
            }
            m_Value = (T)ConvertTo(value.m_Value, m_DataType, typeof(T));
        }

        /// value = value * gain + offset
        public void CalcCalibrate(CVariantValue<T> offset, CVariantValue<T> gain)
        {
            // Computes value * gain + offset in doubles and stores it through SetConvertValue: 10
            // with gain 2 and offset 1 gives 21. An empty gain or offset counts as its stored
            // value, 0 for a numeric T.
            SetConvertValue(ToDouble(m_Value) * ToDouble(gain.m_Value) + ToDouble(offset.m_Value));
        }

        public static CVariantValue<T> Min(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            // On a tie the first argument is cloned; the result is a new instance in every case,
            // never one of the arguments.
            return (value2 < value1) ? value2.Clone() : value1.Clone();
        }

        public static CVariantValue<T> Max(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return (value2 > value1) ? value2.Clone() : value1.Clone();
        }

        public override string ToString()
        {
            return IsEmpty ? string.Empty : Convert.ToString(m_Value);
        }

        public override bool Equals(object obj)
        {
            CVariantValue<T> value = obj as CVariantValue<T>;
            if (value == null)
            {
                return false;
            }
            // Two empty values are equal; an empty and a non-empty one are not, whatever numbers
            // they store.
            if (IsEmpty || value.IsEmpty)
            {
                return IsEmpty && value.IsEmpty;
            }
            // Type codes are not compared, so a value with code Int32 holding 3 equals one with
            // code Double holding 3.0.
            return ToDouble(m_Value) == ToDouble(value.m_Value);
        }

        public override int GetHashCode()
        {
            // Matches Equals: empty values share 0 and the others hash their double value, so
            // values equal under Equals hash alike.
            return IsEmpty ? 0 : ToDouble(m_Value).GetHashCode();
        }

        #endregion
        #region operators

        public static bool operator ==(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            // The casts to object keep the null check from calling this operator again; two nulls
            // are equal, one null is not.
            if ((object)value1 == null || (object)value2 == null)
            {
                return (object)value1 == (object)value2;
            }
            return value1.Equals(value2);
        }

        public static bool operator !=(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return !(value1 == value2);
        }

        public static bool operator <(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            // Reads the stored values directly, so an empty operand compares as whatever it
            // stores, normally default(T).
            return ToDouble(value1.m_Value) < ToDouble(value2.m_Value);
        }

        public static bool operator >(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return ToDouble(value1.m_Value) > ToDouble(value2.m_Value);
        }

        public static bool operator <=(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return ToDouble(value1.m_Value) <= ToDouble(value2.m_Value);
        }

        public static bool operator >=(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return ToDouble(value1.m_Value) >= ToDouble(value2.m_Value);
        }

        public static CVariantValue<T> operator +(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return Result(value1, value2, ToDouble(value1.m_Value) + ToDouble(value2.m_Value));
        }

        public static CVariantValue<T> operator -(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return Result(value1, value2, ToDouble(value1.m_Value) - ToDouble(value2.m_Value));
        }

        public static CVariantValue<T> operator *(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return Result(value1, value2, ToDouble(value1.m_Value) * ToDouble(value2.m_Value));
        }

        public static CVariantValue<T> operator /(CVariantValue<T> value1, CVariantValue<T> value2)
        {
            return Result(value1, value2, ToDouble(value1.m_Value) / ToDouble(value2.m_Value));
        }

        #endregion
        #region private

        private static CVariantValue<T> Result(CVariantValue<T> value1, CVariantValue<T> value2, double result)
        {
            // The result takes value1's type code, or value2's when value1 is empty; with both
            // empty, SetConvertValue gives it T's code. Double 2 + Double 3 yields a Double
            // holding 5.
            CVariantValue<T> ret = new CVariantValue<T>(value1.IsEmpty ? value2.m_DataType : value1.m_DataType);
            ret.SetConvertValue(result);
            return ret;
        }

        private static double ToDouble(object value)
        {
            if (value == null)
            {
                return 0.0;
            }
            if (value is DateTime)
            {
                return ((DateTime)value).ToOADate();
            }
            return Convert.ToDouble(value);
        }

        // converts to the given TypeCode and stores the result as target type (null: keep the TypeCode's type)
        private static object ConvertTo(object value, TypeCode typeCode, Type target)
        {
            object converted;
            if (typeCode == TypeCode.DateTime)
            {
                // Under a date code, numbers become dates through FromOADate, and dates stay as
                // they are.
                converted = (value is DateTime) ? value : DateTime.FromOADate(ToDouble(value));
            }
            else if (typeCode == TypeCode.Empty || typeCode == TypeCode.Object || typeCode == TypeCode.DBNull || typeCode == TypeCode.String)
            {
                // These codes carry no numeric kind, so the value passes unchanged.
                converted = value;
            }
            else if (value is DateTime)
            {
                // A date going to a numeric code goes through its OLE Automation value, since
                // ChangeType cannot turn a DateTime into a number.
                converted = Convert.ChangeType(((DateTime)value).ToOADate(), typeCode);
            }
            else
            {
                converted = Convert.ChangeType(value, typeCode);
            }
            // The conversion is done when no target is given or the result already has the
            // target's type. Otherwise a date becomes its OLE value and the result is converted to
            // the target, so Int32 3 becomes double 3.0.
            if (target == null || target.IsInstanceOfType(converted))
            {
                return converted;
            }
            if (converted is DateTime)
            {
                converted = ((DateTime)converted).ToOADate();
            }
            return Convert.ChangeType(converted, target);
        }

        #endregion
    }
}
