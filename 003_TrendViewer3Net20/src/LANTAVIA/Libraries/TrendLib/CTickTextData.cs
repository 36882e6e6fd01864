/*
 * Event payload carrying a tick position and its label text; receivers read the position with
 * GetValue1 and the text with GetValue2.
 */
using System;

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CTickTextData</summary>
    internal class CTickTextData : CEventData
    {
        #region Constructor/Destructor
        /// <summary>
        /// The private constructor leaves the position at 0 and the text null, and is reachable
        /// only inside the class.
        /// </summary>
        private CTickTextData(Int16 eventId): base(eventId) { }

        public CTickTextData (Int16 eventId, int pos, string tickText): base (eventId)
        {
            m_Pos = pos;
            m_TickText = tickText;
        }
        #endregion

        #region Public Methods
        internal int GetValue1() { return m_Pos; }
        internal void SetValue1(int value) { m_Pos = value; }
        internal string GetValue2() { return m_TickText; }
        internal void SetValue2(string value) { m_TickText = value; }
        #endregion Public Methods

        #region Private Attributes
        private int m_Pos;
        private string m_TickText;
        #endregion Private Attributes
    }
}
