using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A command drawn as an icon: a button, or a shape filled inside its path.
	/// </summary>
	[ToolboxItem(false)]
	public class NIconCommand : NCommand
	{
		/// <summary>
		/// Returns whether the command is drawn as a button (it has no shape path).
		/// </summary>
		internal bool IsButton()
		{
			return m_Path == null;
		}
		/// <summary>
		/// Returns whether the parent lays its commands out vertically.
		/// </summary>
		internal bool IsVertical()
		{
			if (m_Parent == null)
				return false;
			CommandLayout layout = m_Parent.m_CommandLayout;
			return layout == CommandLayout.VerticalSingleColumn || layout == CommandLayout.VerticalWrapping || layout == CommandLayout.VerticalMaxWidth;
		}
		/// <summary>The shape the command is filled in; null for a button.</summary>
		internal GraphicsPath m_Path;
		/// <summary>Whether the button also shows arrows at both ends.</summary>
		internal bool m_UseColumnButton;
	}

	/// <summary>
	/// A command that logs what happens on its parent.
	/// </summary>
	[ToolboxItem(false)]
	public class NLoggerCommand : NCommand
	{
	}

	/// <summary>
	/// The commands a parent offers besides its own.
	/// </summary>
	public class NAmbientCommands
	{
		/// <summary>
		/// Creates the ambient commands of the parent.
		/// </summary>
		public NAmbientCommands(NCommandParent parent)
		{
			m_Parent = parent;
		}
		internal NCommandParent m_Parent;
	}

	/// <summary>
	/// The close button in the caption of a floating toolbar.
	/// </summary>
	[ToolboxItem(false)]
	internal class NCaptionCloseCommand : NCommand
	{
		/// <summary>
		/// Creates the close button.
		/// </summary>
		internal NCaptionCloseCommand()
		{
			m_CommandType = CommandMeaning.Caption;
		}
		/// <summary>
		/// The close button is a square as high as the caption.
		/// </summary>
		protected internal override void OnMeasure(MeasureCommandEventArgs args)
		{
			int size = m_Parent != null ? m_Parent.m_CaptionMargin : 16;
			args.m_Size = new System.Drawing.Size(size, size);
			base.OnMeasure(args);
		}
		/// <summary>
		/// Draws the close cross in the caption colour, on the hover fill when hovered.
		/// </summary>
		protected internal override void OnPaint(System.Drawing.Graphics g)
		{
			NCommandRenderer renderer = m_Parent.m_Renderer;
			System.Drawing.Rectangle rect = m_State.m_Bounds;
			if (m_State.m_State != CommandState.Default)
				renderer.DrawCommandBackground(this, g);
			rect.Inflate(-4, -4);
			NUIRenderer.DrawX(g, rect, renderer.m_Palette.m_ColorTable.m_CaptionText.Color);
		}
	}
}
