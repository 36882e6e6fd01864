/*
 * Wraps one CStateEntry so COM and .NET callers can read and change three things about a curve
 * display state: the state value, the only-curve-color flag and the line style. Attach stores a
 * reference to the entry, so property setters write into that entry. Every property first checks
 * the held entry for null. With no entry, reads return -1, false or null, and writes are ignored.
 */
using System.Runtime.InteropServices;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.Core.Generic;
using LANTAVIA.Libraries.TrendLib;

namespace TrendViewer3.Net20
{
    /// <summary>
    /// Represents the display style of a specific curve display state.
    /// </summary>
    /// <remarks>
    /// <para>The <b>CTVStateStyle</b> used to read or modify a states display style.</para>
    /// <para>Use the <see cref="CTVCurve">CTVCurve</see> object and <see cref="CTVCurve.GetStateStyle">GetStateStyle</see> function to
    /// access the display style of a defined state.</para>
    /// </remarks>
    [ComVisible(true)]
    public class CTVStateStyle
    {
        private CStateEntry m_pStateStyles;
        /// <summary>
        /// The private parameterless constructor leaves the wrapper unattached, so every property
        /// takes its null-entry path.
        /// </summary>
        private CTVStateStyle()
        {
            m_pStateStyles = null;
        }
        internal CTVStateStyle(ref CStateEntry stateEntry)
        {
            Attach(ref stateEntry);
        }

        internal void Dispose() { }

        internal void Attach(ref CStateEntry pStateStyles)
        {
            m_pStateStyles = pStateStyles;
        }
        internal CStateEntry GetObject()
        {
            return m_pStateStyles;
        }

        public int State
        {
            get
            {
                if (m_pStateStyles != null)
                {
                    CVariantValue<int> v = m_pStateStyles.GetState();
                    // i starts at -1, which is also the value the getter returns when no entry is
                    // attached.
                    int i = -1;
                    v.GetValue(ref i);
                    return i;
                }
                else
                    return -1;
            }
            set
            {
                if (m_pStateStyles != null)
                {
                    // The int is wrapped in a new CVariantValue<int> before it is handed to the
                    // entry.
                    CVariantValue<int> v = new CVariantValue<int>(value);
                    m_pStateStyles.SetState(v);
                }
            }
        }
        public bool OnlyCurveColor
        {
            get
            {
                return m_pStateStyles != null && m_pStateStyles.GetOnlyCurveColor();
            }
            set
            {
                if (m_pStateStyles != null)
                {
                    m_pStateStyles.SetOnlyCurveColor(value);
                }
            }
        }
        public CTVLineStyle LineStyle
        {
            get
            {
                if (m_pStateStyles != null)
                {
                    CLineStyle lineStyle = m_pStateStyles.GetLineStyle();
                    // Each read builds a new CTVLineStyle around the line style the entry returns,
                    // so two reads give two separate wrapper objects.
                    CTVLineStyle oLineStyle = new CTVLineStyle(ref lineStyle);
                    return oLineStyle;
                }
                return null;
            }
            set
            {
                if (m_pStateStyles != null)
                {   
                    // When an entry is attached, the setter needs a non-null CTVLineStyle, because
                    // it passes value.GetObject() to the entry.
                    m_pStateStyles.SetLineStyle(value.GetObject());
                }
            }
        }
    }
}
