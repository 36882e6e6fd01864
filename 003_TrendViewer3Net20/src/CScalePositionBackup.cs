/*
 * Saves the position of every scale in a list and later writes those positions back, so the scales
 * can be returned to where they were.
 */
namespace TrendViewer3.Net20 {
    using LANTAVIA.Libraries.TrendLib;

    //============================================================================
    // CScalePositionBackup - Utility class
    //============================================================================
    internal class CScalePositionBackup {
        private int m_Count;
        private CScalePosition[] m_pPosition;

        internal CScalePositionBackup() {
            m_Count = 0;
            m_pPosition = null;
        }

        internal void Dispose() {
            m_pPosition = null;
        }

        /// <summary>
        /// Each call replaces the earlier snapshot, and an empty list gives a zero-length snapshot.
        /// </summary>
        internal void Backup(CTrendScaleList scaleList) {
            m_Count = scaleList.GetCount();
            m_pPosition = new CScalePosition[m_Count];
            for (int i = 0; i < m_Count; i++) {
                CTrendScale pScale = scaleList.GetScale(i);
                m_pPosition[i] = pScale.GetPosition();
            }
        }

        /// <summary>
        /// Positions are matched by index, so the list should hold the same scales in the same
        /// order as at Backup. Before any Backup, m_Count is 0 and nothing changes.
        /// </summary>
        internal void Restore(ref CTrendScaleList scaleList) {
            for (int i = 0; i < m_Count; i++) {
                CTrendScale pScale = scaleList.GetScale(i);
                pScale.SetPosition(m_pPosition[i]);
            }
        }
    }
}
