using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A command parent laid out as a bar: it measures its commands, runs a keyboard loop (Alt or
	/// F10 navigation) and can be moved by its gripper. Base of NDockingToolbar.
	/// </summary>
	public class NToolbar : NCommandParent, INHookProvider
	{
		#region Constructors
		/// <summary>
		/// Creates an empty toolbar; the manager is set by the subclass.
		/// </summary>
		public NToolbar()
		{
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Sets the toolbar defaults: gripper, border and the drop arrow width.
		/// </summary>
		protected override void InitDefault()
		{
			base.InitDefault();
			m_bShowGrip = true;
			m_bHasBorder = true;
			// Menu bar items show their text.
			if (this is NMenuBar)
				m_CommandStyle = CommandStyle.Text;
		}
		/// <summary>
		/// Creates the renderer that places the image, text and arrow of each command.
		/// </summary>
		protected override NCommandRenderer CreateRendererCore()
		{
			return new NToolbarRenderer(this);
		}
		/// <summary>
		/// Measures a command from its text, image and drop arrow.
		/// </summary>
		protected internal override void MeasureCommand(MeasureCommandEventArgs args)
		{
			NCommand comm = args.m_Command;
			Size commandSize = m_DefaultCommandSize;
			Size imageSize = m_DefaultImageSize;
			bool vertical = m_CommandLayout == CommandLayout.VerticalSingleColumn || m_CommandLayout == CommandLayout.VerticalWrapping;

			if (comm is NControlHostCommand && ((NControlHostCommand)comm).m_Control != null)
			{
				NControlHostCommand host = (NControlHostCommand)comm;
				args.m_Size = new Size(host.m_RequiredWidth, host.m_RequiredHeight);
				return;
			}

			string text = comm.m_Properties.m_sText;
			Size textSize = Size.Empty;
			CommandStyle style = comm.m_State.m_Style;
			if (style != CommandStyle.Image && !string.IsNullOrEmpty(text))
				textSize = TextRenderer.MeasureText(args.Graphics, text, Font);
			comm.m_State.m_szText = textSize;

			int image = (style == CommandStyle.Text || comm.GetImage() == null) ? 0 : Math.Max(commandSize.Width, imageSize.Width + 4);
			int width = image + (textSize.Width > 0 ? textSize.Width + 8 : 0);
			if (width == 0)
				width = commandSize.Width;
			if (comm.HasDropArrow())
				width += m_iArrowWidth;
			int height = Math.Max(commandSize.Height, Math.Max(imageSize.Height + 4, textSize.Height + 4));

			args.m_ImageWidth = image;
			args.m_TextWidth = textSize.Width;
			args.m_Size = vertical ? new Size(height, width) : new Size(width, height);
		}
		/// <summary>
		/// Marks the toolbar as loaded and lays its commands out.
		/// </summary>
		protected override void OnLoad()
		{
			base.OnLoad();
			WasLoaded = true;
		}
		/// <summary>
		/// Starts the gripper move, or forwards the press to the mouse tool.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Left && m_bShowGrip && m_Renderer.GetGripperRect().Contains(e.Location))
			{
				BeginMove(e.Location);
				return;
			}
			if (e.Button == MouseButtons.Left && m_bHasCaption && e.Y < m_CaptionMargin && m_Commands[e.Location] == null)
			{
				BeginMove(e.Location);
				return;
			}
			base.OnMouseDown(e);
		}
		/// <summary>
		/// Moves a toolbar being dragged: inside a dock it moves along its row, out of a dock it
		/// floats, and a floating toolbar over a dock docks there.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			NDockingToolbar bar = this as NDockingToolbar;
			if (bar == null || !bar.m_bDragging || m_Manager == null)
			{
				base.OnMouseMove(e);
				return;
			}

			NToolbarDock dock = m_Manager.GetDockByPoint();
			Point mouse = MousePosition;
			Point grab = bar.m_GrabPoint;
			if (bar.m_DockStyle == DockStyle.None)
			{
				if (dock != null && bar.CanDock && dock.CanDock(bar))
				{
					bar.MakeDocked(false);
					bar.DropOnDock(dock);
					return;
				}
				if (Parent != null)
					Parent.Location = new Point(mouse.X - grab.X, mouse.Y - grab.Y);
				return;
			}

			if (dock == null)
			{
				if (bar.CanFloat && m_Manager.m_bAllowFloating)
				{
					bar.MakeFloating(new Point(mouse.X - grab.X, mouse.Y - grab.Y), true);
					bar.m_bDragging = true;
					Capture = true;
				}
				return;
			}
			if (dock != bar.m_ToolbarRow.m_ToolbarDock || dock.RowAt(dock.PointToClient(mouse)) != bar.m_ToolbarRow)
			{
				if (dock.CanDock(bar))
					bar.DropOnDock(dock);
				return;
			}
			// Along the row: the grab point follows the mouse.
			Point pt = bar.m_ToolbarRow.m_ToolbarDock.PointToClient(mouse);
			bar.DefaultLocation = dock.Horizontal ? new Point(Math.Max(0, pt.X - grab.X), Top) : new Point(Left, Math.Max(0, pt.Y - grab.Y));
			bar.m_DefaultLocation = bar.DefaultLocation;
			dock.UpdateRows(false);
		}
		#endregion

		#region Overridables
		/// <summary>
		/// Gets whether the toolbar can show the pendant "Toolbar Options" command.
		/// </summary>
		protected virtual bool CanHavePendant()
		{
			return true;
		}
		/// <summary>
		/// Starts moving the toolbar from the given point.
		/// </summary>
		protected internal virtual void BeginMove(Point pt)
		{
		}
		/// <summary>
		/// Updates the toolbar after it was resized.
		/// </summary>
		protected internal virtual void UpdateAfterResize()
		{
		}
		/// <summary>
		/// Gets or sets whether the toolbar shows a gripper.
		/// </summary>
		public virtual bool HasGripper
		{
			get { return m_bShowGrip; }
			set
			{
				m_bShowGrip = value;
				UpdateCommands(true, true);
			}
		}
		#endregion

		#region Keyboard loop
		/// <summary>
		/// Enters the keyboard loop: the first command is selected and the arrow keys, Enter,
		/// Esc and mnemonics act on the toolbar until the loop is left.
		/// </summary>
		public void EnterLoop()
		{
			if (m_bInLoop)
				return;
			m_bInLoop = true;
			if (m_KeyboardTool == null)
				m_KeyboardTool = new NKeyboardTool(this);
			if (m_Commands[CommandState.Hovered] == null)
			{
				NCommand first = m_KeyboardTool.NextCommand(null, 1);
				if (first != null)
					m_KeyboardTool.SelectCommand(first);
			}
			m_KeyboardTool.Start();
			Focus();
		}
		/// <summary>
		/// Leaves the keyboard loop and clears the selected and dropped commands.
		/// </summary>
		public void ExitLoop()
		{
			if (!m_bInLoop)
				return;
			m_bInLoop = false;
			if (m_KeyboardTool != null)
				m_KeyboardTool.Stop();
			NCommand dropped = m_Commands[CommandState.DroppedDown];
			if (dropped != null)
				ClearDropped(dropped);
			NCommand hovered = m_Commands[CommandState.Hovered];
			if (hovered != null)
				SetCommandState(hovered, CommandState.Default);
		}
		/// <summary>
		/// Gets whether the keyboard loop is entered.
		/// </summary>
		public bool LoopEntered
		{
			get { return m_bInLoop; }
		}
		internal NKeyboardTool KeyboardTool
		{
			get
			{
				if (m_KeyboardTool == null)
					m_KeyboardTool = new NKeyboardTool(this);
				return m_KeyboardTool;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// Gets whether the toolbar has been shown once.
		/// </summary>
		public bool WasLoaded;
		internal bool m_bInLoop;
		/// <summary>Whether the pendant "Toolbar Options" command is shown.</summary>
		internal bool m_bHasPendantCommand;
		/// <summary>The pendant "Toolbar Options" command.</summary>
		internal NToolbarPendantCommand m_PendantCommand;
		#endregion
	}
}
