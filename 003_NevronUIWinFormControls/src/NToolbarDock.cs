using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NToolbarDock
	/// <summary>
	/// A dock strip along one edge of the manager's host control that lays its toolbars out in
	/// rows (columns for the left and right docks).
	/// </summary>
	public class NToolbarDock : NDockBase
	{
		#region Constructors
		/// <summary>
		/// Creates a dock of the manager.
		/// </summary>
		public NToolbarDock(NCommandBarsManager manager)
		{
			m_Manager = manager;
			m_HotAreaInflate = 8;
			m_Rows = new ArrayList();
			Size = Size.Empty;
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Creates the renderer that paints the dock background.
		/// </summary>
		protected internal override NControlRenderer CreateRendererCore()
		{
			return new NToolbarDockRenderer(this);
		}
		/// <summary>
		/// Accepts the manager's docking toolbars that may dock on this edge.
		/// </summary>
		public override bool CanAcceptControl(INDockingControl dockingControl)
		{
			return dockingControl is NDockingToolbar && CanDock((NDockingToolbar)dockingControl);
		}
		/// <summary>
		/// The first time the dock is shown, the manager lays out its rows and floats the
		/// toolbars that start floating.
		/// </summary>
		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			if (m_Manager != null && m_Manager.m_ParentControl != null && m_Manager.m_ParentControl.IsHandleCreated)
				m_Manager.OnLoad();
		}
		/// <summary>
		/// The toolbars are placed by the rows, never by their Dock value.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs e)
		{
		}
		/// <summary>
		/// Lays the rows out again when the host is resized.
		/// </summary>
		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			if (m_bUpdating)
				return;
			UpdateRows(false);
		}
		#endregion

		#region Rows
		/// <summary>
		/// Gets whether the dock is a top or bottom dock.
		/// </summary>
		public bool Horizontal
		{
			get { return Dock == DockStyle.Top || Dock == DockStyle.Bottom; }
		}
		/// <summary>
		/// Gets whether the toolbar may dock on this dock's edge.
		/// </summary>
		public bool CanDock(NDockingToolbar toolbar)
		{
			switch (Dock)
			{
				case DockStyle.Left: return toolbar.CanDockLeft;
				case DockStyle.Right: return toolbar.CanDockRight;
				case DockStyle.Top: return toolbar.CanDockTop;
				default: return toolbar.CanDockBottom;
			}
		}
		/// <summary>
		/// Appends a row.
		/// </summary>
		public void AddRow(NToolbarRow row)
		{
			AddRow(row, m_Rows.Count);
		}
		/// <summary>
		/// Inserts a row at the index.
		/// </summary>
		public void AddRow(NToolbarRow row, int index)
		{
			row.m_ToolbarDock = this;
			m_Rows.Insert(Math.Max(0, Math.Min(index, m_Rows.Count)), row);
		}
		/// <summary>
		/// Returns the row under the client point, or null.
		/// </summary>
		public NToolbarRow RowAt(Point pt)
		{
			return Horizontal ? RowAtY(pt.Y, true) : RowAtX(pt.X, true);
		}
		/// <summary>
		/// Lays out the rows and their toolbars and sizes the dock to them.
		/// </summary>
		public void UpdateRows(bool invalidate)
		{
			if (m_Suspend > 0 || m_bUpdating || IsDisposed)
				return;
			m_bUpdating = true;
			try
			{
				SyncRows();
				bool horizontal = Horizontal;
				int length = horizontal ? (Parent != null ? Parent.ClientSize.Width : Width) : (Parent != null ? Parent.ClientSize.Height : Height);
				int offset = 0;
				foreach (NToolbarRow row in m_Rows)
				{
					int thickness = 0;
					int position = 0;
					foreach (NDockingToolbar bar in row.m_Toolbars)
					{
						if (Visible && !bar.Visible)
							continue;
						// A menu bar spans the whole dock and wraps to it, also when it was arranged at
						// another length before it got the dock's.
						if (bar is NMenuBar)
						{
							if (horizontal)
								bar.Width = length;
							else
								bar.Height = length;
							bar.UpdateCommands(false, true);
						}
						Size size = bar.Size;
						int along = horizontal ? bar.DefaultLocation.X : bar.DefaultLocation.Y;
						if (bar is NMenuBar)
							along = 0;
						position = Math.Max(position, along);
						int extent = horizontal ? size.Width : size.Height;
						if (position + extent > length)
							position = Math.Max(0, length - extent);
						bar.Location = horizontal ? new Point(position, offset) : new Point(offset, position);
						position += extent;
						thickness = Math.Max(thickness, horizontal ? size.Height : size.Width);
					}
					row.m_Bounds = horizontal ? new Rectangle(0, offset, length, thickness) : new Rectangle(offset, 0, thickness, length);
					offset += thickness;
				}
				if (horizontal)
					Height = offset;
				else
					Width = offset;
			}
			finally
			{
				m_bUpdating = false;
			}
			if (invalidate)
				Invalidate(true);
		}
		/// <summary>
		/// Drops toolbars that left the dock from their rows and empty rows; toolbars of the dock
		/// without a row get a new one.
		/// </summary>
		internal void SyncRows()
		{
			for (int i = m_Rows.Count - 1; i >= 0; i--)
			{
				NToolbarRow row = (NToolbarRow)m_Rows[i];
				for (int j = row.m_Toolbars.Count - 1; j >= 0; j--)
				{
					NDockingToolbar bar = (NDockingToolbar)row.m_Toolbars[j];
					if (bar.Parent != this || bar.IsDisposed)
						row.RemoveToolbar(bar, false);
				}
				if (row.m_Toolbars.Count == 0)
					m_Rows.RemoveAt(i);
			}
			foreach (Control c in Controls)
			{
				NDockingToolbar bar = c as NDockingToolbar;
				if (bar == null || (bar.m_ToolbarRow != null && m_Rows.Contains(bar.m_ToolbarRow)))
					continue;
				NToolbarRow row = new NToolbarRow(this);
				AddRow(row);
				row.AppendToolbar(bar);
			}
		}
		/// <summary>
		/// Returns the row whose vertical span holds y, or null.
		/// </summary>
		internal NToolbarRow RowAtY(int y, bool inside)
		{
			foreach (NToolbarRow row in m_Rows)
			{
				if (y >= row.m_Bounds.Top && y < row.m_Bounds.Bottom)
					return row;
			}
			return null;
		}
		/// <summary>
		/// Returns the column whose horizontal span holds x, or null.
		/// </summary>
		internal NToolbarRow RowAtX(int x, bool inside)
		{
			foreach (NToolbarRow row in m_Rows)
			{
				if (x >= row.m_Bounds.Left && x < row.m_Bounds.Right)
					return row;
			}
			return null;
		}
		/// <summary>
		/// Swaps two rows as a whole.
		/// </summary>
		internal void SwapRows(NToolbarRow first, NToolbarRow second)
		{
			int i = m_Rows.IndexOf(first);
			int j = m_Rows.IndexOf(second);
			if (i < 0 || j < 0)
				return;
			m_Rows[i] = second;
			m_Rows[j] = first;
			UpdateRows(true);
		}
		/// <summary>
		/// Repaints the area of a row.
		/// </summary>
		public void Update(Rectangle bounds, bool invalidateChildren)
		{
			Invalidate(bounds, invalidateChildren);
			Update();
		}
		#endregion

		#region Second names
		internal int SuspendLevel
		{
			get { return m_Suspend; }
			set { m_Suspend = value; }
		}
		#endregion

		#region Fields
		internal NCommandBarsManager m_Manager;
		internal ArrayList m_Rows;
		internal int m_Suspend;
		internal bool m_bUpdating;
		#endregion
	}
	#endregion

	#region NToolbarDockRenderer
	/// <summary>
	/// Paints the background of a toolbar dock.
	/// </summary>
	public class NToolbarDockRenderer : NControlRenderer
	{
		/// <summary>
		/// Creates the renderer of the dock.
		/// </summary>
		public NToolbarDockRenderer(Control parent)
			: base(parent)
		{
		}
		/// <summary>
		/// Fills the dock with the palette's control colour.
		/// </summary>
		protected internal override void DrawParentBackground(Graphics g)
		{
			g.Clear(m_Palette.m_ColorTable.m_Control.Color);
		}
	}
	#endregion

	#region NToolbarRow (toolbar row)
	/// <summary>
	/// One row (column) of toolbars in a dock.
	/// </summary>
	public class NToolbarRow
	{
		/// <summary>
		/// Creates an empty row of the dock.
		/// </summary>
		public NToolbarRow(NToolbarDock dock)
		{
			m_ToolbarDock = dock;
			m_Toolbars = new ArrayList();
			m_DropInfo = new NRowDropInfo();
		}
		/// <summary>
		/// Adds the toolbar at the end of the row.
		/// </summary>
		internal void AppendToolbar(NDockingToolbar bar)
		{
			if (!m_Toolbars.Contains(bar))
				m_Toolbars.Add(bar);
			bar.m_ToolbarRow = this;
		}
		/// <summary>
		/// Removes the toolbar from the row.
		/// </summary>
		internal void RemoveToolbar(NDockingToolbar bar, bool update)
		{
			m_Toolbars.Remove(bar);
			if (bar.m_ToolbarRow == this)
				bar.m_ToolbarRow = null;
			if (update && m_ToolbarDock != null)
				m_ToolbarDock.UpdateRows(false);
		}
		/// <summary>
		/// Returns the index at which a toolbar dropped at the row's drop point goes.
		/// </summary>
		internal int GetDropIndex()
		{
			Point pt = m_ToolbarDock == null ? Point.Empty : m_ToolbarDock.PointToClient(Control.MousePosition);
			bool horizontal = m_ToolbarDock == null || m_ToolbarDock.Horizontal;
			for (int i = 0; i < m_Toolbars.Count; i++)
			{
				Rectangle r = ((Control)m_Toolbars[i]).Bounds;
				if (horizontal ? pt.X < r.Left + r.Width / 2 : pt.Y < r.Top + r.Height / 2)
					return i;
			}
			return m_Toolbars.Count;
		}
		/// <summary>
		/// Moves the toolbar to the index in the row.
		/// </summary>
		internal void MoveToolbar(NDockingToolbar bar, int index)
		{
			m_Toolbars.Remove(bar);
			m_Toolbars.Insert(Math.Max(0, Math.Min(index, m_Toolbars.Count)), bar);
			bar.m_ToolbarRow = this;
			if (m_ToolbarDock != null)
				m_ToolbarDock.UpdateRows(true);
		}
		/// <summary>
		/// Gets whether the row holds a menu bar, which takes the whole row.
		/// </summary>
		internal bool HasMenuBar
		{
			get
			{
				foreach (object bar in m_Toolbars)
				{
					if (bar is NMenuBar)
						return true;
				}
				return false;
			}
		}
		/// <summary>The bounds of the row in its dock.</summary>
		internal Rectangle m_Bounds;
		/// <summary>The dock of the row.</summary>
		internal NToolbarDock m_ToolbarDock;
		/// <summary>The toolbars of the row, in order.</summary>
		internal ArrayList m_Toolbars;
		/// <summary>Where a toolbar was dropped on the row.</summary>
		internal NRowDropInfo m_DropInfo;
	}
	/// <summary>
	/// The point at which a toolbar was dropped on a row.
	/// </summary>
	public class NRowDropInfo
	{
		internal Point m_DropPoint;
	}
	#endregion

	#region NDockedState and NFloatingState (docked and floating position memory)
	/// <summary>
	/// Remembers the dock, row and location of a toolbar before it floats, and docks it there
	/// again.
	/// </summary>
	public class NDockedState
	{
		/// <summary>
		/// Creates the memory of the toolbar.
		/// </summary>
		public NDockedState(NDockingToolbar bar)
		{
			m_Bar = bar;
			m_Dock = DockStyle.Top;
			m_Row = -1;
		}
		/// <summary>
		/// Saves the current dock, row and location.
		/// </summary>
		public void Save()
		{
			if (m_Bar.m_DockStyle == DockStyle.None)
				return;
			m_Dock = m_Bar.m_DockStyle;
			m_Row = m_Bar.RowIndex;
			m_Location = m_Bar.Location;
		}
		/// <summary>
		/// Docks the toolbar where it was; with restoreRow into its former row.
		/// </summary>
		public void Restore(bool restoreRow)
		{
			NCommandBarsManager manager = m_Bar.m_Manager;
			m_Bar.m_DockStyle = m_Dock;
			m_Bar.m_bShowGrip = m_Bar.HasGripper;
			m_Bar.m_CommandLayout = (m_Dock == DockStyle.Left || m_Dock == DockStyle.Right) ? CommandLayout.VerticalSingleColumn : CommandLayout.HorizontalSingleRow;
			if (m_Bar is NMenuBar)
				m_Bar.m_CommandLayout = (m_Dock == DockStyle.Left || m_Dock == DockStyle.Right) ? CommandLayout.VerticalWrapping : CommandLayout.HorizontalWrapping;
			if (manager == null)
				return;
			NToolbarDock dock = manager.GetDock(m_Dock);
			NToolbarRow row = null;
			if (restoreRow && m_Row >= 0 && m_Row < dock.m_Rows.Count)
				row = (NToolbarRow)dock.m_Rows[m_Row];
			m_Bar.DefaultLocation = m_Location;
			manager.m_Toolbars.DockToolbar(dock, m_Bar, row, true);
		}
		internal NDockingToolbar m_Bar;
		internal DockStyle m_Dock;
		internal int m_Row;
		internal Point m_Location;
	}
	/// <summary>
	/// Remembers the bounds of a toolbar's floating window.
	/// </summary>
	public class NFloatingState
	{
		/// <summary>
		/// Creates the memory of the toolbar.
		/// </summary>
		public NFloatingState(NDockingToolbar bar)
		{
			m_Bar = bar;
		}
		/// <summary>
		/// Saves the bounds of the floating window.
		/// </summary>
		public void Save()
		{
			if (m_Bar.Parent is NFloatingWindow)
			{
				m_Bounds = m_Bar.Parent.Bounds;
				m_bHasSavedBounds = true;
			}
		}
		internal NDockingToolbar m_Bar;
		/// <summary>Whether bounds were saved.</summary>
		internal bool m_bHasSavedBounds;
		internal Rectangle m_Bounds;
	}
	#endregion

	#region NFloatingWindow
	/// <summary>
	/// The borderless top-level window of a floating toolbar, owned by the host form. The
	/// toolbar draws its own caption; the window sizes itself to the toolbar.
	/// </summary>
	public class NFloatingWindow : Form
	{
		/// <summary>
		/// Creates the window for the toolbar.
		/// </summary>
		public NFloatingWindow(Form owner, NDockingToolbar toolbar)
		{
			m_Toolbar = toolbar;
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			Text = toolbar.Text;
			Owner = owner;
			if (toolbar.Parent != null)
				toolbar.Parent.Controls.Remove(toolbar);
			toolbar.Location = Point.Empty;
			Controls.Add(toolbar);
			SetSize();
		}
		/// <summary>
		/// Shows the window at the screen point without activating the owner away.
		/// </summary>
		public void Show(Point location)
		{
			Location = location;
			Show();
			// The toolbar is laid out for floating once the move that shows it has ended.
			BeginInvoke(new MethodInvoker(Relayout));
		}
		private void Relayout()
		{
			if (!IsDisposed && m_Toolbar.Parent == this)
				m_Toolbar.UpdateCommands(true, true);
		}
		/// <summary>
		/// Sizes the window to its toolbar.
		/// </summary>
		public void SetSize()
		{
			ClientSize = m_Toolbar.Size;
		}
		internal NDockingToolbar m_Toolbar;
	}
	#endregion
}
