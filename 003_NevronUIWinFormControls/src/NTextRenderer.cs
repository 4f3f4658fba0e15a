using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Draws text with DrawText-style flags through the managed TextRenderer.
	/// </summary>
	public static class NTextRenderer
	{
		/// <summary>
		/// Draws the text in the rectangle. The flags are DrawText flags (for example 32804: end
		/// ellipsis, single line, vertical centre), which TextFormatFlags shares.
		/// </summary>
		public static void DrawText(Graphics g, Font font, Rectangle rect, string text, Color color, int flags)
		{
			TextRenderer.DrawText(g, text, font, rect, color, (TextFormatFlags)flags);
		}
	}
}
