using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	public partial class NTabLayout
	{
		#region Properties
		/// <summary>
		/// Gets the width of the laid out tabs: their sum for tabs at the top or bottom, the widest
		/// tab for tabs at the left or right.
		/// </summary>
		public int TabsWidth
		{
			get { return m_TabsSize.Width; }
		}
		/// <summary>
		/// Gets the height of the laid out tabs: the highest tab for tabs at the top or bottom, their
		/// sum for tabs at the left or right.
		/// </summary>
		public int TabsHeight
		{
			get { return m_TabsSize.Height; }
		}
		/// <summary>
		/// Gets what the renderer needs to draw the outline of the strip.
		/// </summary>
		internal NTabInfo OutlineInfo
		{
			get { return m_Info; }
		}
		#endregion

		#region Methods
		/// <summary>
		/// Tells whether the tab texts run vertically: Automatic text is horizontal on top and bottom
		/// tabs and vertical on left and right tabs.
		/// </summary>
		internal static bool IsVerticalText(NTabInfo info)
		{
			if (info.Align == TabAlign.Top || info.Align == TabAlign.Bottom)
				return info.TextOrientation == TextOrientation.Vertical90 || info.TextOrientation == TextOrientation.Vertical270;

			return info.TextOrientation != TextOrientation.Horizontal;
		}
		/// <summary>
		/// Gets the current size of all tabs along and across the strip.
		/// </summary>
		public Size GetTabsSize()
		{
			int w = 0;
			int h = 0;
			bool horizontal = m_Info.Align == TabAlign.Top || m_Info.Align == TabAlign.Bottom;

			for (int i = 0; i < m_Tabs.Count; i++)
			{
				Rectangle r = m_Tabs[i].m_Bounds;
				if (horizontal)
				{
					w += r.Width;
					h = Math.Max(h, r.Height);
				}
				else
				{
					h += r.Height;
					w = Math.Max(w, r.Width);
				}
			}

			return new Size(w, h);
		}
		/// <summary>
		/// Measures every tab: the text, the image and the paddings of the strip give its size, which
		/// MaxSize limits along the text. Tabs that measure themselves are asked through OnMeasure.
		/// All tabs of a line get the size of the largest one across the strip.
		/// </summary>
		/// <param name="info">Graphics, fonts and format to measure with</param>
		public void Measure(NMeasureStringInfo info)
		{
			if (m_Tabs == null)
				return;

			NTabStrip strip = m_Info.Parent;
			int widthPadding = strip != null ? strip.m_iTabWidthPadding : 5;
			int heightPadding = strip != null ? strip.m_iTabHeightPadding : 2;
			int maxSize = strip != null ? strip.m_iMaxSize : -1;

			bool verticalText = IsVerticalText(m_Info);

			m_iMaxTabWidth = 0;
			m_iMaxTabHeight = 0;

			for (int i = 0; i < m_Tabs.Count; i++)
			{
				NTab tab = m_Tabs[i];

				if (!tab.m_bOwnMetrics)
				{
					Font font = (tab.m_bSelected && info.SelectedFont != null) ? info.SelectedFont : info.Font;
					Size text = Size.Empty;
					if (m_Info.TextVisibility == TabTextVisibility.All || tab.m_bSelected)
						text = NUIRenderer.MeasureText(info.Graphics, tab.m_sText, font, info.Format);

					tab.m_TextSize = text;

					Size image = tab.GetImage() != null ? m_Info.ImageSize : Size.Empty;
					int spacing = image.IsEmpty ? 0 : NTabStrip.c_Image_Spacing;
					int along = 2 * widthPadding + spacing + text.Width + (verticalText ? image.Height : image.Width);
					int across = 2 * heightPadding + Math.Max(text.Height, verticalText ? image.Width : image.Height);

					if (maxSize != -1)
						along = Math.Min(along, maxSize);

					tab.m_Bounds.Size = verticalText ? new Size(across, along) : new Size(along, across);
				}

				tab.OnMeasure(info);
				tab.m_PreferredBounds = new Rectangle(Point.Empty, tab.m_Bounds.Size);

				m_iMaxTabWidth = Math.Max(m_iMaxTabWidth, tab.m_Bounds.Width);
				m_iMaxTabHeight = Math.Max(m_iMaxTabHeight, tab.m_Bounds.Height);
			}

			UpdateTabBounds();
			m_TabsSize = GetTabsSize();
		}
		/// <summary>
		/// Shrinks the tabs to the size the strip was last given, when they do not fit, and lays them
		/// out again.
		/// </summary>
		internal void ShrinkIfNeeded()
		{
			if (m_Tabs == null || m_Tabs.Count == 0 || m_ResizeInfo == null || m_ResizeInfo.NewSize.IsEmpty)
				return;

			if (!ShrinkTabs())
				return;

			m_TabsSize = GetTabsSize();
			Layout();
		}
		#endregion
	}
}
