/*
 * Draws the small toggle buttons on a trend chart and keeps them in step with the curves and
 * scales they belong to. There is one button per curve, plus follow-mode, scale and size buttons
 * tied to a scale. The abstract base holds the pressed, hover and visible state, a hit region and
 * tooltip text. DrawFlatItem draws a flat frame with a gradient fill, then calls the subclass's
 * DrawContents for the icon, symbol or square inside. UpdateData copies state from the linked
 * curve or scale into the button, and ClickButtonDown writes the toggled value back, so the
 * pressed flag follows the model. CTrendButtonList runs drawing, region assignment, hit testing
 * and registration over one kind of button; CButtonList groups four such lists, and CTVLineStyle
 * wraps a line style with defaults for when none is attached.
 */
using System;
using System.Drawing;
using System.IO;
using LANTAVIA.Libraries;
using LANTAVIA.Libraries.TrendLib;
using LANTAVIA.Libraries.TrendLib.MfcLib;

namespace TrendViewer3.Net20
{
	internal abstract class CTrendButton : CTrendObiator
	{
		internal Color BUTTON_HIGHLIGHT = Color.FromArgb(182, 189, 210);
        #region Enums
		/// <summary>
		/// The numeric value of each kind is what OnHitTest reports through its ref item argument,
		/// so callers can tell which list a hit came from: -1 invalid, then 0 to 3 for curve,
		/// follow-mode, scale and size.
		/// </summary>
		internal enum eTypes
		{
            tcInvalid=-1,
            tcCurveButton = 0,
			tcFmButton = 1,
			tcScaleButton,
			tcSizeButton
		} ;
        #endregion

        #region Abstract Methods
		internal abstract void CreateButton() ;
		internal abstract void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip);
		internal abstract void DrawContents(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CRectEx rect) ;
		internal abstract void ClickButtonDown() ;
		internal abstract void ClickButtonUp() ;
		internal abstract CTrendScale GetTrendScale() ;
		internal enum AnonymousEnum
		{
			FB_ALIGN_HORIZ,
			FB_ALIGN_HORIZ_RIGHT,
			FB_ALIGN_VERT
        }
        #endregion

        #region Fields
		/// <summary>
		/// Screen rectangle used both for drawing and for hit testing;
		/// CTrendButtonList.SetButtonRegion replaces it by index.
		/// </summary>
		private CButtonRegion m_Region = new CButtonRegion() ;
		private Color m_BkColor = Color.Empty;
		/// <summary>
		/// For curve and follow-mode buttons this is refreshed from the model by UpdateData, and
		/// ClickButtonDown reads it to decide the new value.
		/// </summary>
		private bool m_bIsPressed ;
		private bool m_bButtonCreated ;
		private bool m_bHover ;
		/// <summary>
		/// Becomes true only after DrawFlatItem has drawn the button, and false when it is skipped,
		/// so OnHitTest ignores buttons that were not drawn.
		/// </summary>
		private bool m_bVisible ;
		private bool m_bFrame ;
		private AnonymousEnum m_Align ;
		private string m_ToolTipText = string.Empty;
		private Color m_ToolTipTextColor = Color.Empty;
		private eTypes m_Type ;
		private int m_RegionList ;
		/// <summary>
		/// Set on each draw from the caller's tooltip; ActivateTooltip and SetTooltipPosition use
		/// it.
		/// </summary>
		private LANTAVIA.Libraries.TrendLib.CTooltip m_pToolTip ;
        #endregion

        #region Constructors
		/// <summary>
		/// Buttons start not created, not pressed, not hovered and not visible, with a black
		/// tooltip text colour, until a subclass calls CreateButton and the first draw happens.
		/// </summary>
		internal CTrendButton() : base(5)
		{
			m_bButtonCreated = false ;
			m_bIsPressed = false ;
			m_bHover = false ;
			m_bFrame = false ;
			m_Align = AnonymousEnum.FB_ALIGN_HORIZ ;
			m_bVisible = false ;
			m_ToolTipTextColor = Color.FromArgb(0, 0, 0) ;
		}

		internal CTrendButton(short instId) : base(5, instId)
		{
			m_bButtonCreated = false ;
			m_bIsPressed = false ;
			m_bHover = false ;
			m_bFrame = false ;
			m_Align = AnonymousEnum.FB_ALIGN_HORIZ ;
			m_bVisible = false ;
			m_ToolTipTextColor = Color.FromArgb(0, 0, 0) ;
		}
        #endregion

		internal void Dispose()
		{
		}

		internal void SetToolTipText(string spText)
		{
			m_ToolTipText = spText ;
		}

		internal void SetToolTipTextColor(Color color)
		{
			m_ToolTipTextColor = color ;
		}

		internal bool GetButtonCreate()
		{
			return m_bButtonCreated ;
		}

		internal void SetButtonCreate(bool value)
		{
			m_bButtonCreated = value ;
		}

