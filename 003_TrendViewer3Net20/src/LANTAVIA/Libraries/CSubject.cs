using System.Collections.Generic;

namespace LANTAVIA.Libraries
{
    /// <summary>C# Class for CSubject: the observed side, keeps the observers attached to it</summary>
    public class CSubject
    {
        #region Private attributes
        private List<IObserver> m_ObserverList = new List<IObserver>();
        #endregion

        #region Public methods
        internal void Attach(IObserver pObserver)
        {
            if (!m_ObserverList.Contains(pObserver))
                m_ObserverList.Add(pObserver);
        }

        internal void Detach(IObserver pObserver)
        {
            m_ObserverList.Remove(pObserver);
        }
        #endregion
    }
}
