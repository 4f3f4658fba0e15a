using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Draws an NProgressBar: the track, the border and the progress, solid or in segments, with
	/// optional text, in the colours of the palette.
	/// </summary>
	public class NProgressBarRenderer : NControlRenderer
	{
		#region Constructors
		/// <summary>
		/// Creates the renderer.
		/// </summary>
		public NProgressBarRenderer()
		{
			m_TextFormat.Alignment = StringAlignment.Center;
			m_TextFormat.LineAlignment = StringAlignment.Center;
		}
		#endregion

		#region Drawing
		/// <summary>
		/// Fills the track of the bar.
		/// </summary>
		public virtual void DrawBackground(Graphics g, NProgressBarRenderInfo info)
		{
			m_Brush.Color = m_Palette.m_ColorTable.m_LightLight.Color;
			g.FillRectangle(m_Brush, info.m_Bounds);
		}
		/// <summary>
		/// Draws the border of the bar.
		/// </summary>
		public virtual void DrawBorder(Graphics g, NProgressBarRenderInfo info)
		{
			Rectangle r = info.m_Bounds;
			r.Width--;
			r.Height--;
			NUIRenderer.DrawBorder3D(g, r, info.m_BorderStyle, info.m_BorderColor, info.m_BorderColor);
		}
		/// <summary>
		/// Draws the progress and, when shown, the text.
		/// </summary>
		public virtual void DrawProgress(Graphics g, NProgressBarRenderInfo info)
		{
			Rectangle inner = info.m_Bounds;
			inner.Inflate(-info.m_nBorderWidth - 1, -info.m_nBorderWidth - 1);
			Rectangle r = GetProgressRect(info, inner);
			bool horizontal = info.m_Orientation == Orientation.Horizontal;

			if (r.Width > 0 && r.Height > 0)
			{
				Color bar = info.m_bEnabled ? m_Palette.m_ColorTable.m_ProgressBarBar.Color : m_Palette.m_ColorTable.m_ProgressBarBar.GetGrayed(-30);
				using (LinearGradientBrush brush = new LinearGradientBrush(inner, bar, NColorHelper.Dark(bar), horizontal ? LinearGradientMode.Vertical : LinearGradientMode.Horizontal))
				{
					if (info.m_Style == ProgressBarStyle.Segments || info.m_bSegments)
					{
						// Blocks SegmentStep long with a 2 pixel gap, the last one cut where the progress ends.
						int step = Math.Max(4, info.m_nSegmentStep);
						int length = horizontal ? inner.Width : inner.Height;
						for (int pos = 0; pos < length; pos += step)
						{
							Rectangle segment = horizontal ? new Rectangle(inner.Left + pos, inner.Top, step - 2, inner.Height) : new Rectangle(inner.Left, inner.Bottom - pos - step + 2, inner.Width, step - 2);
							segment.Intersect(r);
							if (segment.Width > 0 && segment.Height > 0)
								g.FillRectangle(brush, segment);
						}
					}
					else
					{
						g.FillRectangle(brush, r);
					}
				}
			}

			if (info.m_bShowText)
			{
				m_Brush.Color = info.m_bEnabled ? m_Palette.m_ColorTable.m_ControlText.Color : m_Palette.m_ColorTable.m_ControlText.GetGrayed(-60);
				g.DrawString(GetText(info), info.m_Font, m_Brush, inner, m_TextFormat);
			}
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Returns the part of the inner rectangle the progress covers: from the left, or from the
		/// bottom when vertical.
		/// </summary>
		protected internal virtual Rectangle GetProgressRect(NProgressBarRenderInfo info, Rectangle inner)
		{
			int range = info.m_nMaximum - info.m_nMinimum;
			int done = range <= 0 ? 0 : info.m_nValue - info.m_nMinimum;
			if (info.m_Orientation == Orientation.Horizontal)
			{
				int width = range <= 0 ? 0 : (int)((long)inner.Width * done / range);
				return new Rectangle(inner.Left, inner.Top, width, inner.Height);
			}
			int height = range <= 0 ? 0 : (int)((long)inner.Height * done / range);
			return new Rectangle(inner.Left, inner.Bottom - height, inner.Width, height);
		}
		/// <summary>
		/// Returns the text shown: the bar's text, or the percentage done when it has none.
		/// </summary>
		protected internal virtual string GetText(NProgressBarRenderInfo info)
		{
			if (!string.IsNullOrEmpty(info.m_sText))
				return info.m_sText;
			int range = info.m_nMaximum - info.m_nMinimum;
			int percent = range <= 0 ? 0 : (int)(100L * (info.m_nValue - info.m_nMinimum) / range);
			return percent + "%";
		}
		#endregion
	}
}
