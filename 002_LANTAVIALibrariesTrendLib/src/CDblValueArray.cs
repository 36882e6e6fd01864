/*
 * Specializes the generic value array for double values and adds no members.
 */
namespace LANTAVIA.Libraries.TrendLib
{
	public class CDblValueArray : CValueArray<double>
	{
		public CDblValueArray() : base() { }
	}
}
