using LANTAVIA.Libraries.TrendLib;
namespace TrendViewer3.Net20
{
    /// <summary>Used to implement the CTrendScalePrioList class.</summary>
    internal class CTrendScalePrioList : CTrendObiatorList
    {
        internal CTrendScalePrioList(short classId) : base(classId) { }

        /// <summary>Converts a given index to a scale pointer.</summary>
        /// <param name="index">Index to be converted.</param>
        /// <returns>The scale pointer.</returns>
        internal CTrendScale GetTData(int index)
        {
            CTrendObiator obj = m_ObjectList[index];
            if (obj == null || !CheckClassId(obj))
            {
                return null;
            }
            return (CTrendScale)obj;
        }
    }
}
