// STAND-IN for the licence class of an outside licence library that can't be had here.
// It always refuses: no key, file, setting or date passes it, and it names no product
// or licence description, so the TrendViewer control runs at the demo level.
using System;
using System.ComponentModel;

namespace LANTAVIA.Libraries.TrendLib
{
	public class CLicClass : License
	{
		private static CLicClass m_Exemplar;

		public static CLicClass Exemplar()
		{
			if (m_Exemplar == null)
			{
				m_Exemplar = new CLicClass();
			}
			return m_Exemplar;
		}

		public override string LicenseKey
		{
			get { return null; }
		}

		public override void Dispose() { }

		public bool CheckLicenseData(string key, string second)
		{
			return false;
		}

		public bool CheckLicenseFile(string licPath, string second)
		{
			return false;
		}

		public void ClearLastError() { }

		public string GetProduct()
		{
			return string.Empty;
		}

		public string GetDescription()
		{
			return string.Empty;
		}

		public bool IsLicenseCorrect()
		{
			return false;
		}
	}
}
