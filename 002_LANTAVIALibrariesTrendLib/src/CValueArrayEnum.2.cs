/*
 * Error codes returned by CValueArray methods, and the sort orders that CValueArray.Sort takes.
 */
namespace LANTAVIA.Libraries.TrendLib
{
    #region Class CValueArrayEnum

    public class CValueArrayEnum
    {

        #region Enums

        public enum eVaError { vaNoError, vaWrongType, vaOverflow, vaUnknown, vaOutOfRange, err_Fail };

        public enum eSortOrder { NoOrder, Ascending, Descending };

        #endregion
        
    }

    #endregion
}