		protected internal void ActivateTooltip()
		{
			ActivateTooltip(true) ;
		}

		/// <summary>
		/// The tooltip is shown only when activation is requested and the tooltip reports itself
		/// created and enabled. The colour is set both through the library call and on the
		/// underlying Windows Forms ToolTip before the text is shown.
		/// </summary>
		protected internal void ActivateTooltip(bool bActivate)
		{
			if (bActivate & m_pToolTip.IsCreated & m_pToolTip.Enabled)
			{
                m_pToolTip.SetTextColor(m_ToolTipTextColor);
                ((System.Windows.Forms.ToolTip)m_pToolTip).ForeColor = m_ToolTipTextColor;
				m_pToolTip.ShowToolTip(m_ToolTipText) ;
			}
		}


		internal bool GetPressed()
		{
			return m_bIsPressed ;
		}

		internal void SetPressed(bool value)
		{
			m_bIsPressed = value ;
		}

		internal void SetBackColor(Color value)
		{
			m_BkColor = value ;
		}

		internal bool GetHover()
		{
			return m_bHover ;
		}

		/// <summary>
		/// Entering hover also pops up the tooltip; leaving it does not hide anything here.
		/// </summary>
		internal void SetHover(bool value)
		{
			m_bHover = value ;
			ActivateTooltip(value) ;
		}

		internal eTypes GetTypeButton()
		{
			return m_Type ;
		}

		internal void SetTypeButton(eTypes value)
		{
			m_Type = value ;
		}

		internal bool GetVisible()
		{
			return m_bVisible ;
		}

		internal void SetVisible(bool value)
		{
			m_bVisible = value ;
		}

		internal bool GetFrame()
		{
			return m_bFrame ;
		}

		internal void SetFrame(bool value)
		{
			m_bFrame = value ;
		}

		/// <summary>
		/// Draw order: remember the tooltip, skip an empty region, build the outline, fill and
		/// frame according to pressed and hover, let the subclass draw its contents, then mark the
		/// button visible.
		/// </summary>
		internal void DrawFlatItem(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pDC, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
			m_pToolTip = pToolTip ;
			m_pToolTip.Enabled = true ;

			// Works on a clone so the offsets below never change the stored region.
			CRectEx rect = m_Region.GetRect().Clone();

			Pen pen = new Pen(System.Drawing.SystemColors.ButtonShadow);
			System.Drawing.Drawing2D.GraphicsPath gp ;
			// The brush rectangle reaches 20 pixels above and left of the button and 10 beyond its
			// right and bottom edges. At 90 degrees the gradient runs top to bottom, from the menu
			// highlight colour to the menu colour.
			System.Drawing.Drawing2D.LinearGradientBrush GradBrush = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(rect.X - 20, rect.Y - 20, rect.Width + 30, rect.Height + 30), System.Drawing.SystemColors.MenuHighlight, System.Drawing.SystemColors.Menu, 90) ;

			// Only a region with both width and height zero is treated as hidden here;
			// CTrendButtonList.Draw already skips a region where either one is zero.
			if ((rect.Width == 0) & (rect.Height == 0))
			{
				SetVisible(false) ;
				return ;
			}

			// Twelve points trace the border with each corner cut by one pixel. For a rect at
			// (0,0) sized 10x10 the path runs (1,0), (9,0), (9,1), (10,1), (10,9), (9,9), (9,10),
			// (1,10), (1,9), (0,9), (0,1), (1,1).
			System.Drawing.Point[] points = new Point[]{new Point(rect.X + 1, rect.Y), new Point(rect.X + rect.Width - 1, rect.Y), new Point(rect.X + rect.Width - 1, rect.Y + 1), new Point(rect.X + rect.Width, rect.Y + 1), new Point(rect.X + rect.Width, rect.Y + rect.Height - 1), new Point(rect.X + rect.Width - 1, rect.Y + rect.Height - 1), new Point(rect.X + rect.Width - 1, rect.Y + rect.Height), new Point(rect.X + 1, rect.Y + rect.Height), new Point(rect.X + 1, rect.Y + rect.Height - 1), new Point(rect.X, rect.Y + rect.Height - 1), new Point(rect.X, rect.Y + 1), new Point(rect.X + 1, rect.Y + 1)} ;

			gp = new System.Drawing.Drawing2D.GraphicsPath() ;
			gp.AddLines(points) ;

			// A pressed button always gets its frame and gets the gradient only under the mouse;
			// an unpressed one is drawn flat with nothing unless hovered.
			if (m_bIsPressed)
			{
				if (m_bHover)
				{
					// The fill is inset one pixel on every side so it stays inside the cut-corner
					// outline.
					pDC.FillRectangle(GradBrush, rect.X + 1, rect.Y + 1, rect.Width - 2, rect.Height - 2);
				}
                pDC.DrawPath(pen, gp);
			}
			else
			{
				if (m_bHover)
				{
					pDC.FillRectangle(GradBrush, rect.X + 1, rect.Y + 1, rect.Width - 2, rect.Height - 2);
                    pDC.DrawPath(pen, gp);
				}
			}

