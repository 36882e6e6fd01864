/*
 * Event payload naming the CTrendObiator an event concerns. The event id comes from
 * CTrendObiator.eEventId and is cast to int for the CEventData base.
 */
using TrendViewer3.Net20;
namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>C# Class for CTrendObiatorData</summary>
    internal class CTrendObiatorData : LANTAVIA.Libraries.CEventData
    {
        #region Constructor/Destructor
        internal CTrendObiatorData(CTrendObiator pObiator, CTrendObiator.eEventId eId)
            : base((int)eId)
        {
            m_pObiator = pObiator; 
        }
        #endregion

        #region Public Methods
        internal CTrendObiator GetObiator() { return m_pObiator; }
        #endregion

        #region Private Attributes
        private CTrendObiator m_pObiator;
        #endregion Private Attributes
    }
}
