/*
 * Hosts a tab strip's scroll-left, scroll-right, drop-down and close buttons in a panel at the far
 * end of the strip. CreateButtons must run first, because every layout and show method reads the
 * button fields. Each SetShow method stores its flag and calls UpdateLayout. UpdateLayout sizes
 * and places the panel (UpdateBounds), places the buttons inside it (UpdateButtons), and then sets
 * visibility and enabled states (UpdateButtonStates). Button clicks are forwarded to the owning
 * strip in m_Parent, which also supplies the alignment, the tabs and the scroll offset.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls;
internal class TabStripButtonPanel : Control
{
	internal NTabCloseButton m_CloseButton;

	internal NTabCloseButton m_ScrollLeftButton;

	internal NTabCloseButton m_ScrollRightButton;

	internal NTabCloseButton m_DropDownButton;

	internal bool m_ShowClose;

	internal bool m_ShowScroll;

	internal bool m_ShowDropDown;

	/// <summary>
	/// Size of one button; UpdateBounds and UpdateButtons derive all panel and button geometry from
	/// it.
	/// </summary>
	internal Size m_ButtonSize;

	/// <summary>
	/// Owning strip, used for layout and for forwarding clicks; OnPaint instead finds the renderer
	/// through the control's Parent.
	/// </summary>
	internal NTabStrip m_Parent;

	protected override void OnResize(EventArgs e)
	{
		base.OnResize(e);
		// Any resize, including the one UpdateBounds makes, places the buttons again.
		UpdateButtons();
	}

	protected override void OnPaint(PaintEventArgs e)
	{
		NTabStrip tabStrip = base.Parent as NTabStrip;
		NTabStripRenderer renderer = tabStrip.Renderer as NTabStripRenderer;
		if (renderer != null)
		{
			Rectangle clientRectangle = base.ClientRectangle;
			Graphics graphics = e.Graphics;
			renderer.DrawButtonPanel(graphics, clientRectangle, m_Parent.m_Layout.OutlineInfo);
		}
	}

	internal void CreateButtons()
	{
		m_CloseButton = new NTabCloseButton(NCloseButtonStyle.Close);
		m_CloseButton.Parent = this;
		m_CloseButton.m_sTooltip = "Close";
		m_ScrollLeftButton = new NTabCloseButton(NCloseButtonStyle.LeftScroll);
		m_ScrollLeftButton.Parent = this;
		m_ScrollLeftButton.m_sTooltip = "Scroll Left";
		m_ScrollRightButton = new NTabCloseButton(NCloseButtonStyle.RightScroll);
		m_ScrollRightButton.Parent = this;
		m_ScrollRightButton.m_sTooltip = "Scroll Right";
		m_DropDownButton = new NTabCloseButton(NCloseButtonStyle.DropDown);
		m_DropDownButton.Parent = this;
		m_DropDownButton.m_sTooltip = "Active Tabs";
		m_CloseButton.Click += ButtonClose_Click;
		m_ScrollLeftButton.Click += ButtonScrollLeft_Click;
		m_ScrollRightButton.Click += ButtonScrollRight_Click;
		// The drop-down button reacts on MouseUp with its own checks rather than on Click.
		m_DropDownButton.MouseUp += ButtonDropDown_MouseUp;
	}

	internal void UpdateButtons()
	{
		TabAlign align = m_Parent.m_TabAlign;
		m_ScrollLeftButton.Visible = m_ShowScroll;
		m_ScrollRightButton.Visible = m_ShowScroll;
		m_CloseButton.Visible = m_ShowClose;
		m_DropDownButton.Visible = m_ShowDropDown;
		switch (align)
		{
		case TabAlign.Top:
		case TabAlign.Bottom:
		{
			// Buttons are centered across the strip and laid out from 1 pixel in, in the order
			// scroll left, scroll right, drop-down, close. Horizontal buttons touch, while
			// vertical ones leave a 1-pixel gap. The close button always takes the next slot, even
			// while it is hidden.
			int y = (base.Height - m_ButtonSize.Height) / 2;
			Point location = new Point(1, y);
			if (m_ShowScroll)
			{
				m_ScrollLeftButton.Bounds = new Rectangle(location, m_ButtonSize);
				location.X += m_ButtonSize.Width;
				m_ScrollRightButton.Bounds = new Rectangle(location, m_ButtonSize);
				location.X += m_ButtonSize.Width;
			}
			if (m_ShowDropDown)
			{
				m_DropDownButton.Bounds = new Rectangle(location, m_ButtonSize);
				location.X += m_ButtonSize.Width;
			}
			m_CloseButton.Bounds = new Rectangle(location, m_ButtonSize);
			break;
		}
		case TabAlign.Left:
		case TabAlign.Right:
		{
			int x = (base.Width - m_ButtonSize.Width) / 2;
			Point location = new Point(x, 1);
			if (m_ShowScroll)
			{
				m_ScrollLeftButton.Bounds = new Rectangle(location, m_ButtonSize);
				location.Y += m_ButtonSize.Height + 1;
				m_ScrollRightButton.Bounds = new Rectangle(location, m_ButtonSize);
				location.Y += m_ButtonSize.Height + 1;
			}
			if (m_ShowDropDown)
			{
				m_DropDownButton.Bounds = new Rectangle(location, m_ButtonSize);
				location.Y += m_ButtonSize.Height + 1;
			}
			m_CloseButton.Bounds = new Rectangle(location, m_ButtonSize);
			break;
		}
		}
		UpdateButtonStates();
	}

	internal void UpdateButtonStates()
	{
		if (m_Parent.m_Tabs != null)
		{
			// The panel itself is hidden when no button is shown.
			base.Visible = HasVisibleButtons();
			int count = m_Parent.m_Tabs.Count;
			// With zero or one tab there is nothing to scroll; this returns before the close
			// button's state is updated.
			if (count <= 1)
			{
				m_ScrollLeftButton.Enabled = false;
				m_ScrollRightButton.Enabled = false;
				return;
			}
			NTab lastTab = m_Parent.m_Tabs[count - 1];
			TabAlign align = m_Parent.m_TabAlign;
			int offset = m_Parent.m_iFirstTabStart;
			int margin = 2;
			switch (align)
			{
			case TabAlign.Top:
			case TabAlign.Bottom:
				// A negative first-tab offset means tabs have scrolled off the start. Scroll right
				// stays enabled while the last tab's far edge plus 2 passes the panel's near edge.
				// For example, a tab ending at 199 against a panel at 200 gives 201 > 200.
				m_ScrollLeftButton.Enabled = offset < 0;
				m_ScrollRightButton.Enabled = lastTab.m_Bounds.Right + margin > base.Left;
				break;
			case TabAlign.Left:
			case TabAlign.Right:
				m_ScrollLeftButton.Enabled = offset < 0;
				m_ScrollRightButton.Enabled = lastTab.m_Bounds.Bottom + margin > base.Top;
				break;
			}
			m_CloseButton.Enabled = m_Parent.m_Tabs.Count > 0;
		}
	}

	internal void UpdateBounds()
	{
		TabAlign align = m_Parent.m_TabAlign;
		int buttonCount = 0;
		Size size = Size.Empty;
		Point point = Point.Empty;
		if (m_ShowClose)
		{
			buttonCount++;
		}
		if (m_ShowScroll)
		{
			buttonCount += 2;
		}
		if (m_ShowDropDown)
		{
			buttonCount++;
		}
		// The panel reserves one pixel per button plus one. With close and scroll shown and
		// 16-pixel buttons, it is 3 * 16 + 4 = 52 pixels, placed flush against the strip's far
		// end.
		int spacing = buttonCount + 1;
		switch (align)
		{
		case TabAlign.Top:
			if (buttonCount > 0)
			{
				size = new Size(buttonCount * m_ButtonSize.Width + spacing, m_Parent.Height);
				point = new Point(m_Parent.Width - size.Width, 0);
			}
			else
			{
				// With no buttons the rectangle stays empty at the origin, so the panel collapses
				// to zero size.
				size.Width = 0;
			}
			break;
		case TabAlign.Bottom:
			if (buttonCount > 0)
			{
				size = new Size(buttonCount * m_ButtonSize.Width + spacing, m_Parent.Height);
				point = new Point(m_Parent.Width - size.Width, 0);
			}
			else
			{
				size.Width = 0;
			}
			break;
		case TabAlign.Left:
			if (buttonCount > 0)
			{
				size = new Size(m_Parent.Width, buttonCount * m_ButtonSize.Width + spacing);
				point = new Point(0, m_Parent.Height - size.Height);
			}
			else
			{
				size.Height = 0;
			}
			break;
		case TabAlign.Right:
			if (buttonCount > 0)
			{
				size = new Size(m_Parent.Width, buttonCount * m_ButtonSize.Width + spacing);
				point = new Point(0, m_Parent.Height - size.Height);
			}
			else
			{
				size.Height = 0;
			}
			break;
		}
		Rectangle rectangle = new Rectangle(point, size);
		// Bounds are reassigned only on a real change, wrapped in BeginUpdate/EndUpdate, because
		// each resize runs UpdateButtons again.
		if (!(base.Bounds == rectangle))
		{
			NControlHelper.BeginUpdate(this);
			base.Bounds = rectangle;
			NControlHelper.EndUpdate(this, update: true);
		}
	}

	internal void UpdateLayout()
	{
		// While the strip's suspend count is positive, layout is deferred, but the SetShow methods
		// still change the flags and button visibility.
		if (m_Parent != null && m_Parent.m_nSuspendCount <= 0)
		{
			UpdateBounds();
			UpdateButtons();
		}
	}

	internal bool HasVisibleButtons()
	{
		if (m_ShowScroll)
		{
			return true;
		}
		if (m_ShowClose)
		{
			return true;
		}
		if (m_ShowDropDown)
		{
			return true;
		}
		return false;
	}

	internal void SetShowScroll(bool value)
	{
		m_ShowScroll = value;
		m_ScrollLeftButton.Visible = value;
		m_ScrollRightButton.Visible = value;
		UpdateLayout();
	}

	internal void SetShowDropDown(bool value)
	{
		m_ShowDropDown = value;
		m_DropDownButton.Visible = value;
		UpdateLayout();
	}

	internal void SetShowClose(bool value)
	{
		m_ShowClose = value;
		m_CloseButton.Visible = value;
		UpdateLayout();
	}

	protected virtual void ButtonClose_Click(object sender, EventArgs e)
	{
		m_Parent.OnButtonCloseClicked(e);
	}

	protected virtual void ButtonScrollLeft_Click(object sender, EventArgs e)
	{
		m_Parent.OnButtonScrollLeftClicked();
	}

	protected virtual void ButtonScrollRight_Click(object sender, EventArgs e)
	{
		m_Parent.OnButtonScrollRightClicked();
	}

	private void ButtonDropDown_MouseUp(object sender, MouseEventArgs e)
	{
		// Only left-button releases whose reported point lies inside this panel's client rectangle
		// reach the strip.
		if (e.Button == MouseButtons.Left && base.ClientRectangle.Contains(e.X, e.Y))
		{
			m_Parent.OnButtonDropDownClicked();
		}
	}
}
