using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NMouseTool
	/// <summary>
	/// Tracks hovering, pressing and clicking of the commands of a command parent.
	/// </summary>
	public class NMouseTool
	{
		#region Constructors
		/// <summary>
		/// Creates the mouse tool of the parent.
		/// </summary>
		public NMouseTool(NCommandParent parent)
		{
			m_Parent = parent;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Gets whether the tool handles the mouse; at design time the designer does.
		/// </summary>
		public virtual bool IsMouseToolActive()
		{
			return !m_Parent.m_bDesignSite;
		}
		/// <summary>
		/// Gets whether the mouse-up is handled elsewhere, so the tool does not click.
		/// </summary>
		public virtual bool IsMouseUpHandled()
		{
			return !IsMouseToolActive();
		}
		/// <summary>
		/// Hovers the command under the mouse; while a menu of the parent is open, moving onto
		/// another command with children opens that one instead.
		/// </summary>
		public virtual void OnMouseMove(MouseEventArgs e)
		{
			NCommandCollection commands = m_Parent.m_Commands;
			NCommand comm = commands[e.Location];
			NCommand hovered = commands[CommandState.Hovered];
			NCommand dropped = commands[CommandState.DroppedDown];
			if (comm == hovered || comm == dropped || (comm != null && comm == m_Pressed))
				return;

			if (comm == null)
			{
				if (hovered != null)
					m_Parent.SetCommandState(hovered, CommandState.Default);
				return;
			}
			if (!(m_Parent is NMenuWindow) && dropped != null && comm.m_Commands.Count > 0)
			{
				m_Parent.SetCommandState(comm, CommandState.DroppedDown);
				return;
			}
			m_Parent.SetCommandState(comm, CommandState.Hovered);
			if (m_Parent.m_ShowTooltips && m_Parent.m_ToolTip != null && !string.IsNullOrEmpty(comm.m_Properties.m_sTooltipText))
				m_Parent.m_ToolTip.SetTooltip(m_Parent, comm.m_Properties.m_sTooltipText);
		}
		/// <summary>
		/// Presses the command under the mouse, or drops it down when it opens a menu.
		/// </summary>
		public virtual void OnMouseDown(MouseEventArgs e)
		{
			if (!IsMouseToolActive() || e.Button != MouseButtons.Left)
				return;
			NCommand comm = m_Parent.m_Commands[e.Location];
			if (comm == null || !comm.m_bEnabled)
				return;
			if (m_Parent.m_Manager != null)
				m_Parent.m_Manager.OnMouseDownOnCommand(comm);
			if (m_Parent.m_ToolTip != null)
				m_Parent.m_ToolTip.RemoveTooltip();

			if (comm.PointInDropDownSpan(e.Location, true))
			{
				if (comm.m_State.m_State == CommandState.DroppedDown)
				{
					if (!(m_Parent is NMenuWindow))
						m_Parent.ClearDropped(comm);
				}
				else
					m_Parent.SetCommandState(comm, CommandState.DroppedDown);
				return;
			}
			m_Pressed = comm;
			m_Parent.SetCommandState(comm, CommandState.Pushed);
		}
		/// <summary>
		/// Releases the pressed command and returns it when the mouse is still over it.
		/// </summary>
		public virtual NCommand OnMouseUp(MouseEventArgs e)
		{
			NCommand pressed = m_Pressed;
			m_Pressed = null;
			m_Clicked = null;
			if (pressed == null)
				return null;
			NCommand comm = m_Parent.m_Commands[e.Location];
			pressed.m_State.m_bPushedByMouse = false;
			m_Parent.SetCommandState(pressed, comm == pressed ? CommandState.Hovered : CommandState.Default);
			if (comm != pressed)
				return null;
			m_Clicked = pressed;
			return pressed;
		}
		#endregion

		#region Fields
		internal NCommandParent m_Parent;
		internal NCommand m_Pressed;
		internal NCommand m_Clicked;
		internal bool m_bControlPop;
		#endregion
	}
	#endregion

	#region NKeyboardTool
	/// <summary>
	/// The keyboard loop of a bar or menu: arrow keys move the selection, Enter clicks or
	/// opens, Esc closes, letters act as mnemonics. The keys reach it through an application
	/// message filter while the loop runs.
	/// </summary>
	public class NKeyboardTool : IMessageFilter, IDisposable
	{
		#region Constructors
		/// <summary>
		/// Creates the keyboard tool of the parent.
		/// </summary>
		public NKeyboardTool(NCommandParent parent)
		{
			m_Parent = parent;
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised for every key the loop receives, before the default handling.
		/// </summary>
		public event KeyEventHandler KeyDown;
		#endregion

		#region Public Methods
		/// <summary>
		/// Starts receiving keys.
		/// </summary>
		public void Start()
		{
			if (m_bFiltering)
				return;
			m_bFiltering = true;
			Application.AddMessageFilter(this);
		}
		/// <summary>
		/// Stops receiving keys.
		/// </summary>
		public void Stop()
		{
			if (!m_bFiltering)
				return;
			m_bFiltering = false;
			Application.RemoveMessageFilter(this);
		}
		/// <summary>
		/// Hovers the command as the keyboard selection.
		/// </summary>
		public void SelectCommand(NCommand comm)
		{
			if (comm == null)
				return;
			NCommand hovered = m_Parent.m_Commands[CommandState.Hovered];
			if (hovered != null && hovered != comm)
				m_Parent.SetCommandState(hovered, CommandState.Default);
			comm.m_State.m_State = CommandState.Hovered;
			comm.OnSelect();
			m_Parent.Invalidate(comm.m_State.m_Bounds, false);
		}
		/// <summary>
		/// Returns the next (step 1) or previous (step -1) enabled, displayed command after the
		/// given one, wrapping around.
		/// </summary>
		public NCommand NextCommand(NCommand from, int step)
		{
			NCommandCollection commands = m_Parent.m_Commands;
			int count = commands.Count;
			int index = from == null ? (step > 0 ? -1 : count) : commands.IndexOf(from);
			for (int i = 0; i < count; i++)
			{
				index = (index + step + count) % count;
				NCommand comm = commands[index];
				if ((comm.m_CommandType & CommandMeaning.Default) != 0 && comm.m_bEnabled && comm.m_State.Visible)
					return comm;
			}
			return null;
		}
		/// <summary>
		/// Handles a key in the deepest open menu of the loop; returns true when it was used.
		/// </summary>
		public bool ProcessKey(Keys key)
		{
			NCommandParent target = m_Parent;
			NCommand dropped = target.m_Commands[CommandState.DroppedDown];
			while (dropped != null && dropped.m_Menu != null && !dropped.m_Menu.IsDisposed)
			{
				target = dropped.m_Menu;
				dropped = target.m_Commands[CommandState.DroppedDown];
			}
			NKeyboardTool tool = target == m_Parent ? this : ((NMenuWindow)target).m_lifHook;
			return tool.HandleKey(key, this);
		}
		#endregion

		#region Implementation
		private bool HandleKey(Keys key, NKeyboardTool loop)
		{
			KeyEventArgs args = new KeyEventArgs(key);
			if (KeyDown != null)
			{
				KeyDown(this, args);
				if (args.Handled)
					return true;
			}

			NCommandCollection commands = m_Parent.m_Commands;
			NCommand current = commands[CommandState.Hovered];
			if (current == null)
				current = commands[CommandState.DroppedDown];
			bool menu = m_Parent is NMenuWindow;
			bool vertical = menu || m_Parent.m_CommandLayout == CommandLayout.VerticalSingleColumn || m_Parent.m_CommandLayout == CommandLayout.VerticalWrapping;
			Keys next = vertical ? Keys.Down : Keys.Right;
			Keys previous = vertical ? Keys.Up : Keys.Left;

			if (key == next || key == previous)
			{
				NCommand comm = NextCommand(current, key == next ? 1 : -1);
				bool reopen = !menu && commands[CommandState.DroppedDown] != null;
				if (reopen && comm != null && comm.m_Commands.Count > 0)
					m_Parent.SetCommandState(comm, CommandState.DroppedDown);
				else
				{
					if (reopen)
						m_Parent.ClearDropped(null);
					SelectCommand(comm);
				}
				return true;
			}
			if (key == Keys.Escape || (menu && key == Keys.Left))
			{
				if (menu)
				{
					NCommand owner = ((NMenuWindow)m_Parent).m_OwnerCommand;
					if (owner != null && owner.m_Parent != null)
					{
						NCommandParent ownerParent = owner.m_Parent;
						ownerParent.ClearDropped(owner);
						if (ownerParent is NMenuWindow || key == Keys.Escape)
						{
							owner.m_State.m_State = CommandState.Hovered;
							ownerParent.Invalidate(owner.m_State.m_Bounds);
						}
						if (!(ownerParent is NMenuWindow) && key == Keys.Left)
							return loop.HandleKey(Keys.Left, loop);
					}
					else
						((NMenuWindow)m_Parent).Close();
					return true;
				}
				if (m_Parent is NToolbar)
					((NToolbar)m_Parent).ExitLoop();
				return true;
			}
			if (menu && key == Keys.Right && (current == null || current.m_Commands.Count == 0))
			{
				NCommand owner = ((NMenuWindow)m_Parent).m_OwnerCommand;
				if (owner != null && !(owner.m_Parent is NMenuWindow) && owner.m_Parent is NToolbar)
				{
					NKeyboardTool barTool = ((NToolbar)owner.m_Parent).KeyboardTool;
					return barTool.HandleKey(Keys.Right, loop);
				}
				return true;
			}
			if (current == null)
				return false;
			if (key == Keys.Return || key == Keys.Space || (menu && key == Keys.Right) || (!vertical && key == Keys.Down))
			{
				if (current.m_Commands.Count > 0)
				{
					if (current.m_State.m_State != CommandState.DroppedDown)
						m_Parent.SetCommandState(current, CommandState.DroppedDown);
					NMenuWindow opened = current.m_Menu;
					if (opened != null && opened.m_lifHook != null)
						opened.m_lifHook.SelectCommand(opened.m_lifHook.NextCommand(null, 1));
					return true;
				}
				if (key != Keys.Return && key != Keys.Space)
					return true;
				Click(current, loop);
				return true;
			}
			return false;
		}
		/// <summary>
		/// Handles a mnemonic character in the deepest open menu of the loop.
		/// </summary>
		internal bool ProcessChar(char ch)
		{
			NCommandParent target = m_Parent;
			NCommand dropped = target.m_Commands[CommandState.DroppedDown];
			while (dropped != null && dropped.m_Menu != null && !dropped.m_Menu.IsDisposed)
			{
				target = dropped.m_Menu;
				dropped = target.m_Commands[CommandState.DroppedDown];
			}
			foreach (NCommand comm in target.m_Commands)
			{
				if (!comm.m_bEnabled || !comm.m_State.Visible || !Control.IsMnemonic(ch, comm.m_Properties.m_sText))
					continue;
				if (comm.m_Commands.Count > 0)
				{
					target.SetCommandState(comm, CommandState.DroppedDown);
					if (comm.m_Menu != null)
						comm.m_Menu.m_lifHook.SelectCommand(comm.m_Menu.m_lifHook.NextCommand(null, 1));
				}
				else
					Click(comm, this);
				return true;
			}
			return false;
		}
		private void Click(NCommand comm, NKeyboardTool loop)
		{
			NCommandParent top = loop.m_Parent;
			if (top is NToolbar)
				((NToolbar)top).ExitLoop();
			else if (top is NMenuWindow)
				((NMenuWindow)top).Close();
			comm.PerformClick();
		}
		#endregion

		#region IMessageFilter, IDisposable
		/// <summary>
		/// Takes the key messages of the application while the loop runs.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			switch (m.Msg)
			{
				case WM_KEYDOWN:
				case WM_SYSKEYDOWN:
					Keys key = (Keys)(m.WParam.ToInt64() & 0xFFFF);
					if (key == Keys.Menu || key == Keys.F10)
					{
						if (m_Parent is NToolbar)
							((NToolbar)m_Parent).ExitLoop();
						return true;
					}
					return ProcessKey(key);
				case WM_CHAR:
				case WM_SYSCHAR:
					return ProcessChar((char)m.WParam.ToInt64());
				case WM_LBUTTONDOWN:
				case WM_RBUTTONDOWN:
					// A click outside the loop's windows ends it.
					Control target = Control.FromHandle(m.HWnd);
					if (!(target is NCommandParent) && m_Parent is NToolbar)
						((NToolbar)m_Parent).ExitLoop();
					return false;
			}
			return false;
		}
		/// <summary>
		/// Stops the loop.
		/// </summary>
		public void Dispose()
		{
			Stop();
		}
		#endregion

		#region Fields
		internal NCommandParent m_Parent;
		internal bool m_bFiltering;
		private const int WM_KEYDOWN = 0x0100;
		private const int WM_CHAR = 0x0102;
		private const int WM_SYSKEYDOWN = 0x0104;
		private const int WM_SYSCHAR = 0x0106;
		private const int WM_LBUTTONDOWN = 0x0201;
		private const int WM_RBUTTONDOWN = 0x0204;
		#endregion
	}
	#endregion

	#region NDragDropTool
	/// <summary>
	/// Drags commands between command parents while the manager customises: shows the
	/// insertion mark and moves or copies the dropped command.
	/// </summary>
	public class NDragDropTool
	{
		#region Constructors
		/// <summary>
		/// Creates the drag and drop tool of the parent.
		/// </summary>
		public NDragDropTool(NCommandParent parent)
		{
			m_Parent = parent;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Accepts a dragged command while customising.
		/// </summary>
		public void OnDragEnter(DragEventArgs e)
		{
			OnDragOver(e);
		}
		/// <summary>
		/// Shows the insertion mark where the command would be dropped.
		/// </summary>
		public void OnDragOver(DragEventArgs e)
		{
			if (!e.Data.GetDataPresent(typeof(NCommand)) && !e.Data.GetDataPresent(typeof(NCommandContext)))
			{
				e.Effect = DragDropEffects.None;
				return;
			}
			e.Effect = (e.KeyState & 8) != 0 ? DragDropEffects.Copy : DragDropEffects.Move;
			Point pt = m_Parent.PointToClient(new Point(e.X, e.Y));
			SetMark(InsertIndex(pt));
		}
		/// <summary>
		/// Inserts the dropped command at the mark.
		/// </summary>
		public void OnDragDrop(DragEventArgs e)
		{
			Point pt = m_Parent.PointToClient(new Point(e.X, e.Y));
			int index = InsertIndex(pt);
			NCommand comm = e.Data.GetData(typeof(NCommand)) as NCommand;
			if (comm == null)
			{
				NCommandContext context = e.Data.GetData(typeof(NCommandContext)) as NCommandContext;
				if (context != null)
					comm = NCommand.FromContext(context);
			}
			else if (e.Effect == DragDropEffects.Copy)
				comm = (NCommand)comm.Clone();
			CloseDesignMode();
			if (comm == null)
				return;
			NCommandCollection commands = m_Parent.m_Commands;
			if (comm.m_ParentCollection != null)
			{
				if (comm.m_ParentCollection == commands && commands.IndexOf(comm) < index)
					index--;
				comm.m_ParentCollection.Remove(comm);
			}
			commands.Insert(Math.Min(index, commands.Count), comm);
		}
		/// <summary>
		/// Hides the insertion mark when the drag leaves.
		/// </summary>
		public void OnDragLeave()
		{
			CloseDesignMode();
		}
		/// <summary>
		/// Ends the drag: the insertion mark is removed.
		/// </summary>
		public void CloseDesignMode()
		{
			SetMark(-1);
		}
		/// <summary>
		/// Gets whether a command drag is in progress over the parent.
		/// </summary>
		internal bool IsDragging()
		{
			return !m_DragMarkBounds.IsEmpty;
		}
		#endregion

		#region Implementation
		private int InsertIndex(Point pt)
		{
			NCommandCollection commands = m_Parent.m_Commands;
			bool vertical = m_Parent is NMenuWindow || m_Parent.m_CommandLayout == CommandLayout.VerticalSingleColumn;
			for (int i = 0; i < commands.Count; i++)
			{
				Rectangle r = commands[i].m_State.m_Bounds;
				if (!commands[i].m_State.m_bDisplayed)
					continue;
				if (vertical ? pt.Y < r.Top + r.Height / 2 : (pt.X < r.Left + r.Width / 2 && pt.Y < r.Bottom))
					return i;
			}
			return commands.Count;
		}
		private void SetMark(int index)
		{
			Rectangle old = m_DragMarkBounds;
			m_DragMarkBounds = Rectangle.Empty;
			NCommandCollection commands = m_Parent.m_Commands;
			if (index >= 0)
			{
				bool vertical = m_Parent is NMenuWindow || m_Parent.m_CommandLayout == CommandLayout.VerticalSingleColumn;
				Rectangle r = index < commands.Count ? commands[index].m_State.m_Bounds :
					(commands.Count > 0 ? commands[commands.Count - 1].m_State.m_Bounds : new Rectangle(2, 2, 0, m_Parent.CommandSize.Height));
				int edge = index < commands.Count ? (vertical ? r.Top : r.Left) : (vertical ? r.Bottom : r.Right);
				m_DragMarkBounds = vertical ? new Rectangle(r.Left, edge - 3, Math.Max(r.Width, 8), 6) : new Rectangle(edge - 3, r.Top, 6, Math.Max(r.Height, 8));
			}
			if (!old.IsEmpty)
				m_Parent.Invalidate(old);
			if (!m_DragMarkBounds.IsEmpty)
				m_Parent.Invalidate(m_DragMarkBounds);
		}
		#endregion

		#region Fields
		internal NCommandParent m_Parent;
		internal Rectangle m_DragMarkBounds = Rectangle.Empty;
		#endregion
	}
	#endregion
}
