/*
 * Holds only nested enumerations with explicit integer codes starting at zero, so stored or
 * compared numbers stay fixed.
 */
namespace LANTAVIA.Libraries.TrendLib
{
    public class CValueArrayEnum
    {
        public enum eSortOrder
        {
            soAscending = 0,
            soDescending = 1
        };

        public enum eVaCont
        {
            vaCont = 0,
            vaNotCont = 1,
            vaContInc = 2,
            vaContDec = 3
        };

        public enum eVaError
        {
            /// <summary>
            /// Zero means no error, so a default-initialised eVaError reads as vaNoError.
            /// </summary>
            vaNoError = 0,
            vaOutOfRange = 1,
            vaOverflow = 2,
            vaWrongType = 3
        };
    }
}
