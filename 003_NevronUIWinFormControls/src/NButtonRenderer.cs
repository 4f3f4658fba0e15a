using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Draws an NButton by its state: background, border, image, text and focus cue. Light3D
	/// palettes give raised and sunken buttons, the other styles flat buttons highlighted when
	/// hovered or pressed.
	/// </summary>
	public class NButtonRenderer : NControlRenderer
	{
		#region Constructors
		/// <summary>
		/// Creates the renderer of the button.
		/// </summary>
		public NButtonRenderer(NButton button) : base(button)
		{
			m_TextFormat.Trimming = StringTrimming.EllipsisCharacter;
		}
		#endregion

		#region Drawing
		/// <summary>
		/// Fills the background by the state of the button.
		/// </summary>
		public virtual void DrawBackground(Graphics g, NButtonBaseInfo info)
		{
			Rectangle rect = info.m_Parent.ClientRectangle;
			if (m_Palette.m_Style3D != Style3D.Light3D)
			{
				if (info.m_State == InteractiveState.Hovered)
				{
					FillHover(g, rect, LinearGradientMode.Vertical);
					return;
				}
				if (info.m_State == InteractiveState.Pressed || info.m_bDropDownVisible)
				{
					FillPush(g, rect, LinearGradientMode.Vertical);
					return;
				}
			}
			m_Brush.Color = m_Palette.m_ColorTable.m_Control.Color;
			g.FillRectangle(m_Brush, rect);
		}
		/// <summary>
		/// Fills the background of a disabled button.
		/// </summary>
		public virtual void DrawButtonDisabled(Graphics g, NButtonBaseInfo info)
		{
			m_Brush.Color = m_Palette.m_ColorTable.m_Control.Color;
			g.FillRectangle(m_Brush, info.m_Parent.ClientRectangle);
		}
		/// <summary>
		/// Draws the border by the state of the button; the default button of a form gets a
		/// second line.
		/// </summary>
		public virtual void DrawBorder(Graphics g, NButtonBaseInfo info)
		{
			NColorTable table = m_Palette.m_ColorTable;
			Rectangle rect = info.m_Parent.ClientRectangle;
			rect.Width--;
			rect.Height--;
			bool enabled = info.m_Parent.Enabled;

			if (m_Palette.m_Style3D == Style3D.Light3D)
			{
				if (info.m_bIsDefault && enabled)
				{
					NUIRenderer.DrawBorder3D(g, rect, BorderStyle3D.Flat, table.m_Control.Color, table.m_DarkShadow.Color);
					rect.Inflate(-1, -1);
				}
				BorderStyle3D style = info.m_State == InteractiveState.Pressed || info.m_bDropDownVisible ? BorderStyle3D.Sunken : BorderStyle3D.Raised;
				NUIRenderer.DrawBorder3D(g, rect, style, table.m_Control.Color, table.m_Border.Color);
				return;
			}

			bool active = enabled && (info.m_State != InteractiveState.Default || info.m_bDropDownVisible);
			if (!active && !info.m_bShowBorderWhenInactive)
				return;

			Color color = !enabled ? table.m_ButtonDisabledDark.Color : (active ? table.m_HoverBorder.Color : table.m_Border.Color);
			NUIRenderer.DrawBorder3D(g, rect, BorderStyle3D.Flat, table.m_Control.Color, color);

			if (info.m_bIsDefault && enabled)
			{
				rect.Inflate(-1, -1);
				NUIRenderer.DrawBorder3D(g, rect, BorderStyle3D.Flat, table.m_Control.Color, table.m_HoverBorder.Color);
			}
		}
		/// <summary>
		/// Draws the image of the button where its ImageAlign puts it.
		/// </summary>
		public virtual void DrawImage(Graphics g, NButtonBaseInfo info)
		{
			Image image = GetImage(info);
			if (image == null)
				return;

			Rectangle rect = GetImageRect(info);
			if (IsShifted(info))
				rect.Offset(1, 1);
			NUIRenderer.DrawImage(g, image, rect, !info.m_Parent.Enabled, false);
		}
		/// <summary>
		/// Draws the text of the button beside its image, grayed when disabled.
		/// </summary>
		public virtual void DrawText(Graphics g, NButtonBaseInfo info)
		{
			NButton button = info.m_Parent;
			if (string.IsNullOrEmpty(button.Text))
				return;

			Rectangle rect = GetPaintRect(info);
			if (GetImage(info) != null)
			{
				Rectangle image = GetImageRect(info);
				if (image.Right <= rect.Left + rect.Width / 2)
					rect = Rectangle.FromLTRB(image.Right + 2, rect.Top, rect.Right, rect.Bottom);
				else if (image.Left >= rect.Left + rect.Width / 2)
					rect = Rectangle.FromLTRB(rect.Left, rect.Top, image.Left - 2, rect.Bottom);
			}
			if (IsShifted(info))
				rect.Offset(1, 1);

			NColorTable table = m_Palette.m_ColorTable;
			m_Brush.Color = button.Enabled ? table.m_ButtonDefaultText.Color : table.m_ButtonDefaultText.GetGrayed(-100);
			g.DrawString(button.Text, button.Font, m_Brush, rect, m_TextFormat);
		}
		/// <summary>
		/// Draws the focus cue inside the paint rectangle, or inside the border when outer.
		/// </summary>
		public virtual void DrawFocusRect(Graphics g, NButtonBaseInfo info, bool outer)
		{
			Rectangle rect = outer ? info.m_Parent.ClientRectangle : GetPaintRect(info);
			rect.Inflate(outer ? -2 : 0, outer ? -2 : 0);
			ControlPaint.DrawFocusRectangle(g, rect, m_Palette.m_ColorTable.m_ControlText.Color, m_Palette.m_ColorTable.m_Control.Color);
		}
		#endregion

		#region Properties
		internal StringFormat m_TextStringFormat
		{
			get { return m_TextFormat; }
		}
		#endregion

		#region Implementation
		private static Rectangle GetPaintRect(NButtonBaseInfo info)
		{
			NButtonInfo buttonInfo = info as NButtonInfo;
			if (buttonInfo != null)
				return buttonInfo.GetPaintRect();

			Rectangle rect = info.m_Parent.ClientRectangle;
			rect.Inflate(-3, -3);
			return rect;
		}
		private static Image GetImage(NButtonBaseInfo info)
		{
			ImageList list = info.m_Parent.ImageList;
			int index = info.m_Parent.ImageIndex;
			if (list == null || index < 0 || index >= list.Images.Count)
				return null;
			return list.Images[index];
		}
		/// <summary>
		/// Places the image by ImageAlign in the paint rectangle. Centred with text, the image and
		/// the measured text are centred together.
		/// </summary>
		private static Rectangle GetImageRect(NButtonBaseInfo info)
		{
			Rectangle rect = GetPaintRect(info);
			Size size = info.m_ImageDrawSize;
			ContentAlignment align = info.m_Parent.ImageAlign;

			int x;
			if ((align & (ContentAlignment.TopLeft | ContentAlignment.MiddleLeft | ContentAlignment.BottomLeft)) != 0)
				x = rect.Left;
			else if ((align & (ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight)) != 0)
				x = rect.Right - size.Width;
			else if (align == ContentAlignment.MiddleCenter && !string.IsNullOrEmpty(info.m_Parent.Text))
				x = rect.Left + Math.Max(0, (rect.Width - size.Width - 2 - info.m_TextSize.Width) / 2);
			else
				x = rect.Left + (rect.Width - size.Width) / 2;

			int y;
			if ((align & (ContentAlignment.TopLeft | ContentAlignment.TopCenter | ContentAlignment.TopRight)) != 0)
				y = rect.Top;
			else if ((align & (ContentAlignment.BottomLeft | ContentAlignment.BottomCenter | ContentAlignment.BottomRight)) != 0)
				y = rect.Bottom - size.Height;
			else
				y = rect.Top + (rect.Height - size.Height) / 2;

			return new Rectangle(x, y, size.Width, size.Height);
		}
		/// <summary>
		/// Pressed flat and Light3D buttons shift their content one pixel.
		/// </summary>
		private bool IsShifted(NButtonBaseInfo info)
		{
			return info.m_State == InteractiveState.Pressed && (m_Palette.m_ButtonStylePalette == ButtonStylePalette.Flat || m_Palette.m_Style3D == Style3D.Light3D);
		}
		#endregion
	}
}
