using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The drawing of commands that any control renderer offers.
	/// </summary>
	public partial class NControlRenderer
	{
		/// <summary>
		/// Draws the pendant "Toolbar Options" command of a toolbar: its background by state and
		/// a down arrow at its lower end.
		/// </summary>
		internal void DrawPendantCommand(Graphics g, NCommand command)
		{
			Rectangle bounds = command.m_State.m_Bounds;
			if (bounds.Width <= 0 || bounds.Height <= 0)
				return;

			switch (command.m_State.m_State)
			{
				case CommandState.Hovered:
					FillHover(g, bounds, LinearGradientMode.Vertical);
					break;
				case CommandState.Pushed:
				case CommandState.DroppedDown:
					FillPush(g, bounds, LinearGradientMode.Vertical);
					break;
				default:
					FillDefault(g, bounds, LinearGradientMode.Vertical);
					break;
			}

			int width = Math.Min(6, bounds.Width - 4);
			Rectangle arrow = new Rectangle(bounds.Left + (bounds.Width - width) / 2, bounds.Bottom - 8, width, width / 2);
			NUIRenderer.DrawArrow(g, arrow, Direction.Bottom, m_Palette.m_ColorTable.m_ControlText.Color, true);
		}
	}
}
