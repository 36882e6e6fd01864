/*
 * Specializes the generic value array for 32-bit integers and adds no members.
 */
using System;

namespace LANTAVIA.Libraries.TrendLib
{
	public class CInt32ValueArray : CValueArray<Int32>
	{
		public CInt32ValueArray() : base() { }
	}
}
