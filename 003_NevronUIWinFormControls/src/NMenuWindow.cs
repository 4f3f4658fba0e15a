using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NMenuWindow
	/// <summary>
	/// The top-level popup window listing the child commands of a command: shown under or
	/// beside its owner, kept on the monitor, with a keyboard loop, and closed when a command
	/// is clicked or the mouse goes down outside the menus.
	/// </summary>
	public class NMenuWindow : NCommandParent, INHookProvider, IMessageFilter
	{
		#region Constructors
		/// <summary>
		/// Creates an empty menu window.
		/// </summary>
		public NMenuWindow()
		{
			m_Properties = new NMenuOptions();
			m_Origin = new NMenuOrigin();
			m_lifHook = new NKeyboardTool(this);
			m_CommandLayout = CommandLayout.VerticalMaxWidth;
			m_bHasBorder = true;
			Visible = false;
		}
		#endregion

		#region Overrides
		/// <summary>
		/// A popup, tool window, top most.
		/// </summary>
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				cp.Style = unchecked((int)0x80000000) | 0x02000000; // WS_POPUP | WS_CLIPCHILDREN
				cp.ExStyle |= 0x00000080 | 0x00000008; // WS_EX_TOOLWINDOW | WS_EX_TOPMOST
				cp.Parent = IntPtr.Zero;
				return cp;
			}
		}
		/// <summary>
		/// Menus draw their commands as a toolbar does.
		/// </summary>
		protected override NCommandRenderer CreateRendererCore()
		{
			return new NToolbarRenderer(this);
		}
		/// <summary>
		/// Measures a menu item: image column, text, shortcut and submenu arrow.
		/// </summary>
		protected internal override void MeasureCommand(MeasureCommandEventArgs args)
		{
			NCommand comm = args.m_Command;
			if (comm.m_bMeasureOnPopup)
			{
				// Such commands measure themselves each time the menu pops up.
				args.m_Size = m_DefaultCommandSize;
				comm.OnMeasure(args);
				return;
			}
			if (comm is NControlHostCommand && ((NControlHostCommand)comm).m_Control != null)
			{
				NControlHostCommand host = (NControlHostCommand)comm;
				args.m_Size = new Size(host.m_RequiredWidth, host.m_RequiredHeight);
				return;
			}
			string text = comm.m_Properties.m_sText;
			Size textSize = string.IsNullOrEmpty(text) ? Size.Empty : TextRenderer.MeasureText(args.Graphics, text, Font);
			comm.m_State.m_szText = textSize;
			int image = Math.Max(m_DefaultCommandSize.Width, m_DefaultImageSize.Width + 4);
			args.m_ImageWidth = image;
			args.m_TextWidth = textSize.Width;
			args.m_Size = new Size(image + textSize.Width + 24 + m_iArrowWidth, Math.Max(m_DefaultCommandSize.Height, textSize.Height + 4));
		}
		/// <summary>
		/// Sizes the window to its laid out commands.
		/// </summary>
		protected internal override void SetSize()
		{
			Size size = m_Layout.GetPrefferedSize();
			Size = new Size(Math.Max(size.Width + 4, 20), Math.Max(size.Height + 4, 8));
		}
		/// <summary>
		/// Menu items take the menu's command style: image and text.
		/// </summary>
		public override void ApplyStyle(NCommand comm)
		{
			base.ApplyStyle(comm);
			comm.m_State.m_Style = CommandStyle.ImageAndText;
		}
		/// <summary>
		/// A click on an item closes the whole chain of menus after the click is handled.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			if (m_MouseTool == null || m_MouseTool.m_Clicked == null)
				return;
			m_MouseTool.m_Clicked = null;
			if (!IsDisposed && !m_bDisposing)
				CloseChain();
		}
		/// <summary>
		/// Stops the loop, gives back the controls of commands that release them on close,
		/// and keeps the owner's commands from being disposed with the window.
		/// </summary>
		protected override void PerformDispose()
		{
			StopTracking();
			NCommandCollection commands = m_Commands != null ? m_Commands : m_OwnerCommands;
			if (commands != null)
			{
				foreach (NCommand comm in commands)
				{
					NControlHostCommand host = comm as NControlHostCommand;
					if (host != null && host.AutoReleaseOnClose && host.m_Control != null && host.m_Control.Parent == this)
						host.ReleaseControl();
				}
			}
			if (m_Commands != m_MenuOwnCommands)
				m_Commands = m_MenuOwnCommands;
			if (m_Commands == null)
				m_OwnCommands = false;
			base.PerformDispose();
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Shows the child commands of the owner under it (beside it in a menu or vertical bar).
		/// </summary>
		public virtual void Show(NCommand owner, bool animate)
		{
			m_OwnerCommand = owner;
			m_OwnerCommands = m_Commands;
			NCommandParent parent = owner.m_Parent;
			Rectangle r = parent != null ? parent.RectangleToScreen(owner.m_State.m_Bounds) : new Rectangle(MousePosition, Size.Empty);
			bool beside = parent is NMenuWindow || (parent != null && (parent.m_CommandLayout == CommandLayout.VerticalSingleColumn || parent.m_CommandLayout == CommandLayout.VerticalWrapping));
			Point pt = beside ? new Point(r.Right - m_iDropDownMargin, r.Top) : new Point(r.Left, r.Bottom - m_iDropDownMargin);
			if (parent != null)
				Font = parent.Font;
			ShowAt(pt, beside ? r.Width : 0, beside ? 0 : r.Height);
		}
		/// <summary>
		/// Closes the menu: an owned menu through its owner, a standalone one by hiding.
		/// </summary>
		public virtual void Close()
		{
			if (m_OwnerCommand != null && m_OwnerCommand.m_Parent != null && m_OwnerCommand.m_Menu == this)
			{
				m_OwnerCommand.m_Parent.ClearDropped(m_OwnerCommand);
				return;
			}
			StopTracking();
			NCommand dropped = m_Commands == null ? null : m_Commands[CommandState.DroppedDown];
			if (dropped != null)
				ClearDropped(dropped);
			Visible = false;
		}
		/// <summary>
		/// Gets whether the menu, or one of its open submenus, is the given menu.
		/// </summary>
		public bool Contains(NMenuWindow menu)
		{
			if (menu == this)
				return true;
			NCommand dropped = m_Commands == null ? null : m_Commands[CommandState.DroppedDown];
			return dropped != null && dropped.m_Menu != null && dropped.m_Menu.Contains(menu);
		}
		/// <summary>
		/// Measures and lays the commands out again after a size option changed.
		/// </summary>
		public void CalculateBaseSize(bool update, BaseSizeUpdateOptions options)
		{
			if (m_Commands == null || m_bDisposing)
				return;
			m_DefaultImageSize = m_Properties.m_ImageSize;
			m_DefaultCommandSize = m_Properties.m_CommandSize;
			if (update)
				UpdateCommands(true, Visible);
		}
		/// <summary>
		/// Gets whether the menu runs its keyboard loop.
		/// </summary>
		public bool LoopEntered
		{
			get { return Visible; }
		}
		/// <summary>
		/// Closes the menu and ends its loop.
		/// </summary>
		public void ExitLoop()
		{
			Close();
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Lays out, places the window at the point (kept on the monitor) and shows it.
		/// </summary>
		internal void ShowAt(Point pt, int flipX, int flipY)
		{
			if (m_Properties != null && !m_Properties.m_ImageSize.IsEmpty)
			{
				m_DefaultImageSize = m_Properties.m_ImageSize;
				m_DefaultCommandSize = m_Properties.m_CommandSize;
			}
			if (m_Commands != null)
			{
				foreach (NCommand comm in m_Commands)
					ApplyStyle(comm);
			}
			UpdateCommands(true, false);
			if (m_Origin.m_bAlignToMonitor)
			{
				Rectangle screen = Screen.FromPoint(pt).WorkingArea;
				if (pt.X + Width > screen.Right)
					pt.X = flipX > 0 ? pt.X - flipX - Width : screen.Right - Width;
				if (pt.Y + Height > screen.Bottom)
					pt.Y = flipY > 0 ? pt.Y - flipY - Height : screen.Bottom - Height;
				pt.X = Math.Max(screen.Left, pt.X);
				pt.Y = Math.Max(screen.Top, pt.Y);
			}
			Location = pt;
			Visible = true;
			// A window without a parent does not create its hosted controls when it is shown.
			CreateControl();
			BringToFront();
			UpdateCommands(false, true);
			if (m_OwnerCommand == null || !(m_OwnerCommand.m_Parent is NMenuWindow))
			{
				if (!m_bTracking)
				{
					m_bTracking = true;
					Application.AddMessageFilter(this);
				}
				if (m_OwnerCommand == null)
					m_lifHook.Start();
			}
		}
		/// <summary>
		/// Closes this menu and every menu above it up to the bar or context menu it came from.
		/// </summary>
		internal void CloseChain()
		{
			NMenuWindow root = this;
			while (root.m_OwnerCommand != null && root.m_OwnerCommand.m_Parent is NMenuWindow)
				root = (NMenuWindow)root.m_OwnerCommand.m_Parent;
			NCommand owner = root.m_OwnerCommand;
			if (owner != null && owner.m_Parent != null)
			{
				NCommandParent bar = owner.m_Parent;
				bar.ClearDropped(owner);
				if (bar is NToolbar)
					((NToolbar)bar).ExitLoop();
				return;
			}
			root.Close();
		}
		private void StopTracking()
		{
			m_lifHook.Stop();
			if (!m_bTracking)
				return;
			m_bTracking = false;
			Application.RemoveMessageFilter(this);
		}
		/// <summary>
		/// Closes the menus when the mouse goes down outside them and their owner windows.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			if (m.Msg != 0x0201 && m.Msg != 0x0204 && m.Msg != 0x0207 && m.Msg != 0x00A1 && m.Msg != 0x00A4)
				return false;
			for (Control c = Control.FromHandle(m.HWnd); c != null; c = c.Parent)
			{
				if (c is NMenuWindow || IsFiltered(c.Handle))
					return false;
				if (m_OwnerCommand != null && c == m_OwnerCommand.m_Parent)
					return false;
			}
			BeginInvokeClose();
			return false;
		}
		private bool IsFiltered(IntPtr handle)
		{
			MenuWindow menu = this as MenuWindow;
			if (menu == null)
				return false;
			return menu.m_IgnoreOpenCommands.OwnerWindows.Contains(handle) || menu.m_Messenger.m_WindowFilter.Contains(handle);
		}
		private void BeginInvokeClose()
		{
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(CloseChain));
			else
				CloseChain();
		}
		#endregion

		#region Second names
		internal bool m_bFromFloatingBar;
		#endregion

		#region Fields
		/// <summary>The menu options copied from the owning command.</summary>
		internal NMenuOptions m_Properties;
		/// <summary>Offset of the menu towards its owner.</summary>
		internal int m_iDropDownMargin;
		/// <summary>The keyboard loop of the menu.</summary>
		internal NKeyboardTool m_lifHook;
		/// <summary>How the menu is placed.</summary>
		internal NMenuOrigin m_Origin;
		/// <summary>The command whose children the menu shows.</summary>
		internal NCommand m_OwnerCommand;
		internal NCommandCollection m_OwnerCommands;
		internal NCommandCollection m_MenuOwnCommands;
		internal bool m_bTracking;
		#endregion

		/// <summary>
		/// Keeps the menu's own command collection, which a command's collection replaces while
		/// the menu shows it.
		/// </summary>
		protected override NCommandCollection CreateCommandsCore()
		{
			m_MenuOwnCommands = base.CreateCommandsCore();
			return m_MenuOwnCommands;
		}
	}
	/// <summary>
	/// How a menu window is placed.
	/// </summary>
	public class NMenuOrigin
	{
		/// <summary>Keep the menu on the monitor.</summary>
		internal bool m_bAlignToMonitor = true;
		/// <summary>Centre the menu on its owner.</summary>
		internal bool m_bCenterOnParent;
	}
	#endregion

	#region MenuWindow
	/// <summary>
	/// The window behind NContextMenu: shows at a screen point, raises CommandClick for a
	/// clicked command and Closed when it closes.
	/// </summary>
	public class MenuWindow : NMenuWindow
	{
		#region Constructors
		/// <summary>
		/// Creates the window of a context menu.
		/// </summary>
		public MenuWindow()
		{
			m_IgnoreOpenCommands = new NOwnerWindows();
			m_Messenger = new NMenuMessenger();
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised when the menu closes.
		/// </summary>
		public event EventHandler Closed;
		#endregion

		#region Public Methods
		/// <summary>
		/// Shows the menu at the screen point.
		/// </summary>
		public void Show(Point screenLocation)
		{
			Show(screenLocation, true);
		}
		/// <summary>
		/// Shows the menu at the screen point; when blocking, returns only after it closed.
		/// </summary>
		public void Show(Point screenLocation, bool block)
		{
			m_OwnerCommand = null;
			ShowAt(screenLocation, 0, 0);
			while (block && Visible && !IsDisposed)
			{
				Application.DoEvents();
				if (Visible)
					System.Threading.Thread.Sleep(10);
			}
		}
		/// <summary>
		/// Hides the menu and raises Closed.
		/// </summary>
		public override void Close()
		{
			bool wasVisible = Visible;
			base.Close();
			if (wasVisible && Closed != null)
				Closed(this, EventArgs.Empty);
		}
		#endregion

		#region Properties
		internal bool m_bVisible { get { return Visible; } }
		internal NMenuOptions m_Options
		{
			get { return m_Properties; }
			set { m_Properties = value; }
		}
		internal INPaletteProvider m_OwnerPaletteProvider
		{
			get { return m_Owner as INPaletteProvider; }
			set { m_Owner = value; }
		}
		#endregion

		#region Fields
		/// <summary>The object the menu was shown for.</summary>
		internal object m_Owner;
		/// <summary>Windows whose clicks do not close the menu.</summary>
		internal NOwnerWindows m_IgnoreOpenCommands;
		internal NMenuMessenger m_Messenger;
		#endregion
	}
	/// <summary>
	/// The windows that opened a menu; a click on them does not close it.
	/// </summary>
	public class NOwnerWindows
	{
		internal ArrayList OwnerWindows = new ArrayList();
	}
	/// <summary>
	/// The window handles a menu ignores when it closes on an outside click.
	/// </summary>
	public class NMenuMessenger
	{
		internal ArrayList m_WindowFilter = new ArrayList();
	}
	#endregion
}
