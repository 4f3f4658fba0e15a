using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Draws an NPanelBar and the captions of its bands by their state.
	/// </summary>
	public class NPanelBarRenderer : NControlRenderer
	{
		#region Constructors
		/// <summary>
		/// Creates the renderer of the bar.
		/// </summary>
		public NPanelBarRenderer(NPanelBar bar) : base(bar)
		{
			m_TextFormat.LineAlignment = StringAlignment.Center;
			m_TextFormat.Trimming = StringTrimming.EllipsisCharacter;
			m_TextFormat.FormatFlags |= StringFormatFlags.NoWrap;
		}
		#endregion

		#region Drawing
		/// <summary>
		/// Draws the border of the bar, as wide as its border width.
		/// </summary>
		protected internal override void DrawParentBorder(Graphics g)
		{
			NPanelBar bar = m_Parent as NPanelBar;
			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
			for (int i = 0; i < bar.m_iBorderWidth; i++)
				g.DrawRectangle(m_Pen, i, i, bar.Width - 1 - 2 * i, bar.Height - 1 - 2 * i);
		}
		/// <summary>
		/// Fills the caption of the band by the state of its button.
		/// </summary>
		public virtual void DrawButtonBackground(Graphics g, NBand band)
		{
			Rectangle rect = band.captionButton.ClientRectangle;
			switch (band.captionButton.m_Info.m_State)
			{
				case InteractiveState.Hovered:
					FillHover(g, rect, LinearGradientMode.Vertical);
					break;
				case InteractiveState.Pressed:
					FillPush(g, rect, LinearGradientMode.Vertical);
					break;
				default:
					FillDefault(g, rect, LinearGradientMode.Vertical);
					break;
			}
		}
		/// <summary>
		/// Draws the border lines of the caption that BandCaptionButton.ComputeBorderPart gives.
		/// </summary>
		public virtual void DrawButtonBorder(Graphics g, NBand band)
		{
			Rectangle rect = band.captionButton.ClientRectangle;
			BorderPart part = band.captionButton.ComputeBorderPart();
			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
			if ((part & BorderPart.Top) != 0)
				g.DrawLine(m_Pen, rect.Left, rect.Top, rect.Right, rect.Top);
			if ((part & BorderPart.Bottom) != 0)
				g.DrawLine(m_Pen, rect.Left, rect.Bottom - 1, rect.Right, rect.Bottom - 1);
		}
		/// <summary>
		/// Draws the image of the band at the left of its caption.
		/// </summary>
		public virtual void DrawButtonImage(Graphics g, NBand band)
		{
			ImageList images = band.ImageList;
			int index = band.ImageIndex;
			if (images == null || index < 0 || index >= images.Images.Count)
				return;
			NUIRenderer.DrawImage(g, images.Images[index], GetImageRect(band), !band.Enabled, false);
		}
		/// <summary>
		/// Draws the caption text of the band, aligned by its TextAlign, right of the image.
		/// </summary>
		public virtual void DrawButtonText(Graphics g, NBand band)
		{
			string text = band.Caption;
			if (string.IsNullOrEmpty(text))
				return;
			Rectangle rect = band.captionButton.ClientRectangle;
			Rectangle image = GetImageRect(band);
			int left = image.IsEmpty ? rect.Left + 4 : image.Right + 4;
			rect = new Rectangle(left, rect.Top, rect.Right - 4 - left, rect.Height);
			switch (band.textAlign)
			{
				case HorizontalAlignment.Center:
					m_TextFormat.Alignment = StringAlignment.Center;
					break;
				case HorizontalAlignment.Right:
					m_TextFormat.Alignment = StringAlignment.Far;
					break;
				default:
					m_TextFormat.Alignment = StringAlignment.Near;
					break;
			}
			m_Brush.Color = band.Enabled ? m_Palette.m_ColorTable.m_ControlText.Color : m_Palette.m_ColorTable.m_ControlText.GetGrayed(-60);
			g.DrawString(text, band.captionButton.Font, m_Brush, rect, m_TextFormat);
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Returns where the image of the band is drawn, or an empty rectangle when it has none.
		/// </summary>
		protected internal virtual Rectangle GetImageRect(NBand band)
		{
			ImageList images = band.ImageList;
			int index = band.ImageIndex;
			if (images == null || index < 0 || index >= images.Images.Count)
				return Rectangle.Empty;
			Size size = band.ImageSize;
			Rectangle rect = band.captionButton.ClientRectangle;
			return new Rectangle(rect.Left + 4, rect.Top + (rect.Height - size.Height) / 2, size.Width, size.Height);
		}
		#endregion
	}
}
