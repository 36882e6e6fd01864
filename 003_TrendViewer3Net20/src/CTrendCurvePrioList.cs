using LANTAVIA.Libraries.TrendLib;
namespace TrendViewer3.Net20
{
    /// <summary>Used to implement the CTrendCurvePrioList class.</summary>
    internal class CTrendCurvePrioList : CTrendObiatorList
    {
        internal CTrendCurvePrioList(short classId) : base(classId) { }

        /// <summary>Converts a given index to a curve pointer.</summary>
        /// <param name="index">Index to be converted.</param>
        /// <returns>The curve pointer.</returns>
        internal CTrendCurve GetTData(int index)
        {
            CTrendObiator obj = m_ObjectList[index];
            if (obj == null || !CheckClassId(obj))
            {
                return null;
            }
            return (CTrendCurve)obj;
        }
    }
}
