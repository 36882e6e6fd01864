/*
 * Declares an empty public class that holds no state and defines no methods.
 */
using System.Windows.Forms;

namespace LANTAVIA.Libraries.TrendLib.NotYetUsed
{
	public class CVsFlex
	{
	}
}