			DrawContents(pDC, rect) ;

			SetVisible(true) ;
		}

		internal void SetRegionList(int index)
		{
			m_RegionList = index ;
		}

		internal CButtonRegion GetRegion()
		{
			return m_Region ;
		}

		internal void SetRegion(CButtonRegion region)
		{
			m_Region = region ;
		}

		/// <summary>
		/// Splits an item rectangle into an image rectangle and a text rectangle according to
		/// m_Align. Example for FB_ALIGN_HORIZ without text: an item 40 wide and 24 high with a
		/// 16x16 image moves the image left edge by 12 and its top by 4, centring it.
		/// </summary>
		protected internal void PrepareImageRect(bool bHasText, uint dwWidth, uint dwHeight, LANTAVIA.Libraries.TrendLib.CRectEx rItem, ref LANTAVIA.Libraries.TrendLib.CRectEx rText, ref LANTAVIA.Libraries.TrendLib.CRectEx rImage)
		{
			CRectEx rTmp = new CRectEx() ;

			rImage.CopyRect(rItem) ;
			switch (m_Align)
			{
				case AnonymousEnum.FB_ALIGN_HORIZ:
					if (bHasText)
					{
						// With text, the image sits 3 pixels from the left and the text starts
						// after the image width plus the same 3-pixel gap.
						rImage.Left += 3 ;
						rText.Left += (int)dwWidth + 3 ;
					}
					else
					{
						rImage.Left += (rImage.Width - (int) dwWidth) / 2 ;
					}
					rImage.Top += (rImage.Height - (int) dwHeight) / 2 ;
				    break;
				case AnonymousEnum.FB_ALIGN_HORIZ_RIGHT:
					if (bHasText)
					{
						rText.Right = rText.Width - (int) dwWidth - 3 ;
						rText.Left = 3 ;
						rImage.Left = rTmp.Right - (int) dwWidth - 3 ;
						rImage.Top += (rImage.Height - (int) dwHeight) / 2 ;
					}
					else
					{
						rImage.Left += (rImage.Width - (int) dwWidth) / 2 ;
					}
				    break;
				case AnonymousEnum.FB_ALIGN_VERT:
					// Vertical layout always centres the image horizontally; with text the image
					// top is set to 3 and the text is pushed down by the image height.
					rImage.Left += (rImage.Width - (int) dwWidth) / 2 ;
					if (bHasText)
					{
						rImage.Top = 3 ;
						rText.Top += (int)dwHeight ;
					}
					else
					{
						rImage.Top += (rImage.Height - (int) dwHeight) / 2 ;
					}
				    break;
			}
		}
		/// <summary>
		/// Called from hit testing with the mouse point, so the tooltip appears where the cursor
		/// is; it does nothing before the first draw has supplied a tooltip.
		/// </summary>
		public void SetTooltipPosition(Point pos)
		{
			if (m_pToolTip != null)
			{
				m_pToolTip.SetPosition(pos);
			}
		}

		internal int DataExchange(LANTAVIA.Libraries.CSubject pSubject, LANTAVIA.Libraries.CEventData eventId)
		{
			return 0 ;
		}

		internal virtual void UpdateData()
		{
		}
	} //	 CTrendButton

	internal class CIconButton : CTrendButton
	{
        /// <summary>
        /// Slot 0 is drawn while hovered, slot 1 otherwise; see DrawIcon.
        /// </summary>
        private CIconButton.sIcon[] m_Icons = new CIconButton.sIcon[2];

		internal CIconButton() : base()
		{
			m_Icons[0] = new CIconButton.sIcon() ;
			m_Icons[1] = new CIconButton.sIcon() ;
		}

		internal CIconButton(short instId) : base(instId)
		{
			m_Icons[0] = new CIconButton.sIcon() ;
			m_Icons[1] = new CIconButton.sIcon() ;
		}

		internal void Dispose()
		{
		}

		/// <summary>
		/// Stores the icon in the given slot; the index must be 0 or 1 or the array access throws.
		/// </summary>
		private bool SetIcon(int index, System.Drawing.Icon hIcon)
		{
			m_Icons[index].hIcon = hIcon ;
			m_Icons[index].dwWidth = (uint)2L ;
			m_Icons[index].dwHeight = (uint)2L ;

			return true ;
		}

		protected internal virtual void FreeResources()
		{
			FreeResources(true) ;
		}

		protected internal virtual void FreeResources(bool bCheckForNULL)
		{
		}

		internal void SetIcon(string nIconIn)
		{
			SetIcon(nIconIn, string.Empty) ;
		}

		/// <summary>
		/// Loads both icons from resources embedded in the executing assembly by name. A missing
		/// resource or a failed load is caught and leaves that icon null; an empty name never
		/// creates an icon.
		/// </summary>
		internal void SetIcon(string nIconIn, string nIconOut)
		{
            System.Drawing.Icon hIconIn = null;
            System.Drawing.Icon hIconOut = null;

            Stream st = null;
            try
            {
                st = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(nIconIn);
                if (nIconIn != string.Empty)
                {
                    hIconIn = new Icon(st);
                }
            }
            catch (System.Exception)
            {
            }
            try
            {
                // The same stream variable is reused for the second lookup, so a failure here does
                // not affect the icon already loaded.
                st = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(nIconOut);
                if (nIconOut != string.Empty)
                {
                    hIconOut = new Icon(st);
                }
            }
            catch (System.Exception)
            {
            }

			SetIcon(hIconIn, hIconOut) ;
		}

		internal void SetIcon(System.Drawing.Icon hIconIn)
		{
			System.Drawing.Icon hIcon = null ;
			SetIcon(hIconIn, hIcon) ;
		}

		/// <summary>
		/// A null first icon leaves both slots unchanged, and a null second icon leaves slot 1 as
		/// it was.
		/// </summary>
		internal void SetIcon(System.Drawing.Icon hIconIn, System.Drawing.Icon hIconOut)
		{
			bool bRc ;

			if (hIconIn == null)
			{
				return ;
			}

			bRc = SetIcon(0, hIconIn) ;
			if (bRc)
			{
				if (hIconOut != null)
				{
					bRc = SetIcon(1, hIconOut) ;
				}
			}
		}

		/// <summary>
		/// The icon is always drawn 16x16, centred on rItem; bHasTitle and rText do not change the
		/// result. Example: rItem at (10,20) sized 30x20 has centre (25,30), so the icon is drawn
		/// at (17,22).
		/// </summary>
		internal virtual void DrawIcon(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pDC, bool bHasTitle, LANTAVIA.Libraries.TrendLib.CRectEx rItem, LANTAVIA.Libraries.TrendLib.CRectEx rText)
		{
			System.Drawing.Icon hIcon = null ;

			if (GetHover())
			{
				hIcon = m_Icons[0].hIcon ;
			}
			else
			{
				hIcon = m_Icons[1].hIcon ;
			}

			Rectangle drawrect = new Rectangle(rItem.X, rItem.Y, rItem.Width, rItem.Height) ;

			Point center = new Point(rItem.X + (rItem.Width / 2), rItem.Y + (rItem.Height / 2)) ;
			drawrect.X = center.X - (16 / 2) ;
			drawrect.Y = center.Y - (16 / 2) ;
			drawrect.Width = 16 ;
			drawrect.Height = 16 ;

			pDC.DrawIcon(hIcon, drawrect) ;
		}

		internal override void CreateButton()
		{
		}

		internal override void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
		}

		internal override void DrawContents(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CRectEx rect)
		{
		}

		internal override void ClickButtonDown()
		{
		}

		internal override void ClickButtonUp()
		{
		}

		internal override CTrendScale GetTrendScale()
		{
			return null ;
		}

		private class sIcon
		{
            internal System.Drawing.Icon hIcon;
            internal uint dwWidth;
			internal uint dwHeight ;

			public void SetIcon(System.Drawing.Icon icon)
			{
				hIcon = icon ;
			}

		} ;
	} //CIconButton

	internal class CTrendCurveButton : CTrendButton
	{
		private CTrendCurve m_pCurve ;

		internal CTrendCurveButton() : base()
		{
			m_pCurve = null ;
		}

		internal CTrendCurveButton(short instId) : base(instId)
		{
			m_pCurve = null ;
		}

		internal void Dispose()
		{
		}

		internal void SetTrendCurve(CTrendCurve curve)
		{
			m_pCurve = curve ;
		}

		internal CTrendCurve GetTrendCurve()
		{
			return m_pCurve ;
		}

		/// <summary>
		/// Only acts once CreateButton has run. The pressed state mirrors the curve's visibility,
		/// and the tooltip reads "curve text [y-scale text]".
		/// </summary>
		internal override void UpdateData()
		{
			string tooltipText ;

			if (GetButtonCreate())
			{
				SetPressed(m_pCurve.GetVisible()) ;

				tooltipText = string.Format("{0} [{1}]", m_pCurve.GetText(), (m_pCurve.GetYScale()).GetText()) ;

				SetToolTipText(tooltipText) ;

				// Set the tool tip text color equal to the line color.
				SetToolTipTextColor(m_pCurve.GetLineStyle().GetColor()) ;
			}
		}

		internal override void CreateButton()
		{
			SetButtonCreate(true) ;
		}

		internal override void Draw(CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
			DrawFlatItem(pdc, pToolTip) ;
		}

		/// <summary>
		/// Draws a marker for the curve in the middle of the button, using the curve colour as a
		/// solid 1-pixel line style.
		/// </summary>
		internal override void DrawContents(CTrendGraphics pdc, CRectEx rect)
		{
			System.Drawing.Point uppLeftButton;

			uppLeftButton = new System.Drawing.Point() ;
            CLineStyle lineStyle = new CLineStyle();
			lineStyle.SetColor(m_pCurve.GetLineStyle().GetColor()) ;
			lineStyle.SetStyle(System.Drawing.Drawing2D.DashStyle.Solid) ;
			lineStyle.SetWidth(1) ;

			// The halving is integer division before the rounding, so an odd width of 21 gives an
			// offset of 10.
			uppLeftButton.X = rect.Left + (int) System.Math.Round((double)(rect.Width/2), MidpointRounding.AwayFromZero) ; 
			uppLeftButton.Y = rect.Top + (int) System.Math.Round((double)(rect.Height/2), MidpointRounding.AwayFromZero) ; 

			CTrendScale xScale = m_pCurve.GetXScale();
			// The marker size comes from the x-scale font size, negated and reduced by 2. A font
			// size of -8 gives 6; the four coordinates below are then X+5, Y+5, X-5 and Y-5 around
			// the centre point.
			int size = xScale.GetFontSize() * -1 - 2 ;

			CCurveSymbol sym = m_pCurve.GetSymbol();

			// A curve without a symbol is shown as a filled square in its colour.
			if (sym.GetValue() == enumCurveSymbols.tcInvalid)
			{
				// Filled rectangle.
                System.Drawing.SolidBrush br = new System.Drawing.SolidBrush(lineStyle.GetColor());
                CRectEx r = new CRectEx((uppLeftButton.X - size / 2 * -1) + 2, (uppLeftButton.Y - size / 2 * -1) + 2, (uppLeftButton.X + size / 2 * -1) - 2, (uppLeftButton.Y + size / 2 * -1) - 2);
				pdc.FillRectangle(br, r.CloneAsRectangle());
			}
			else
			{
                // The current transform is saved so the 180-degree rotation about the marker
                // centre applies only to this symbol and is restored afterwards.
                System.Drawing.Drawing2D.Matrix matrix = pdc.Transform;

                int nAlpha = 180;

                CRectEx drawRect = new CRectEx((uppLeftButton.X - size / 2 * -1) + 2, (uppLeftButton.Y - size / 2 * -1) + 2, (uppLeftButton.X + size / 2 * -1) - 2, (uppLeftButton.Y + size / 2 * -1) - 2);

                pdc.TranslateTransform(drawRect.X + drawRect.Width / 2, drawRect.Y + drawRect.Height / 2);
                pdc.RotateTransform(nAlpha);
                pdc.TranslateTransform(-drawRect.X - drawRect.Width / 2, -drawRect.Y - drawRect.Height / 2);
                sym.DrawSymbol(pdc, lineStyle, uppLeftButton, size, true);
                pdc.Transform = matrix;
			}
		}

		/// <summary>
		/// Sets visibility to the opposite of the pressed state, which UpdateData copied from the
		/// curve, then signals the curve change. The button's own pressed flag is updated on the
		/// next UpdateData.
		/// </summary>
		internal override void ClickButtonDown()
		{
            m_pCurve.SetVisible(!GetPressed()) ;
            m_pCurve.CurveChanged();
		}

		internal override void ClickButtonUp()
		{
		}

		internal override CTrendScale GetTrendScale()
		{
			return null ;
		}

	} // CTrendCurveButton

	internal class CTrendFMButton : CIconButton
	{
        private CTrendScale m_pScale;

		internal CTrendFMButton() : base()
		{
		}

		internal CTrendFMButton(short instId) : base(instId)
		{
		}

		internal void Dispose()
		{
		}

		internal void SetTrendScale(CTrendScale scale)
		{
			m_pScale = scale ;
		}

		/// <summary>
		/// Pressed state mirrors the scale's follow mode, refreshed only after CreateButton.
		/// </summary>
		internal override void UpdateData()
		{
			bool bFollowMode ;

			if (GetButtonCreate())
			{
				bFollowMode = m_pScale.GetFollowMode() ;
				SetPressed(bFollowMode) ;
			}
		}

		internal override void CreateButton()
		{
			SetButtonCreate(true) ;
		}

		/// <summary>
		/// A disabled or hidden scale hides its button and skips drawing, which also keeps it out
		/// of hit testing.
		/// </summary>
		internal override void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
			if (!m_pScale.GetEnabled() | !m_pScale.GetVisible())
			{
				SetVisible(false);
			}
			else
			{
				DrawFlatItem(pdc, pToolTip);
			}
		}

		/// <summary>
		/// On each draw the icon is reloaded from an embedded resource named after this class's
		/// namespace, choosing the On or Off image by follow mode. Both slots get the same image,
		/// so hover does not change the icon. Any failure skips the icon without breaking the rest
		/// of the chart drawing.
		/// </summary>
		internal override void DrawContents(CTrendGraphics pdc, CRectEx rect)
		{
			try
			{
				string iconName = string.Empty ;
				string zipName = this.GetType().Namespace;
				if (m_pScale.GetFollowMode())
				{
					iconName = zipName + ".Ressource.ScaleFM_On.ico" ;
				}
				else
				{
					iconName = zipName + ".Ressource.ScaleFM_Off.ico" ;
				}

				SetIcon(iconName, iconName) ;

				DrawIcon(pdc, false, rect, rect) ;
			}
			catch (System.Exception)
			{
			}
		}

		/// <summary>
		/// Toggles follow mode from the pressed state, which mirrors follow mode after UpdateData.
		/// </summary>
		internal override void ClickButtonDown()
		{
			m_pScale.SetFollowMode(!GetPressed()) ;
		}

		internal override void ClickButtonUp()
		{
		}

		internal override CTrendScale GetTrendScale()
		{
			return m_pScale ;
		}

	} // CTrendFMButton

	internal class CTrendScaleButton : CIconButton
	{
		private CTrendScale m_pScale ;
		private bool m_bClicked ;

		internal CTrendScaleButton() : base()
		{
		}

		internal CTrendScaleButton(short instId) : base(instId)
		{
			m_bClicked = false ;
		}

		internal void Dispose()
		{
		}

		internal void SetTrendScale(CTrendScale scale)
		{
			m_pScale = scale ;
		}

		/// <summary>
		/// The tooltip shows the scale text in brackets, coloured with the scale's fore colour.
		/// </summary>
		internal override void UpdateData()
		{
			string tooltipText ;

			if (GetButtonCreate())
			{
				tooltipText = string.Format("[{0}]", m_pScale.GetText()) ;

				SetToolTipText(tooltipText) ;

				// Set the tool tip text color equal to the line color.
				SetToolTipTextColor(m_pScale.GetForeColor()) ;
			}
		}

		internal override void CreateButton()
		{
			SetButtonCreate(true) ;
		}

		internal override void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
			if (!m_pScale.GetEnabled() | !m_pScale.GetVisible())
			{
				SetVisible(false) ;
			}
			else
			{
				DrawFlatItem(pdc, pToolTip) ;
			}
		}

		/// <summary>
		/// Loads an embedded icon by namespace-based name on each draw and centres it; exceptions
		/// are swallowed so a missing resource leaves the button frame only.
		/// </summary>
		internal override void DrawContents(CTrendGraphics pdc, CRectEx rect)
		{
			try
			{
                string iconName = string.Empty;
                string zipName = this.GetType().Namespace;
				if (m_bClicked)
				{
                    iconName = zipName + ".Ressource.ScaleButton_Off.ico";
				}
				else
				{
                    iconName = zipName + ".Ressource.ScaleButton_Off.ico";
				}

			    SetIcon(iconName, iconName) ;

			    DrawIcon(pdc, false, rect, rect) ;
            }
			catch (System.Exception)
			{
			}
		}

		/// <summary>
		/// m_bClicked is set on mouse down and cleared on mouse up, and DrawContents reads it.
		/// </summary>
		internal override void ClickButtonDown()
		{
			m_bClicked = true ;
		}

		internal override void ClickButtonUp()
		{
			m_bClicked = false ;
		}

		internal override CTrendScale GetTrendScale()
		{
			return m_pScale ;
		}

	} // CTrendScaleButton

	internal class CTrendSizeButton : CTrendButton
	{
		private CTrendScale m_pScale ;
		private bool m_bClicked ;

		internal CTrendSizeButton() : base()
		{
		}

		internal CTrendSizeButton(short instId) : base(instId)
		{
			m_bClicked = false ;
		}

		internal void Dispose()
		{
		}

		internal void SetTrendScale(CTrendScale scale)
		{
			m_pScale = scale ;
		}

		/// <summary>
		/// Pressed state mirrors the scale's follow mode, as for the follow-mode button.
		/// </summary>
		internal override void UpdateData()
		{
			bool bFollowMode ;

			if (GetButtonCreate())
			{
				bFollowMode = m_pScale.GetFollowMode() ;
				SetPressed(bFollowMode) ;
			}
		}

		internal override void CreateButton()
		{
			SetButtonCreate(true) ;
		}

		internal override void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
			if (!m_pScale.GetEnabled() | !m_pScale.GetVisible())
			{
				SetVisible(false) ;
			}
			else
			{
				DrawFlatItem(pdc, pToolTip) ;
			}
		}

		/// <summary>
		/// The content is a plain black rectangle on the full button area.
		/// </summary>
		internal override void DrawContents(CTrendGraphics pdc, CRectEx rect)
		{
            System.Drawing.Pen rectPen = new Pen(Brushes.Black);
            pdc.DrawRectangle(rectPen, rect.CloneAsRectangle());
		}

		internal override void ClickButtonDown()
		{
			m_bClicked = true ;
		}

		internal override void ClickButtonUp()
		{
			m_bClicked = false ;
		}

		internal override CTrendScale GetTrendScale()
		{
			return m_pScale ;
		}

	} // CTrendSizeButton

	internal class CTrendButtonList : CTrendObiatorList
	{
		/// <summary>
		/// The size argument does not reach the base constructor, which always receives 5 and
		/// false.
		/// </summary>
		internal CTrendButtonList() : this(10)
		{
		}

		internal CTrendButtonList(int size) : base(5, false)
		{
		}

		internal void Dispose()
		{
		}

		/// <summary>
		/// A region with zero width or zero height marks the button hidden without calling its
		/// Draw, so it cannot be hit-tested.
		/// </summary>
		internal void Draw(LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics pdc, LANTAVIA.Libraries.TrendLib.CTooltip pToolTip)
		{
			CTrendButton pButton;

			for (int i=0 ; i < GetCount(); i++)
			{
				pButton = GetButton(i);
				CButtonRegion pRegion = pButton.GetRegion();
				CRectEx r = pRegion.GetRect();
				if ((r.Width == 0) | (r.Height == 0))
				{
					pButton.SetVisible(false);
				}
				else
				{
					pButton.Draw(pdc, pToolTip);
				}
			}
		}

		/// <summary>
		/// Returns null for an empty slot or for an object that fails the list's class check,
		/// rather than casting it.
		/// </summary>
		internal CTrendButton GetButton(int index)
		{
			CTrendObiator obiator = m_ObjectList[index];
			if ((obiator == null) | (! CheckClassId(obiator)))
			{
				return null ;
			}
			return (CTrendButton) obiator ;
		}

		internal void CreateRegionList(int count)
		{
		}

		/// <summary>
		/// Regions are assigned by position; buttons beyond the end of the region collection keep
		/// their current region.
		/// </summary>
		internal void SetButtonRegion(CButtonRegions regions)
		{
			for (int i=0 ; i < GetCount(); i++)
			{
				CTrendButton pButton = GetButton(i);
				if ((pButton != null) && (i <= regions.Count - 1))
				{
					pButton.SetRegion(regions[i]);
				}
			}
		}

		internal void Update()
		{
			for (int i=0 ; i < GetCount(); i++)
			{
				CTrendButton pButton = GetButton(i);
				pButton.UpdateData();
			}
		}

		/// <summary>
		/// Walks from the last index to the first, so removing an entry does not shift the items
		/// still to visit. With 3 buttons the order is 2, 1, 0. Each button is deregistered before
		/// it is removed.
		/// </summary>
		internal void DeleteButtons(ref LANTAVIA.Libraries.CSubiator pSubiator)
		{
			int nSize = GetCount();

			for (int i=0 ; i < nSize ; i++)
			{
				{
					CTrendButton pButton = GetButton(nSize - 1 - i);
					if (pButton != null)
					{
						pSubiator.Deregister(pButton) ;
						CTrendObiator tmpObj = (CTrendObiator) pButton ;
						Remove(tmpObj);
						pButton = null;
					}
				}
			}
		}

		/// <summary>
		/// Returns the first visible button in list order whose region contains the point. It moves
		/// the tooltip to that point and writes the button kind into item; item is left untouched
		/// on a miss.
		/// </summary>
		internal CTrendButton OnHitTest(System.Drawing.Point point, ref int item)
		{
			CTrendButton pButton ;
			
			for (int i=0 ; i < GetCount(); i++)
			{
				pButton = GetButton(i);
				CButtonRegion pRegion = pButton.GetRegion() ;
				CRectEx region = pRegion.GetRect();

				if (region.PtInRect(point) & pButton.GetVisible())
				{
					pButton.SetTooltipPosition(point);
					item = (int) pButton.GetTypeButton();
					return pButton;
				}
			}
			return null;
		}

		internal void Register(LANTAVIA.Libraries.CSubiator pSubiator)
		{
			Register(pSubiator, 0) ;
		}
		/// <summary>
		/// Registers every button from index first to the end, so a caller can register only
		/// buttons added after an earlier call.
		/// </summary>
		internal void Register(LANTAVIA.Libraries.CSubiator pSubiator, int first)
		{
			for (int i=first ; i < GetCount(); i++)
			{
				CTrendButton pButton = GetButton(i) ;
				pSubiator.Register(pButton) ;
			}
		}

	} //CTrendButtonList

	/// <summary>
	/// Holds one list per button kind, and each method fans out to all four lists in a fixed order.
	/// </summary>
	internal class CButtonList
	{
		private CTrendButtonList m_CurveButtonList = new CTrendButtonList() ;
		private CTrendButtonList m_FMButtonList = new CTrendButtonList() ;
		private CTrendButtonList m_ScaleButtonList = new CTrendButtonList() ;
		private CTrendButtonList m_SizeButtonList = new CTrendButtonList() ;

		internal CButtonList()
		{
		}

		internal void Dispose()
		{
		}

		internal CTrendButtonList GetCurveButtonList()
		{
			return m_CurveButtonList ;
		}

		internal CTrendButtonList GetFMButtonList()
		{
			return m_FMButtonList ;
		}

		internal CTrendButtonList GetScaleButtonList()
		{
			return m_ScaleButtonList ;
		}

		internal CTrendButtonList GetSizeButtonList()
		{
			return m_SizeButtonList ;
		}

		internal void Update()
		{
			m_CurveButtonList.Update() ;
			m_FMButtonList.Update() ;
			m_ScaleButtonList.Update() ;
			m_SizeButtonList.Update() ;
		}

		/// <summary>
		/// Each list first deregisters and removes its buttons one by one, then is emptied
		/// completely.
		/// </summary>
		internal void DeleteButtons(ref LANTAVIA.Libraries.CSubiator pSubiator)
		{
			m_CurveButtonList.DeleteButtons(ref pSubiator) ;
			m_CurveButtonList.RemoveAll() ;
			m_FMButtonList.DeleteButtons(ref pSubiator) ;
			m_FMButtonList.RemoveAll() ;
			m_ScaleButtonList.DeleteButtons(ref pSubiator) ;
			m_ScaleButtonList.RemoveAll() ;
			m_SizeButtonList.DeleteButtons(ref pSubiator) ;
			m_SizeButtonList.RemoveAll() ;
		}

		/// <summary>
		/// Lists are tried in the order curve, follow-mode, scale, size, and the first hit wins.
		/// Where regions overlap, a curve button takes precedence.
		/// </summary>
		internal CTrendButton OnHitTest(System.Drawing.Point point, ref int item)
		{
			CTrendButton pClickedButton = null ;

			// check the items here
			if ((pClickedButton = m_CurveButtonList.OnHitTest(point, ref item)) != null)
			{
				return pClickedButton ;
			}
			else if ((pClickedButton = m_FMButtonList.OnHitTest(point, ref item)) != null)
			{
				return pClickedButton ;
			}
			else if ((pClickedButton = m_ScaleButtonList.OnHitTest(point, ref item)) != null)
			{
				return pClickedButton ;
			}
			else if ((pClickedButton = m_SizeButtonList.OnHitTest(point, ref item)) != null)
			{
				return pClickedButton ;
			}
			return null ;
		}
	} //CButtonList

	//////////////////////////////////////////////////
	// CTVLineStyle
	//
	[System.Runtime.InteropServices.ComVisible(true)]
	public class CTVLineStyle
	{
		//////////////////////////////////////////////////
		// Construction
		//
		private CLineStyle m_pLineStyle ;
		/// <summary>
		/// Private, so outside code cannot create an unattached wrapper; the internal constructor
		/// always attaches a line style.
		/// </summary>
		private CTVLineStyle()
		{
			m_pLineStyle = null ;
		}

		internal CTVLineStyle(ref CLineStyle lineStyle)
		{
			Attach(ref lineStyle) ;
		}

		internal void Dispose()
		{
		}

		//////////////////////////////////////////////////
		// Implementation
		//
		internal void Attach(ref CLineStyle pLineStyle)
		{
			// Keeps a reference to the caller's line style, so changes made through the properties
			// below act on that shared object.
			m_pLineStyle = pLineStyle ;
		}

		/// <summary>
		/// Gets the underlying object
		/// </summary>
		internal CLineStyle GetObject()
		{
			return m_pLineStyle ;
		}

		/// <summary>
		/// Without an attached line style, reads return black and writes are ignored; the other
		/// properties follow the same rule with Solid, null and 0 as defaults.
		/// </summary>
		public System.Drawing.Color Color
		{
			get
			{
				if (m_pLineStyle != null)
				{
					return m_pLineStyle.GetColor() ;
				}
				return Color.FromArgb(0, 0, 0) ;
			}
			set
			{
				if (m_pLineStyle != null)
				{
					m_pLineStyle.SetColor(value) ;
				}
			}
		}

		public System.Drawing.Drawing2D.DashStyle Style
		{
			get
			{
				if (m_pLineStyle != null)
				{
					return m_pLineStyle.GetStyle() ;
				}
				return System.Drawing.Drawing2D.DashStyle.Solid ;
			}
			set
			{
				if (m_pLineStyle != null)
				{
					m_pLineStyle.SetStyle(value) ;
				}
			}
		}

		public float[] DashPattern
		{
			get
			{
				if (m_pLineStyle != null)
				{
					return m_pLineStyle.GetDashPattern() ;
				}
				return null;
			}
			set
			{
				if (m_pLineStyle != null)
				{
					m_pLineStyle.SetDashPattern(value) ;
				}
			}
		}

		public short Width
		{
			get
			{
				if (m_pLineStyle != null)
				{
					return m_pLineStyle.GetWidth() ;
				}
				return 0 ;
			}
			set
			{
				if (m_pLineStyle != null)
				{
					m_pLineStyle.SetWidth(value) ;
				}
			}
		}
	}
}
