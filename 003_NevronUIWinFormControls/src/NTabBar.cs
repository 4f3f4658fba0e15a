using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The tab header area of an NTabControl: holds the strip of the pages and the scroll and close
	/// buttons, and scrolls the strip when its tabs do not fit.
	/// </summary>
	internal class NTabBar : NTabStripHost
	{
		#region Construction
		internal NTabBar(NTabControl tabControl)
		{
			m_TabControl = tabControl;
			m_bHasArrows = true;

			m_LeftArrow = CreateButton(NCloseButtonStyle.LeftScroll, "Scroll Left");
			m_RightArrow = CreateButton(NCloseButtonStyle.RightScroll, "Scroll Right");
			m_CloseBtn = CreateButton(NCloseButtonStyle.Close, "Close");
			m_LeftArrow.Click += new EventHandler(OnLeftArrowClick);
			m_RightArrow.Click += new EventHandler(OnRightArrowClick);
			m_CloseBtn.Click += new EventHandler(OnCloseClick);

			m_TabStrip = new NTabControlStrip();
			m_TabStrip.Parent = this;
			m_Buttons.BringToFront();

			Parent = tabControl;
		}
		#endregion

		#region Overrides
		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			UpdateScroller();
		}
		internal override void RelayoutAndInvalidate()
		{
			UpdateScroller();
			base.RelayoutAndInvalidate();
		}
		#endregion

		#region Methods
		/// <summary>
		/// Shows the arrows when the strip is longer than the bar (and arrows are on) and the close
		/// button when it is on, places them at the far end, keeps the scroll position of the strip
		/// within its range and enables the buttons that can act.
		/// </summary>
		internal void UpdateScroller()
		{
			if (m_TabStrip == null)
				return;

			bool vertical = IsVertical;
			int length = vertical ? Height : Width;
			int stripLength = vertical ? m_TabStrip.Height : m_TabStrip.Width;
			int closeLength = m_bHasClose ? c_ButtonSize + 1 : 0;
			bool arrows = m_bHasArrows && stripLength > length - closeLength;

			int position = 1;
			position = PlaceButton(m_LeftArrow, arrows, position, vertical);
			position = PlaceButton(m_RightArrow, arrows, position, vertical);
			position = PlaceButton(m_CloseBtn, m_bHasClose, position, vertical);
			m_iPanelLength = position > 1 ? position : 0;

			m_Buttons.Bounds = vertical
				? new Rectangle(0, Height - m_iPanelLength, Width, m_iPanelLength)
				: new Rectangle(Width - m_iPanelLength, 0, m_iPanelLength, Height);
			m_Buttons.Visible = m_iPanelLength > 0;
			m_Buttons.BringToFront();

			int minOffset = Math.Min(0, length - m_iPanelLength - stripLength);
			m_iScrollOffset = Math.Max(minOffset, Math.Min(0, m_iScrollOffset));
			m_TabStrip.Location = vertical ? new Point(0, m_iScrollOffset) : new Point(m_iScrollOffset, 0);

			m_LeftArrow.Enabled = Enabled && m_iScrollOffset < 0;
			m_RightArrow.Enabled = Enabled && m_iScrollOffset > minOffset;
			m_CloseBtn.Enabled = Enabled && m_TabStrip.m_SelectedTab != null;
		}
		/// <summary>
		/// Scrolls the strip so that the tab stands completely in the free part of the bar.
		/// </summary>
		/// <returns>Whether the strip was scrolled</returns>
		internal bool EnsureVisible(NTab tab)
		{
			if (tab == null)
				return false;

			bool vertical = IsVertical;
			int available = (vertical ? Height : Width) - m_iPanelLength;
			int start = vertical ? tab.m_Bounds.Top : tab.m_Bounds.Left;
			int end = vertical ? tab.m_Bounds.Bottom : tab.m_Bounds.Right;

			int offset = m_iScrollOffset;
			if (end + offset > available)
				offset = available - end;
			if (start + offset < 0)
				offset = -start;

			if (offset == m_iScrollOffset)
				return false;

			m_iScrollOffset = offset;
			UpdateScroller();
			return true;
		}
		#endregion

		#region Implementation
		private bool IsVertical
		{
			get { return m_TabStrip.m_TabAlign == TabAlign.Left || m_TabStrip.m_TabAlign == TabAlign.Right; }
		}
		private NTabCloseButton CreateButton(NCloseButtonStyle style, string tooltip)
		{
			NTabCloseButton button = new NTabCloseButton(style);
			button.m_sTooltip = tooltip;
			button.Size = new Size(c_ButtonSize, c_ButtonSize);
			return button;
		}
		/// <summary>
		/// Shows or hides a button in the panel and places a shown one at the position along the
		/// panel, centred across it; returns the next position.
		/// </summary>
		private int PlaceButton(NTabCloseButton button, bool show, int position, bool vertical)
		{
			button.Visible = show;
			if (!show)
				return position;

			if (button.Parent != m_Buttons)
				m_Buttons.Controls.Add(button);

			button.Location = vertical
				? new Point((Width - c_ButtonSize) / 2, position)
				: new Point(position, (Height - c_ButtonSize) / 2);

			return position + c_ButtonSize + 1;
		}
		private void ScrollBy(int amount)
		{
			m_iScrollOffset += amount;
			UpdateScroller();
		}
		private void OnLeftArrowClick(object sender, EventArgs e)
		{
			ScrollBy(m_TabStrip.m_iScrollAmount);
		}
		private void OnRightArrowClick(object sender, EventArgs e)
		{
			ScrollBy(-m_TabStrip.m_iScrollAmount);
		}
		/// <summary>
		/// Closes the selected page: it leaves the tab control.
		/// </summary>
		private void OnCloseClick(object sender, EventArgs e)
		{
			NTabPage page = m_TabControl.SelectedTab;
			if (page != null && m_TabControl.m_TabPages.Contains(page))
				m_TabControl.m_TabPages.Remove(page);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the panel of the bar buttons.
		/// </summary>
		internal Panel m_Panel
		{
			get { return m_Buttons; }
		}
		#endregion

		#region Fields
		internal NTabControl m_TabControl;
		internal NTabCloseButton m_LeftArrow;
		internal NTabCloseButton m_RightArrow;
		internal NTabCloseButton m_CloseBtn;
		internal bool m_bHasArrows;
		internal bool m_bHasClose;
		/// <summary>
		/// How far the strip is scrolled back (zero or negative).
		/// </summary>
		internal int m_iScrollOffset;
		/// <summary>
		/// The length of the button panel along the bar.
		/// </summary>
		internal int m_iPanelLength;
		internal const int c_ButtonSize = 14;
		#endregion
	}
}
