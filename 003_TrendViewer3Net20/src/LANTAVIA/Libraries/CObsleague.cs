namespace LANTAVIA.Libraries
{
    /// <summary>C# Class for CObsleague: an observer that is a colleague of a mediator (CSubiator).
    /// Its Update calls reach the mediator it is registered with.</summary>
    public class CObsleague : CObserver
    {
        #region Private attributes
        private CSubiator m_pSubiator;
        #endregion

        #region Construction
        protected internal CObsleague(int classId)
            : base(classId)
        {
        }
        #endregion

        #region Public methods
        internal CSubiator GetSubiator()
        {
            return m_pSubiator;
        }

        internal void SetSubiator(CSubiator pSubiator)
        {
            m_pSubiator = pSubiator;
        }

        /// <summary>Tells the mediator that this colleague raised the event.</summary>
        internal void Update(int eventId)
        {
            Update(new CEventData(eventId));
        }

        /// <summary>Tells the mediator that this colleague raised the event, with its data.</summary>
        internal void Update(CEventData data)
        {
            if (m_pSubiator != null)
                m_pSubiator.DataExchange(this, data);
        }

        /// <summary>Registers another colleague with the mediator of this one.</summary>
        protected internal void Register(CObsleague pColleague)
        {
            if (m_pSubiator != null)
                m_pSubiator.Register(pColleague);
        }
        #endregion
    }
}
