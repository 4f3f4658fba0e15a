using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region Interfaces
	/// <summary>
	/// A dock that toolbars dock into.
	/// </summary>
	public interface INControlDock
	{
	}
	/// <summary>
	/// A control that docks into an INControlDock.
	/// </summary>
	public interface INDockingControl
	{
	}
	/// <summary>
	/// Receives the application's key messages before the focused control.
	/// </summary>
	public interface INKeyboardListener
	{
		/// <summary>
		/// Returns true when the key was used and must not reach the focused control.
		/// </summary>
		bool OnKeyPreview(KeyEventArgs e, ref Message m);
	}
	#endregion

	#region NDockingToolbarCollection
	/// <summary>
	/// The docking toolbars of a command bars manager. A toolbar added to it goes into the dock
	/// its Dock names; shortcuts and mnemonics are routed to the toolbars.
	/// </summary>
	public class NDockingToolbarCollection : CollectionBase, IDisposable
	{
		#region Constructors
		/// <summary>
		/// Creates the toolbar collection of the manager.
		/// </summary>
		public NDockingToolbarCollection(NCommandBarsManager manager)
		{
			m_Bar = manager;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Adds a toolbar and docks it.
		/// </summary>
		public int Add(NDockingToolbar toolbar)
		{
			return List.Add(toolbar);
		}
		/// <summary>
		/// Adds the toolbars in order.
		/// </summary>
		public void AddRange(NDockingToolbar[] toolbars)
		{
			foreach (NDockingToolbar toolbar in toolbars)
				Add(toolbar);
		}
		/// <summary>
		/// Removes a toolbar from the manager and its dock.
		/// </summary>
		public void Remove(NDockingToolbar toolbar)
		{
			if (List.Contains(toolbar))
				List.Remove(toolbar);
		}
		/// <summary>
		/// Gets whether the toolbar is in the collection.
		/// </summary>
		public bool Contains(NDockingToolbar toolbar)
		{
			return List.Contains(toolbar);
		}
		/// <summary>
		/// Returns the index of the toolbar, or -1.
		/// </summary>
		public int IndexOf(NDockingToolbar toolbar)
		{
			return List.IndexOf(toolbar);
		}
		/// <summary>
		/// Returns the first menu bar, or null.
		/// </summary>
		public NMenuBar GetMenu()
		{
			foreach (object toolbar in InnerList)
			{
				if (toolbar is NMenuBar)
					return (NMenuBar)toolbar;
			}
			return null;
		}
		/// <summary>
		/// Routes a shortcut to the toolbars: a toolbar's own shortcut enters its keyboard loop,
		/// a command's shortcut clicks it.
		/// </summary>
		public bool ProcessShortcut(KeyEventArgs e)
		{
			foreach (NDockingToolbar toolbar in InnerList)
			{
				if (toolbar.m_Shortcut != null && !toolbar.m_Shortcut.IsEmpty() && toolbar.m_Shortcut.KeyCode == e.KeyCode && toolbar.m_Shortcut.Modifiers == e.Modifiers)
				{
					toolbar.EnterLoop();
					return true;
				}
			}
			foreach (NDockingToolbar toolbar in InnerList)
			{
				if (toolbar.ProcessShortcut(e))
					return true;
			}
			return false;
		}
		/// <summary>
		/// Routes an Alt mnemonic to the menu bar.
		/// </summary>
		public bool ProcessMnemonic(char ch)
		{
			NMenuBar menu = GetMenu();
			if (menu == null || !menu.Visible)
				return false;
			return menu.HandleMnemonic(ch);
		}
		/// <summary>
		/// Shows the list of toolbars as a menu at the mouse: a click shows or hides a toolbar.
		/// </summary>
		public void ShowContextMenu()
		{
			NContextMenu menu = new NContextMenu(m_Bar);
			foreach (NDockingToolbar toolbar in InnerList)
			{
				if (toolbar is NMenuBar)
					continue;
				NCommand comm = new NCommand();
				comm.m_Properties.m_sText = toolbar.Text;
				comm.m_bChecked = toolbar.Visible;
				comm.m_bEnabled = toolbar.AllowHide || !toolbar.Visible;
				comm.m_Properties.Tag = toolbar;
				menu.Commands.Add(comm);
			}
			menu.CommandClick += new CommandEventHandler(OnToolbarMenuClick);
			menu.Show(Control.MousePosition);
		}
		/// <summary>
		/// Disposes the toolbars.
		/// </summary>
		public void Dispose()
		{
			m_bDisposed = true;
			NDockingToolbar[] toolbars = new NDockingToolbar[InnerList.Count];
			InnerList.CopyTo(toolbars);
			InnerList.Clear();
			foreach (NDockingToolbar toolbar in toolbars)
				toolbar.Dispose();
		}
		#endregion

		#region Docking
		/// <summary>
		/// Puts the toolbar into the row of the dock; a null row means a new row at the end.
		/// </summary>
		internal void DockToolbar(NToolbarDock dock, NDockingToolbar toolbar, NToolbarRow row, bool update)
		{
			if (toolbar.m_ToolbarRow != null)
				toolbar.m_ToolbarRow.RemoveToolbar(toolbar, false);
			if (row == null)
			{
				row = new NToolbarRow(dock);
				dock.AddRow(row);
			}
			toolbar.m_DockStyle = dock.Dock;
			toolbar.m_bShowGrip = toolbar.HasGripper;
			toolbar.m_bHasCaption = false;
			if (toolbar is NMenuBar)
				toolbar.m_CommandLayout = dock.Horizontal ? CommandLayout.HorizontalWrapping : CommandLayout.VerticalWrapping;
			else
				toolbar.m_CommandLayout = dock.Horizontal ? CommandLayout.HorizontalSingleRow : CommandLayout.VerticalSingleColumn;
			row.AppendToolbar(toolbar);
			dock.SuspendLevel++;
			if (toolbar.Parent != dock)
				dock.Controls.Add(toolbar);
			toolbar.UpdateCommands(true, true);
			dock.SuspendLevel--;
			dock.UpdateRows(update);
		}
		/// <summary>
		/// Takes a toolbar that starts floating out of its row and dock.
		/// </summary>
		internal void UndockToolbar(NDockingToolbar toolbar, bool update)
		{
			NToolbarRow row = toolbar.m_ToolbarRow;
			NToolbarDock dock = row != null ? row.m_ToolbarDock : toolbar.Parent as NToolbarDock;
			if (row != null)
				row.RemoveToolbar(toolbar, false);
			if (dock != null)
			{
				dock.Controls.Remove(toolbar);
				if (update)
					dock.UpdateRows(true);
			}
		}
		/// <summary>
		/// Binds every docked toolbar to the dock of its Dock after the host changed.
		/// </summary>
		internal void BindToolbars(bool update)
		{
			if (m_Bar == null || m_Bar.m_ParentControl == null)
				return;
			foreach (NDockingToolbar toolbar in InnerList)
				Bind(toolbar);
		}
		private void Bind(NDockingToolbar toolbar)
		{
			if (toolbar.m_Manager == null)
				toolbar.m_Manager = m_Bar;
			if (m_Bar == null || m_Bar.m_ParentControl == null || toolbar.m_DockStyle == DockStyle.None)
				return;
			NToolbarDock dock = m_Bar.GetDock(toolbar.m_DockStyle);
			if (dock == null || (toolbar.Parent == dock && toolbar.m_ToolbarRow != null))
				return;
			NToolbarRow row = null;
			if (toolbar.m_iPrefferedRowIndex >= 0 && toolbar.m_iPrefferedRowIndex < dock.m_Rows.Count)
				row = (NToolbarRow)dock.m_Rows[toolbar.m_iPrefferedRowIndex];
			DockToolbar(dock, toolbar, row, true);
		}
		private void OnToolbarMenuClick(object sender, CommandEventArgs e)
		{
			NDockingToolbar toolbar = e.Command.m_Properties.Tag as NDockingToolbar;
			if (toolbar != null)
				toolbar.Visible = !toolbar.Visible;
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Only docking toolbars are accepted.
		/// </summary>
		protected override void OnValidate(object value)
		{
			if (!(value is NDockingToolbar))
				throw new ArgumentException("Only NDockingToolbar objects can be added to a NDockingToolbarCollection.");
		}
		/// <summary>
		/// Docks an added toolbar.
		/// </summary>
		protected override void OnInsertComplete(int index, object value)
		{
			Bind((NDockingToolbar)value);
		}
		/// <summary>
		/// Takes a removed toolbar out of its dock.
		/// </summary>
		protected override void OnRemoveComplete(int index, object value)
		{
			NDockingToolbar toolbar = (NDockingToolbar)value;
			if (toolbar.m_DockStyle != DockStyle.None)
				UndockToolbar(toolbar, true);
		}
		/// <summary>
		/// Takes every toolbar out of its dock before the list is cleared.
		/// </summary>
		protected override void OnClear()
		{
			foreach (NDockingToolbar toolbar in InnerList)
			{
				if (toolbar.m_DockStyle != DockStyle.None)
					UndockToolbar(toolbar, true);
			}
		}
		#endregion

		#region Indexers
		/// <summary>
		/// Gets the toolbar at the index.
		/// </summary>
		public NDockingToolbar this[int index]
		{
			get { return (NDockingToolbar)List[index]; }
		}
		#endregion

		#region Fields
		internal NCommandBarsManager m_Bar;
		internal bool m_bDisposed;
		#endregion
	}
	#endregion

	#region NImageListCollection
	/// <summary>
	/// The image lists a command bars manager keeps.
	/// </summary>
	public class NImageListCollection : CollectionBase
	{
		/// <summary>
		/// Adds an image list.
		/// </summary>
		public int Add(ImageList list)
		{
			return List.Add(list);
		}
		/// <summary>
		/// Gets the image list at the index.
		/// </summary>
		public ImageList this[int index]
		{
			get { return (ImageList)List[index]; }
		}
	}
	#endregion

	#region NKeyboardManager
	/// <summary>
	/// Application-wide key preview: the key messages are offered to the listeners, newest
	/// first, until one uses them. Works through a managed message filter.
	/// </summary>
	public class NKeyboardManager : IMessageFilter
	{
		/// <summary>
		/// The one keyboard manager of the application.
		/// </summary>
		public static readonly NKeyboardManager Instance = new NKeyboardManager();

		/// <summary>
		/// Adds a listener; the message filter is installed with the first one.
		/// </summary>
		public void AddListener(INKeyboardListener listener)
		{
			if (m_Listeners.Contains(listener))
				return;
			m_Listeners.Add(listener);
			if (!m_bFiltering)
			{
				m_bFiltering = true;
				Application.AddMessageFilter(this);
			}
		}
		/// <summary>
		/// Removes a listener; the filter goes with the last one.
		/// </summary>
		public void RemoveListener(INKeyboardListener listener)
		{
			m_Listeners.Remove(listener);
			if (m_Listeners.Count == 0 && m_bFiltering)
			{
				m_bFiltering = false;
				Application.RemoveMessageFilter(this);
			}
		}
		/// <summary>
		/// Offers a key message to the listeners.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			if (m.Msg != WM_KEYDOWN && m.Msg != WM_SYSKEYDOWN && m.Msg != WM_SYSKEYUP && m.Msg != WM_SYSCHAR)
				return false;
			KeyEventArgs e = new KeyEventArgs((Keys)(m.WParam.ToInt64() & 0xFFFF) | Control.ModifierKeys);
			for (int i = m_Listeners.Count - 1; i >= 0; i--)
			{
				if (((INKeyboardListener)m_Listeners[i]).OnKeyPreview(e, ref m))
					return true;
			}
			return false;
		}
		internal ArrayList m_Listeners = new ArrayList();
		internal bool m_bFiltering;
		private const int WM_KEYDOWN = 0x0100;
		private const int WM_SYSKEYDOWN = 0x0104;
		private const int WM_SYSKEYUP = 0x0105;
		private const int WM_SYSCHAR = 0x0106;
	}
	#endregion

	#region NCustomizeMessageFilter (customise-mode message filter)
	/// <summary>
	/// While the manager customises, a left click on a command of its bars selects the command
	/// for editing instead of executing it.
	/// </summary>
	public class NCustomizeMessageFilter : IMessageFilter
	{
		/// <summary>
		/// Creates the filter of the manager.
		/// </summary>
		public NCustomizeMessageFilter(NCommandBarsManager manager)
		{
			m_Manager = manager;
		}
		/// <summary>
		/// Marks the filter active.
		/// </summary>
		public void WndProcHook()
		{
			m_bHooked = true;
		}
		/// <summary>
		/// Installs the filter.
		/// </summary>
		public void AddFilter()
		{
			if (m_bAdded)
				return;
			m_bAdded = true;
			Application.AddMessageFilter(this);
		}
		/// <summary>
		/// Removes the filter when customising ends.
		/// </summary>
		public void RemoveFilter()
		{
			m_bHooked = false;
			if (!m_bAdded)
				return;
			m_bAdded = false;
			Application.RemoveMessageFilter(this);
		}
		/// <summary>
		/// Selects the clicked command of a bar while customising.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			if (!m_bHooked || !m_Manager.m_bCustomize || m.Msg != WM_LBUTTONDOWN)
				return false;
			NCommandParent parent = Control.FromHandle(m.HWnd) as NCommandParent;
			if (parent == null || parent.m_Manager != m_Manager)
				return false;
			NCommand comm = parent.m_Commands[parent.PointToClient(Control.MousePosition)];
			if (comm == null)
				return false;
			m_Manager.OnMouseDownOnCommand(comm);
			comm.l1l1I11I11 = true;
			parent.Invalidate(comm.m_State.m_Bounds);
			if (comm.m_Commands.Count > 0)
				return false;
			return true;
		}
		internal NCommandBarsManager m_Manager;
		internal bool m_bHooked;
		internal bool m_bAdded;
		private const int WM_LBUTTONDOWN = 0x0201;
	}
	#endregion
}
