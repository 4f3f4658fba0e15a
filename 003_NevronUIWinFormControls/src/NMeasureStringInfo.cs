using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// What a tab layout measures the tab texts with.
	/// </summary>
	public class NMeasureStringInfo
	{
		/// <summary>
		/// Creates the measuring information from a graphics, a font and a text format.
		/// </summary>
		public NMeasureStringInfo(Graphics g, Font font, StringFormat format)
		{
			Graphics = g;
			Font = font;
			Format = format;
		}

		/// <summary>The graphics to measure with.</summary>
		public Graphics Graphics;
		/// <summary>The font of the tab texts.</summary>
		public Font Font;
		/// <summary>The font of the selected tab text, or null to use Font.</summary>
		public Font SelectedFont;
		/// <summary>The format of the tab texts.</summary>
		public StringFormat Format;
	}
}
