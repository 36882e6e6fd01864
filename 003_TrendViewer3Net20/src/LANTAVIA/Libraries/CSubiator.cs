using System.Collections.Generic;

namespace LANTAVIA.Libraries
{
    /// <summary>C# Class for CSubiator: subject and mediator of its registered colleagues.
    /// Every Update of a colleague reaches DataExchange, which the owner overrides.</summary>
    public class CSubiator : CSubject
    {
        #region Private attributes
        private List<CObsleague> m_Colleagues = new List<CObsleague>();
        #endregion

        #region Public methods
        public void Register(CObsleague pColleague)
        {
            if (pColleague == null)
                return;
            pColleague.SetSubiator(this);
            if (!m_Colleagues.Contains(pColleague))
                m_Colleagues.Add(pColleague);
        }

        public void Deregister(CObsleague pColleague)
        {
            if (pColleague == null)
                return;
            if (pColleague.GetSubiator() == this)
                pColleague.SetSubiator(null);
            m_Colleagues.Remove(pColleague);
        }

        /// <summary>Receives the event of a registered colleague.</summary>
        protected internal virtual int DataExchange(CObsleague pColleague, CEventData eventData)
        {
            return 0;
        }
        #endregion
    }
}
