using System;
using System.Collections.Generic;

namespace LANTAVIA.Libraries
{
    public interface IObserver
    {
        int GetClassId();
        void Attach(CSubject pSubject, object pData);
        void Detach(CSubject pSubject, object pData);
        void AnObjectIsBeeingDeleted(CSubject pSubject, object pData);
    }

    /// <summary>C# Class for CObserver</summary>
    public class CObserver : IObserver
    {

        #region Construction - Destruction
        internal CObserver()
        {
        }

        internal CObserver(int classId)
            : this(classId, false)
        {
        }

        internal CObserver(int classId, bool banObservation)
        {
            m_SubjectList = new List<CSubject>();
            m_ClassId = classId;
            m_bNoObservation = banObservation;
        }
        #endregion

        #region Private attributes

        private int m_ClassId = -1;
        private List<CSubject> m_SubjectList = new List<CSubject>();
        private bool m_bNoObservation;
        #endregion

        #region Public methods

        /// <summary>Represents the procedure that has to be processed when a object of this type starts observing a subject. Virtual, has to be overwritten by derivatives.</summary>
        /// <param name="pSubject">Pointer to the subject</param>
        /// <param name="pData">Extra Data for internal procedures</param>
        public void Attach(CSubject pSubject, object pData)
        {
            switch (((CEventData)pData).GetEventId())
            {
                case CEventData.OBSERVATION_TERMINATED:
                case CEventData.OBSERVATION_CONTINUED:
                    return;
            }

            pSubject.Attach(this);
            m_SubjectList.Add(pSubject);
        }

        /// <summary>Represents the procedure that has to be processed when a object of this this type observed ends to observe a subject. Can be overwritten by derivatives.</summary>
        /// <param name="pSubject">Pointer to the subject</param>
        /// <param name="pData">Extra Data for internal procedures</param>
        public void Detach(CSubject pSubject, object pData)
        {
            pSubject.Detach(this);
            m_SubjectList.Remove(pSubject);
        }

        /// <summary>Represents the procedure that has to be processed if another object tells me that it will be deleted.</summary>
        /// <param name="pSubject">Pointer to the subject</param>
        /// <param name="pData">Extra Data for internal procedures</param>
        public void AnObjectIsBeeingDeleted(CSubject pSubject, object pData)
        {
            Detach(pSubject, pData);    // Usual procedure, overwrite if necessary
        }

        /// <summary>Returns the class id given at creation time which can be used in two objects in order to detect, whether they are of the same type.</summary>
        /// <remarks>The id is thus usually a conventient replacement for C++ typeid() when working without RTTI.</remarks>
        public int GetClassId()
        {
            return m_ClassId;
        }

        /// <summary>Returns the class id given at creation time which can be used in two objects in order to detect, whether the are of the same type.</summary>
        /// <remarks>The id is thus usually a convenient replacement for C++ typeid() is a special case when observer pattern does not allow RTTI. For we use only virtual function
        /// GetClassID(), we should never call typeid() - for debugging we added a virtual function GetRuntimeType()</remarks>
        public string GetRuntimeType()
        {
            return "CObserver_";
        }
        #endregion
    }

}
