/*
 * Holds the integer id of an event, which is fixed at construction and has no setter; the
 * constants name the ids -1, -2 and 1000.
 */
namespace LANTAVIA.Libraries
{
    /// <summary>C# Class for CEventData: the id of an event, base of the event payloads</summary>
    public class CEventData
    {
        #region Constants
        public const int OBSERVATION_TERMINATED = -1;
        public const int OBSERVATION_CONTINUED = -2;
        public const int USER_EVENTS = 1000;
        #endregion

        #region Private attributes
        private int m_EventId;
        #endregion

        #region Construction
        public CEventData(int eventId)
        {
            m_EventId = eventId;
        }
        #endregion

        #region Public methods
        /// <summary>
        /// EventId and GetEventId return the same stored id.
        /// </summary>
        public int EventId
        {
            get { return m_EventId; }
        }

        public int GetEventId()
        {
            return m_EventId;
        }
        #endregion
    }
}
