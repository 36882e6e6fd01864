/*
 * Wraps a Windows Forms tooltip bound to one client control: Create stores the control and sets
 * fixed timing, ShowToolTip attaches text to it, and Hide pulls the tip and deactivates it. Create
 * must run first, since the other calls use the stored control.
 */
using System.Windows.Forms;
using System.Drawing;

namespace LANTAVIA.Libraries.TrendLib
{
    public class CTooltip : ToolTip
    {
		private bool m_IsCreated;
		private bool m_IsShow;
        private System.Windows.Forms.Control m_pClient;
		private System.Windows.Forms.IWin32Window m_HostWindow;
		private string m_TipText = string.Empty;
		private System.Drawing.Point m_pPosition = new System.Drawing.Point(0, 0);

        System.Windows.Forms.MouseEventArgs m_MouseEvent;

        #region constructor

		public CTooltip()
            : base()
		{
		}

        #endregion

        #region public

		public virtual void Create(System.Windows.Forms.Control pClient)
		{
            m_pClient = pClient;

			m_IsCreated = true;
			m_IsShow = false;

            // Setting AutomaticDelay resets the other delays, so it comes first and the explicit
            // values below take effect; ShowAlways keeps the tip even when the form is inactive.
            AutomaticDelay = 0;
            AutoPopDelay = 50000;
            InitialDelay = 50;
            ReshowDelay = 50;
            ShowAlways = true;
            UseFading = false;
            UseAnimation = false;
		}

		public void Hide()
		{
			m_IsShow = false;

            if (m_pClient != null)
            {
                // The null check lets Hide run before Create without a control.
                base.Hide(m_pClient);
            }
            Enabled = false;
		}

		public void Hide(bool disabled)
		{
			Hide();
            Enabled = false;
		}

		public bool IsCreated
		{
			get { return (m_IsCreated); }
		}
		
		public bool IsShow
		{
			get { return (m_IsShow); }
		}

		/// <summary>
		/// Maps onto ToolTip.Active and writes only on change; Hide sets it false and nothing in
		/// this class sets it back to true.
		/// </summary>
		public bool Enabled
		{
			get { return Active; }
			set 
            {
                if (Active != value)
                {
                    Active = value;
                }
            }
		}

		public void ShowToolTip(string text)
		{
			// Repeated identical text returns early, so SetToolTip runs only when the text
			// changes.
			if (m_TipText == text)
			{
				return;
			}

			SetToolTip(m_pClient, text);
			m_TipText = text;
		}

		public void SetPosition(Point pos)
		{
			m_pPosition = pos;
            m_pPosition.Offset(15, 15);
		}

		public void SetTextColor(Color color)
		{
			ForeColor = color;
		}

       #endregion
    }
}
