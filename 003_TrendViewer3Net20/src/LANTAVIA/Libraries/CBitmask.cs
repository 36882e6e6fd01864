using System;

namespace LANTAVIA.Libraries
{
    /// <summary>C# Class for CBitmask: a set of 64 bits, addressed by bit index</summary>
    internal class CBitmask
    {
        #region Private attributes
        private ulong m_Bits;
        #endregion

        #region Construction
        internal CBitmask()
        {
            m_Bits = 0;
        }

        internal CBitmask(ulong bits)
        {
            m_Bits = bits;
        }
        #endregion

        #region Public methods
        internal int Length
        {
            get { return 64; }
        }

        internal bool IsClear
        {
            get { return m_Bits == 0; }
        }

        internal void Set(int bit)
        {
            m_Bits |= 1UL << bit;
        }

        internal void Set(int bit, bool value)
        {
            if (value) { Set(bit); } else { Reset(bit); }
        }

        internal void Reset(int bit)
        {
            m_Bits &= ~(1UL << bit);
        }

        internal bool IsSet(int bit)
        {
            return (m_Bits & (1UL << bit)) != 0;
        }

        internal void Clear()
        {
            m_Bits = 0;
        }

        /// <summary>Returns the count bits ending at bit (the highest bit of the range) as a new mask.</summary>
        internal CBitmask GetRangeBits(int bit, int count)
        {
            int low = bit - count + 1;
            return new CBitmask((m_Bits >> low) & RangeMask(count));
        }

        /// <summary>Writes the low count bits of bits into the range ending at bit.</summary>
        internal void SetBits(int bit, int count, CBitmask bits)
        {
            int low = bit - count + 1;
            m_Bits = (m_Bits & ~(RangeMask(count) << low)) | ((bits.m_Bits & RangeMask(count)) << low);
        }

        internal CBitmask Clone()
        {
            return new CBitmask(m_Bits);
        }

        /// <summary>Length of the one run of bits of the given value (0 for an empty mask), -1 when the run is broken.</summary>
        internal int SequenceOf(int bitValue)
        {
            ulong bits = (bitValue != 0) ? m_Bits : ~m_Bits;
            if (bits == 0)
                return 0;
            while ((bits & 1) == 0)
                bits >>= 1;
            int count = 0;
            while ((bits & 1) != 0)
            {
                bits >>= 1;
                count++;
            }
            return (bits == 0) ? count : -1;
        }

        /// <summary>Number of bits set.</summary>
        internal int Count()
        {
            int count = 0;
            for (ulong bits = m_Bits; bits != 0; bits &= bits - 1)
                count++;
            return count;
        }

        public static explicit operator ulong(CBitmask mask)
        {
            return mask.m_Bits;
        }
        #endregion

        #region Private methods
        private static ulong RangeMask(int count)
        {
            return (count >= 64) ? ulong.MaxValue : (1UL << count) - 1;
        }
        #endregion
    }
}
