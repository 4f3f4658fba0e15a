// Stand-in for the toolbar and toolbar dock area of the outside
// Infragistics.Win.UltraWinToolbars namespace, written from the callers: a toolbar is shown as a
// plain ToolStrip, the dock area docks itself and lays its toolbars out in rows.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	#region DockedPosition
	/// <summary>
	/// Side of the container a toolbar dock area docks at.
	/// </summary>
	public enum DockedPosition
	{
		Top,
		Bottom,
		Left,
		Right
	}
	#endregion

	#region UltraToolbar
	/// <summary>
	/// A toolbar: its own tool instances in order, shown as a ToolStrip.
	/// </summary>
	public class UltraToolbar
	{
		#region Constructor
		/// <summary>
		/// Creates a toolbar with the given key.
		/// </summary>
		public UltraToolbar(string key)
		{
			m_Key = key;
		}
		#endregion

		#region Properties
		/// <summary>Gets the key.</summary>
		public string Key
		{
			get { return m_Key; }
		}
		/// <summary>Gets or sets the title.</summary>
		public string Text
		{
			get { return m_Text; }
			set { m_Text = value; }
		}
		/// <summary>Gets or sets the column within its docked row.</summary>
		public int DockedColumn
		{
			get { return m_DockedColumn; }
			set { m_DockedColumn = value; }
		}
		/// <summary>Gets or sets the docked row.</summary>
		public int DockedRow
		{
			get { return m_DockedRow; }
			set { m_DockedRow = value; }
		}
		/// <summary>Gets or sets the location when floating.</summary>
		public Point FloatingLocation
		{
			get { return m_FloatingLocation; }
			set { m_FloatingLocation = value; }
		}
		/// <summary>Gets or sets the size when floating.</summary>
		public Size FloatingSize
		{
			get { return m_FloatingSize; }
			set { m_FloatingSize = value; }
		}
		/// <summary>Gets the settings of this toolbar.</summary>
		public ToolbarSettings Settings
		{
			get { return m_Settings; }
		}
		/// <summary>Gets the tools of this toolbar.</summary>
		public ToolsCollection Tools
		{
			get { return m_Tools; }
		}
		/// <summary>
		/// Gets or sets whether the toolbar shows.
		/// </summary>
		public bool Visible
		{
			get { return m_Visible; }
			set
			{
				m_Visible = value;
				if (m_Strip != null)
				{
					m_Strip.Visible = value;
					if (m_Strip.Parent != null)
						m_Strip.Parent.PerformLayout();
				}
			}
		}
		#endregion

		#region Internal
		/// <summary>
		/// Builds the strip: each tool takes over the manager-level tool of its key and adds its item.
		/// </summary>
		internal ToolStrip CreateStrip(UltraToolbarsManager manager)
		{
			m_Strip = new ToolStrip();
			m_Strip.Name = m_Key;
			m_Strip.Text = m_Text;
			m_Strip.Dock = DockStyle.None;
			m_Strip.GripStyle = ToolStripGripStyle.Hidden;
			m_Strip.CanOverflow = false;
			foreach (ToolBase tool in m_Tools)
			{
				ToolBase root = manager.Tools[tool.Key];
				if (root != null && root != tool)
					tool.ShareWith(root);
				m_Strip.Items.Add(tool.CreateItem(manager));
			}
			m_Strip.Visible = m_Visible;
			return m_Strip;
		}
		internal ToolStrip Strip
		{
			get { return m_Strip; }
		}
		#endregion

		#region Fields
		private string m_Key;
		private string m_Text;
		private int m_DockedColumn;
		private int m_DockedRow;
		private Point m_FloatingLocation;
		private Size m_FloatingSize;
		private ToolbarSettings m_Settings = new ToolbarSettings();
		private ToolsCollection m_Tools = new ToolsCollection();
		private bool m_Visible = true;
		private ToolStrip m_Strip;
		#endregion
	}
	#endregion

	#region UltraToolbarsDockArea
	/// <summary>
	/// A strip of the form where toolbars dock; it docks at its DockedPosition and lays out its
	/// visible toolbars left to right, wrapping to a new row when the width runs out.
	/// </summary>
	public class UltraToolbarsDockArea : Control
	{
		/// <summary>
		/// Gets or sets the side the area docks at.
		/// </summary>
		public DockedPosition DockedPosition
		{
			get { return m_DockedPosition; }
			set
			{
				m_DockedPosition = value;
				switch (value)
				{
					case DockedPosition.Top: Dock = DockStyle.Top; break;
					case DockedPosition.Bottom: Dock = DockStyle.Bottom; break;
					case DockedPosition.Left: Dock = DockStyle.Left; break;
					case DockedPosition.Right: Dock = DockStyle.Right; break;
				}
			}
		}
		/// <summary>
		/// Gets or sets the manager whose toolbars dock here.
		/// </summary>
		public UltraToolbarsManager ToolbarsManager
		{
			get { return m_ToolbarsManager; }
			set
			{
				m_ToolbarsManager = value;
				if (value != null)
					value.AddDockArea(this);
			}
		}

		internal void AddToolbar(UltraToolbar toolbar, ToolStrip strip)
		{
			m_Toolbars.Add(toolbar);
			Controls.Add(strip);
		}

		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			if (m_Toolbars.Count == 0)
				return;

			int x = 0, y = 0, rowHeight = 0;
			foreach (UltraToolbar toolbar in m_Toolbars)
			{
				if (!toolbar.Visible)
					continue;
				ToolStrip strip = toolbar.Strip;
				if (x > 0 && x + strip.Width > ClientSize.Width)
				{
					x = 0;
					y += rowHeight;
					rowHeight = 0;
				}
				strip.Location = new Point(x, y);
				x += strip.Width;
				rowHeight = Math.Max(rowHeight, strip.Height);
			}
			Height = y + rowHeight;
		}

		private DockedPosition m_DockedPosition;
		private UltraToolbarsManager m_ToolbarsManager;
		private List<UltraToolbar> m_Toolbars = new List<UltraToolbar>();
	}
	#endregion
}
