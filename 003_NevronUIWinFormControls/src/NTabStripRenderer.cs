using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Renderer of NTabStrip: draws the tabs by style, alignment and state, the outline of the
	/// strip and its buttons, with the colours of an NTabControlPalette.
	/// </summary>
	public class NTabStripRenderer : NControlRenderer
	{
		#region Constructors
		/// <summary>
		/// Creates a renderer with a tab control palette.
		/// </summary>
		public NTabStripRenderer()
		{
			m_Palette = new NTabControlPalette();
		}
		#endregion

		#region Tabs
		/// <summary>
		/// Draws a tab: its background and edges by the style of its strip, then its image, text and
		/// focus cue.
		/// </summary>
		public virtual void DrawTab(NTab tab, Graphics g)
		{
			NTabInfo info = tab.m_Info;
			NColorTable colors = m_Palette.m_ColorTable;
			Color control = colors.m_Control.Color;
			Color border = colors.m_Border.Color;
			Rectangle r = tab.m_Bounds;
			Color textColor = colors.m_ControlText.Color;

			switch (info.Style)
			{
				case TabStyle.Standard:
					Color back = tab.m_bSelected ? control : NColorHelper.InterpolateColors(control, colors.m_Dark.Color, 0.15f);
					if (tab.Hovered && !tab.m_bSelected)
						back = colors.m_HighlightBackColor.Color;
					m_Brush.Color = back;
					g.FillPath(m_Brush, tab.m_Path);
					m_Pen.Color = border;
					g.DrawPath(m_Pen, tab.m_Path);
					break;

				case TabStyle.MultiDocument:
					if (tab.m_bSelected)
					{
						m_Brush.Color = control;
						g.FillRectangle(m_Brush, r);
						m_Pen.Color = border;
						DrawOpenRectangle(g, r, info.Align);
					}
					else
					{
						textColor = tab.Hovered ? colors.m_HoverText.Color : colors.m_Dark.Color;
						// a short line between two unselected tabs
						if (!tab.m_bLast)
						{
							m_Pen.Color = colors.m_Dark.Color;
							if (info.Align == TabAlign.Top || info.Align == TabAlign.Bottom)
								g.DrawLine(m_Pen, r.Right - 1, r.Top + 3, r.Right - 1, r.Bottom - 4);
							else
								g.DrawLine(m_Pen, r.Left + 3, r.Bottom - 1, r.Right - 4, r.Bottom - 1);
						}
					}
					break;

				case TabStyle.Buttons:
					Rectangle edge = new Rectangle(r.X, r.Y, r.Width - 1, r.Height - 1);
					if (tab.m_bSelected)
					{
						m_Brush.Color = NColorHelper.InterpolateColors(control, colors.m_LightLight.Color, 0.5f);
						g.FillRectangle(m_Brush, r);
						NUIRenderer.DrawBorder3D(g, edge, BorderStyle3D.SunkenOuter, control, border);
					}
					else if (tab.Hovered)
					{
						NUIRenderer.DrawBorder3D(g, edge, BorderStyle3D.RaisedInner, control, border);
					}
					break;
			}

			NTabStrip strip = info.Parent;
			bool enabled = strip == null || strip.Enabled;

			Image image = tab.GetImage();
			if (image != null && !tab.m_ImageRect.IsEmpty)
				NUIRenderer.DrawImage(g, image, tab.m_ImageRect, !enabled, false);

			if (!enabled)
				textColor = colors.m_Dark.Color;
			DrawTabText(tab, g, textColor);

			if (strip != null && tab.m_bSelected && strip.Focused && strip.m_bShowFocusRect && tab.m_TextRect.Width > 0)
				ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(tab.m_TextRect, 2, 1));
		}
		/// <summary>
		/// Draws the line of the strip on the side of its body; the selected tab, drawn after it,
		/// covers the line where it stands. Button tabs have no outline.
		/// </summary>
		public virtual void DrawOutlineRectangle(Graphics g, Rectangle r, NTabInfo info)
		{
			if (info == null || info.Style == TabStyle.Buttons)
				return;

			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
			switch (info.Align)
			{
				case TabAlign.Top:
					g.DrawLine(m_Pen, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1);
					break;
				case TabAlign.Bottom:
					g.DrawLine(m_Pen, r.Left, r.Top, r.Right, r.Top);
					break;
				case TabAlign.Left:
					g.DrawLine(m_Pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom);
					break;
				case TabAlign.Right:
					g.DrawLine(m_Pen, r.Left, r.Top, r.Left, r.Bottom);
					break;
			}
		}
		/// <summary>
		/// Paints the panel of the strip buttons: the strip background and its outline.
		/// </summary>
		internal void DrawButtonPanel(Graphics g, Rectangle r, NTabInfo info)
		{
			NTabStrip strip = info != null ? info.Parent : null;
			if (strip == null)
				return;

			g.Clear(strip.BackColor);
			if (strip.m_bShowBorder)
				DrawOutlineRectangle(g, r, info);
		}
		#endregion

		#region Buttons
		/// <summary>
		/// Draws the glyph of a strip button: a cross, a scroll arrow or a drop-down arrow.
		/// </summary>
		internal virtual void DrawTabCross(NTabCloseButton button, Graphics g)
		{
			Rectangle r = Rectangle.Inflate(button.ClientRectangle, -3, -3);
			Color color = button.Enabled ? m_Palette.m_ColorTable.m_ControlText.Color : m_Palette.m_ColorTable.m_Dark.Color;
			NTabStrip strip = GetStrip(button);
			bool vertical = strip != null && (strip.m_TabAlign == TabAlign.Left || strip.m_TabAlign == TabAlign.Right);

			switch (button.m_Style)
			{
				case NCloseButtonStyle.Close:
					NUIRenderer.DrawX(g, r, color);
					break;
				case NCloseButtonStyle.LeftScroll:
					NUIRenderer.DrawArrow(g, r, vertical ? Direction.Top : Direction.Left, color, true);
					break;
				case NCloseButtonStyle.RightScroll:
					NUIRenderer.DrawArrow(g, r, vertical ? Direction.Bottom : Direction.Right, color, true);
					break;
				case NCloseButtonStyle.DropDown:
					NUIRenderer.DrawArrow(g, r, Direction.Bottom, color, true);
					break;
			}
		}
		/// <summary>
		/// Draws the border of a strip button: raised when hovered, sunken when pressed.
		/// </summary>
		internal virtual void DrawCloseButtonBorder(NTabCloseButton button, Graphics g)
		{
			if (!button.Enabled || button.m_Info == null)
				return;

			Rectangle r = new Rectangle(0, 0, button.Width - 1, button.Height - 1);
			Color control = m_Palette.m_ColorTable.m_Control.Color;
			Color border = m_Palette.m_ColorTable.m_Border.Color;
			switch (button.m_Info.m_State)
			{
				case InteractiveState.Hovered:
					NUIRenderer.DrawBorder3D(g, r, BorderStyle3D.RaisedInner, control, border);
					break;
				case InteractiveState.Pressed:
					NUIRenderer.DrawBorder3D(g, r, BorderStyle3D.SunkenOuter, control, border);
					break;
			}
		}
		/// <summary>
		/// Draws the focus cue of a focused strip button.
		/// </summary>
		internal virtual void DrawCloseButtonFocus(NTabCloseButton button, Graphics g)
		{
			if (button.Focused)
				ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(button.ClientRectangle, -2, -2));
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Draws the text of a tab in its text rectangle, turned when the text runs vertically.
		/// </summary>
		private void DrawTabText(NTab tab, Graphics g, Color color)
		{
			Rectangle r = tab.m_TextRect;
			NTabStrip strip = tab.m_Info.Parent;
			if (strip == null || string.IsNullOrEmpty(tab.m_sText) || r.Width <= 0 || r.Height <= 0)
				return;

			Font font = (tab.m_bSelected && strip.m_SelectedFont != null && strip.ShouldUseSelectedFont(false))
				? strip.m_SelectedFont : strip.Font;

			if (!NTabLayout.IsVerticalText(tab.m_Info))
			{
				NTextRenderer.DrawText(g, font, r, tab.m_sText, color, strip.m_iDrawTextFlags);
				return;
			}

			// Automatic text reads upward on the left and downward elsewhere.
			TextOrientation orientation = tab.m_Info.TextOrientation;
			float angle = (orientation == TextOrientation.Vertical270
				|| (orientation == TextOrientation.Automatic && tab.m_Info.Align == TabAlign.Left)) ? 270f : 90f;

			GraphicsState state = g.Save();
			g.TranslateTransform(r.Left + r.Width / 2f, r.Top + r.Height / 2f);
			g.RotateTransform(angle);
			m_Brush.Color = color;
			g.DrawString(tab.m_sText, font, m_Brush, new RectangleF(-r.Height / 2f, -r.Width / 2f, r.Height, r.Width), m_TextFormat);
			g.Restore(state);
		}
		/// <summary>
		/// Draws the edges of a rectangle except the one on the side of the strip body.
		/// </summary>
		private void DrawOpenRectangle(Graphics g, Rectangle r, TabAlign align)
		{
			int right = r.Right - 1;
			int bottom = r.Bottom - 1;
			if (align != TabAlign.Right)
				g.DrawLine(m_Pen, r.Left, r.Top, r.Left, bottom);
			if (align != TabAlign.Bottom)
				g.DrawLine(m_Pen, r.Left, r.Top, right, r.Top);
			if (align != TabAlign.Left)
				g.DrawLine(m_Pen, right, r.Top, right, bottom);
			if (align != TabAlign.Top)
				g.DrawLine(m_Pen, r.Left, bottom, right, bottom);
		}
		/// <summary>
		/// Finds the strip a button belongs to: the strip above it, or the strip of the host above it.
		/// </summary>
		private static NTabStrip GetStrip(Control control)
		{
			for (Control c = control.Parent; c != null; c = c.Parent)
			{
				if (c is NTabStrip)
					return (NTabStrip)c;
				if (c is NTabStripHost)
					return ((NTabStripHost)c).m_TabStrip;
			}
			return null;
		}
		#endregion
	}
}
