/*
 * Works out the license level once, in the constructor. The level starts as Demo. Only if the
 * instance from CLicClass.Exemplar names this product is its description compared with the
 * Standard and Professional strings, and the first match sets the level. The query methods then
 * only compare the stored level.
 */
namespace TrendViewer3.Net20
{
    using LANTAVIA.Libraries.TrendLib;
    using System;

    internal class CTrendLicense
    {
        // 'TrendViewer3 .NET 2.0' wird nur im finalen .NET Release verwendet, für die Zwischen-
        // versionen wird jeweils auch die .NET Version angegeben
        internal const string PRODUCT_NAME = "TrendViewer3 .NET 2.0"; 
        private eLicense m_LicLevel = eLicense.licDemo;
        private CLicClass m_License = null;
        /// <summary>
        /// Indexed by eLicense values; entries 0 and 1 are never compared, because the loop starts
        /// at licStandard.
        /// </summary>
        internal string[] m_LicStrings = new string[] { "", "", "Standard Developer Licence", "Professional Developer Licence" };

        public CTrendLicense()
        {
            m_LicLevel = eLicense.licDemo;

            m_License = CLicClass.Exemplar();
            if (m_License == null)
            {
                // With no license object the level stays at Demo.
                return;
            }

            string desc = m_License.GetDescription();
            if (m_License.GetProduct() == PRODUCT_NAME)
            {
                for (Int16 i = (short) eLicense.licStandard; i < (short) eLicense.licCount; ++i)
                {
                    if (desc == m_LicStrings[i])
                    {
                        m_LicLevel = (eLicense) i;
                        break;
                    }
                }
            }
        }

        public bool IsDemo()
        {
            // True for licNone and licDemo.
            return (m_LicLevel < eLicense.licStandard);
        }

        public bool IsLicensed()
        {
            // Also true for Demo, since licDemo is greater than licNone.
            return (m_LicLevel > eLicense.licNone);
        }

        public bool IsStandard()
        {
            return (m_LicLevel == eLicense.licStandard);
        }

        public bool IsProfessional()
        {
            return (m_LicLevel == eLicense.licProfessional);
        }

        /// <summary>
        /// Asks the license object directly and does not depend on the stored level.
        /// </summary>
        public bool IsLicenseCorrect()
        {
            if (m_License == null)
            {
                return (false);
            }

            return (m_License.IsLicenseCorrect());
        }

        public Int16 LicLevel()
        {
            return ((Int16)m_LicLevel);
        }

        private enum eLicense
        {
            licNone = 0,
            licDemo = 1,
            licStandard = 2,
            licProfessional = 3,
            licCount = 4,
            /// <summary>
            /// licCount bounds the constructor's loop and the index range of m_LicStrings.
            /// </summary>
            licMax = licProfessional
        }
    }
}
