/*
 * Declares an empty public class that holds no state and defines no methods.
 */
using System.Drawing.Imaging;

namespace LANTAVIA.Libraries.TrendLib.NotYetUsed
{
	public class CRotateDC
	{
	}
}
