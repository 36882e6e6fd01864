using System.Windows.Forms;

namespace LANTAVIA.Libraries.TrendLib.NotYetUsed
{
	public class CRotateDC2
	{
		public CRotateDC2()
		{
		}
	}
}
