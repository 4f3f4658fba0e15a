/*
 * Paints an NStatusBar: the bar background, each panel and the size gripper. The palette's
 * IsXPThemeEnabled chooses between drawing through the theme API and classic drawing. DrawPanel is
 * the per-panel entry: under themes it defers to DrawPanelWinDef, otherwise it fills the panel,
 * draws its image and text, and then its border. GetTextRect calls GetImageRect so that text is
 * placed after the image, and both lay out from the panel's m_Bounds, m_TextSize, Alignment and
 * m_nContentIndent. The inherited m_Brush and m_Pen are recoloured for each use.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	// ------------------------------------------------------------------
	/// <summary>
	/// Renderer for the NStatusBar class
	/// </summary>	
	public class NStatusBarRenderer : NControlRenderer
	{
		// ------------------------------------------------------------------
		#region Construction
		public NStatusBarRenderer(NStatusBar sb) : base(sb) 
		{
			m_SFText.Alignment = StringAlignment.Near;
			m_SFText.Trimming = StringTrimming.EllipsisCharacter;
		}
		#endregion

		// ------------------------------------------------------------------
		#region Overrides
		protected internal override void DrawParentBackground(Graphics g)
		{
			NStatusBar sb = m_Parent as NStatusBar;
			if (sb == null) return;

			// The clear runs first so the bar has a plain fill when themes are off, and the themed
			// background is drawn over it when they are on.
			g.Clear(sb.m_BackColor);

			if (!m_Palette.IsXPThemeEnabled) return;
			
			Rectangle r = sb.ClientRectangle;

			NUIRenderer.DrawThemeBackground(sb.Handle, "STATUS", g, 4, 1, r);
		}
		protected internal virtual void DrawPanel(Graphics g, NStatusBarPanel panel)
		{
			// A panel that hosts a control gets at most its separator, and only in parent-form
			// decoration mode; its image, text and background are not drawn.
			if (panel.m_Control != null)
			{
				if (panel.m_Parent != null && panel.m_Parent.m_bUseParentFormBorderDecoration)
					DrawPanelBorder(g, panel);
				return;
			}

			if (m_Palette.IsXPThemeEnabled)
			{
				DrawPanelWinDef(g, panel);
				return;
			}
			
			NStatusBar sb = m_Parent as NStatusBar;
			if (sb == null) return;

			Rectangle r = panel.m_Bounds;

			// Color.Empty means the panel has no back color of its own, so the bar background
			// painted by DrawParentBackground shows through.
			if (panel.m_BackColor != Color.Empty)
			{
				SolidBrush brush = m_Brush;
				brush.Color = panel.m_BackColor;

				g.FillRectangle(brush, r);
			}

			if (panel.m_Control == null)
			{
				DrawPanelImage(g, panel);
				DrawPanelText(g, panel);
			}

			DrawPanelBorder(g, panel);
		}
		protected internal virtual void DrawPanelWinDef(Graphics g, NStatusBarPanel panel)
		{
			NStatusBar sb = m_Parent as NStatusBar;
			if (sb == null) return;

			Rectangle r = panel.m_Bounds;

			// The last panel gets no themed part; with 3 panels only indices 0 and 1 are drawn
			// here.
			if (panel.Index < sb.Panels.Count - 1)
				NUIRenderer.DrawThemeBackground(m_Parent.Handle, "STATUS", g, 1, 1, r);

			if (panel.m_Control != null) return;
			
			DrawPanelText(g, panel);
			DrawPanelImage(g, panel);
		}
		protected internal virtual void DrawGripper(Graphics g)
		{
			NStatusBar sb = m_Parent as NStatusBar;
			if (sb == null) return;

			Rectangle r = sb.ClientRectangle;
			Rectangle rWidth;
			Size sizeGrip;
	
			if (m_Palette.IsXPThemeEnabled)
			{
				sizeGrip = NUIRenderer.GetThemePartSize(sb.Handle, g, "STATUS", 3, 1);
				rWidth = new Rectangle(sb.Width - sizeGrip.Width, 0, sizeGrip.Width, r.Height);
				NUIRenderer.DrawThemeBackground(sb.Handle, "STATUS", g, 3, 1, rWidth);
			}
			else
			{
				// In classic mode a 13 pixel strip at the right edge is refilled with the back
				// color, then a 12x12 grip goes in the bottom-right corner; for a 300x22 bar the
				// strip starts at x 287 and the grip sits at (287, 10).
				rWidth = new Rectangle(sb.Width - 13, 0, 13, r.Height);
				m_Brush.Color = sb.m_BackColor;
				
				g.FillRectangle(m_Brush, rWidth);

				// Built_In resolves to Diagonal under the Blend style and to WinClassicRectangular
				// otherwise; any explicit style is used as is.
				GripperStyle gripStyle = sb.m_GripperStyle == GripperStyle.Built_In ? (m_Palette.NStyle == NStyle.Blend ? GripperStyle.Diagonal : GripperStyle.WinClassicRectangular) : sb.m_GripperStyle;

				Rectangle rGripper = new Rectangle(sb.Width - 13, r.Height - 12, 12, 12);

				NUIRenderer.DrawSizeGrip(g, rGripper, m_Palette.m_ColorTable.m_Control.Color, gripStyle);
			}
		}
		protected internal virtual void DrawPanelBorder(Graphics g, NStatusBarPanel panel)
		{
			Rectangle r = panel.m_Bounds;
			r.Width -= 1;

			NStatusBar sb = (NStatusBar)m_Parent;

			if (!sb.m_bUseParentFormBorderDecoration)
			{
				NUIRenderer.DrawBorder3D(g, r, panel.m_BorderStyle, 
					m_Palette.m_ColorTable.m_Control.Color,
					m_Palette.m_ColorTable.m_DarkShadow.Color);
			}
			else
			{
				// In decoration mode the last panel has no separator; the others get a dark line
				// at Right - 1 and a light line at Right, inset from the top and bottom, so for a
				// panel spanning 0..22 they cover 3..18 and 4..19.
				if (panel.Index == sb.Panels.Count - 1)
					return;

				// Resets to the full bounds, undoing the one pixel width trim made for the 3D
				// border.
				r = panel.m_Bounds;
				Color clrBack = sb.BackColor;

				Color clrh6	= NColorHelper.LightLight(clrBack);
				Color clrh4	= NColorHelper.Dark(clrBack);

				Pen pen = m_Pen;
				pen.Color = clrh4;
				g.DrawLine(pen, r.Right - 1, r.Top + 3, r.Right - 1, r.Bottom - 4);
				pen.Color = clrh6;
				g.DrawLine(pen, r.Right, r.Top + 4, r.Right, r.Bottom - 3);
			}
		}
		protected internal virtual void DrawPanelText(Graphics g, NStatusBarPanel panel)
		{
			if (panel.Text.Length == 0) return;

			Rectangle textRect = GetTextRect(panel);
			// Text is skipped entirely when under 10 pixels remain.
			if (textRect.Width < 10) return;

			// A disabled bar always uses the grayed control text color, even when the panel has
			// its own fore color; an enabled bar uses the panel color if set, else the palette's
			// control text color.
			Color color = panel.m_ForeColor != Color.Empty ? 
					(m_Parent.Enabled ? panel.m_ForeColor : 
					m_Palette.m_ColorTable.m_ControlText.GetGrayed(-60))
					: (m_Parent.Enabled ? 
					m_Palette.m_ColorTable.m_ControlText.Color : 
					m_Palette.m_ColorTable.m_ControlText.GetGrayed(-60));

			const int nTextFlags = 32804;

			NTextRenderer.DrawText(g, m_Parent.Font, textRect, panel.Text, color, nTextFlags);
		}
		protected internal virtual void DrawPanelImage(Graphics g, NStatusBarPanel panel)
		{
			NStatusBar sb = m_Parent as NStatusBar;
			if (sb == null) return;

			Image img = panel.GetImage();

			if (img == null) return;
			
			Rectangle r = GetImageRect(panel);

			NUIRenderer.DrawImage(g, img, r, !sb.Enabled, false);

			// Disposed only when an Icon is set, following the rule noted in GetImageRect.
			if (panel.Icon != null)
				img.Dispose();
		}
		protected internal virtual Rectangle GetImageRect(NStatusBarPanel panel)
		{
			Image img = panel.GetImage();

			if (img == null) return Rectangle.Empty;

			// With an Icon set, GetImage gives a new image on each call, so this one is disposed.
			if (panel.Icon != null)
				img.Dispose();
						
			Rectangle r		= panel.m_Bounds;
			Size contSize	= panel.m_TextSize;
			// Text width plus the 16 pixel image is used to center the whole image-and-text block;
			// for a panel at x 0, 100 wide, with text 40 wide, this gives 56 and the image x is
			// (100 - 56) / 2 = 22.
			int width		= contSize.Width + 16;
			// Centers the 16 pixel image vertically and shifts it down one pixel; for a panel at
			// top 0 and 22 high, top is 4.
			int top			= r.Top + (r.Height - 16)/2 + 1;
			Rectangle rc = Rectangle.Empty;

			int indent = panel.m_nContentIndent;

			switch (panel.Alignment) 
			{
				case HorizontalAlignment.Left:
					rc = new Rectangle(r.Left + 3 + indent, top, 16, 16);
					break;
				case HorizontalAlignment.Center:
					rc = new Rectangle(r.Left + (r.Width - width)/2, top, 16, 16);
					break;
				case HorizontalAlignment.Right:
					rc = new Rectangle(r.Right - width - 3 - indent, top, 16, 16);
					break;
			}

			r.Y += 1;
			r.X += 1;
			r.Width -= 1;
			r.Height -= 1;

			// Clamps against the bounds inset by one pixel: the image never starts left of the
			// panel, and a narrow panel shrinks it, so a 15 pixel panel gives width min(14 - 4,
			// 16) = 10.
			rc.X = Math.Max(r.Left, rc.Left);
			rc.Width = Math.Min(r.Width - 4, rc.Width);

			return rc;
		}
		protected internal virtual Rectangle GetTextRect(NStatusBarPanel panel)
		{
			Rectangle r		= panel.m_Bounds;
			// The 2 pixel horizontal inset is also kept in rt as the left limit for the final
			// clamp.
			r.Inflate(-2,0);
			Rectangle rt	= r;
			Size contSize	= panel.m_TextSize;
			
			Rectangle imageRect	= GetImageRect(panel);
			// GetImageRect returns Rectangle.Empty when there is no image; otherwise text starts
			// at the image's right edge, and the image width plus 6 is taken from the text width.
			int left			= imageRect == Rectangle.Empty ? r.Left : imageRect.Right;
			int iwidth			= imageRect == Rectangle.Empty ? 0 : imageRect.Width + 6;

			int indent = panel.m_nContentIndent;
			switch (panel.Alignment) 
			{
				case HorizontalAlignment.Left:
					left += indent;
					r = new Rectangle(left,r.Top,r.Width - iwidth,r.Height);
					break;
				case HorizontalAlignment.Center:
					// Without an image the text is centered on its measured width, so a 96 wide
					// area at x 2 with 40 pixels of text starts at 30 and is 68 wide; with an
					// image the text simply follows the already centered image.
					if (left == r.Left)
						left = r.Left + (r.Width - contSize.Width)/2;
					r = new Rectangle(left,r.Top,r.Width - (left - r.Left),r.Height);
					break;
				case HorizontalAlignment.Right:
					// Without an image the text is right-aligned 2 pixels inside the edge; in both
					// cases the content indent then moves it left.
					if (left == r.Left)
						left = r.Right - contSize.Width - 2;
					left -= indent;
					r = new Rectangle(left,r.Top,r.Width - iwidth,r.Height);
					break;
			}
			
			r.Y += 1;
			r.X += 1;
			r.Width -= 1;
			r.Height -= 1;

			// Keeps the text from starting before the inset area and from being wider than the
			// panel.
			r.X = Math.Max(rt.Left, r.Left);
			r.Width = Math.Min(panel.Width, r.Width);

			return r;
		}
		#endregion
	}
}
