// Stand-in for the toolbars manager of the outside Infragistics.Win.UltraWinToolbars namespace,
// written from the callers: on EndInit it shows its toolbars as plain ToolStrips on the top dock
// area and raises ToolClick / ToolValueChanged with the tool the user used.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	#region ToolbarStyle
	/// <summary>
	/// Visual style of the toolbars.
	/// </summary>
	public enum ToolbarStyle
	{
		Office2003 = 1
	}
	#endregion

	#region GrabHandleStyle
	/// <summary>
	/// Style of a toolbar's grab handle; the designer passes numeric values.
	/// </summary>
	public enum GrabHandleStyle
	{
	}
	#endregion

	#region ToolbarSettings
	/// <summary>
	/// Settings of a toolbar, or the defaults of all toolbars. Kept, not acted on.
	/// </summary>
	public class ToolbarSettings
	{
		/// <summary>Gets or sets whether the toolbar may be customised.</summary>
		public DefaultableBoolean AllowCustomize
		{
			get { return m_AllowCustomize; }
			set { m_AllowCustomize = value; }
		}
		/// <summary>Gets or sets whether the toolbar may dock at the bottom.</summary>
		public DefaultableBoolean AllowDockBottom
		{
			get { return m_AllowDockBottom; }
			set { m_AllowDockBottom = value; }
		}
		/// <summary>Gets or sets whether the toolbar may dock at the left.</summary>
		public DefaultableBoolean AllowDockLeft
		{
			get { return m_AllowDockLeft; }
			set { m_AllowDockLeft = value; }
		}
		/// <summary>Gets or sets whether the toolbar may dock at the right.</summary>
		public DefaultableBoolean AllowDockRight
		{
			get { return m_AllowDockRight; }
			set { m_AllowDockRight = value; }
		}
		/// <summary>Gets or sets whether the toolbar may dock at the top.</summary>
		public DefaultableBoolean AllowDockTop
		{
			get { return m_AllowDockTop; }
			set { m_AllowDockTop = value; }
		}
		/// <summary>Gets or sets whether the toolbar may float.</summary>
		public DefaultableBoolean AllowFloating
		{
			get { return m_AllowFloating; }
			set { m_AllowFloating = value; }
		}
		/// <summary>Gets or sets whether the toolbar may be hidden.</summary>
		public DefaultableBoolean AllowHiding
		{
			get { return m_AllowHiding; }
			set { m_AllowHiding = value; }
		}
		/// <summary>Gets or sets the grab handle style.</summary>
		public GrabHandleStyle GrabHandleStyle
		{
			get { return m_GrabHandleStyle; }
			set { m_GrabHandleStyle = value; }
		}
		/// <summary>Gets or sets how tools show caption and image.</summary>
		public ToolDisplayStyle ToolDisplayStyle
		{
			get { return m_ToolDisplayStyle; }
			set { m_ToolDisplayStyle = value; }
		}

		private DefaultableBoolean m_AllowCustomize;
		private DefaultableBoolean m_AllowDockBottom;
		private DefaultableBoolean m_AllowDockLeft;
		private DefaultableBoolean m_AllowDockRight;
		private DefaultableBoolean m_AllowDockTop;
		private DefaultableBoolean m_AllowFloating;
		private DefaultableBoolean m_AllowHiding;
		private GrabHandleStyle m_GrabHandleStyle;
		private ToolDisplayStyle m_ToolDisplayStyle;
	}
	#endregion

	#region ToolsCollection
	/// <summary>
	/// Tools in order, also found by key (case-insensitive).
	/// </summary>
	public class ToolsCollection : List<ToolBase>
	{
		/// <summary>
		/// Gets the tool with the given key, or null.
		/// </summary>
		public ToolBase this[string key]
		{
			get { return Find(delegate(ToolBase tool) { return string.Equals(tool.Key, key, StringComparison.OrdinalIgnoreCase); }); }
		}
	}
	#endregion

	#region ToolbarsCollection
	/// <summary>
	/// Toolbars in order, also found by key (case-insensitive).
	/// </summary>
	public class ToolbarsCollection : List<UltraToolbar>
	{
		/// <summary>
		/// Gets the toolbar with the given key, or null.
		/// </summary>
		public UltraToolbar this[string key]
		{
			get { return Find(delegate(UltraToolbar toolbar) { return string.Equals(toolbar.Key, key, StringComparison.OrdinalIgnoreCase); }); }
		}
	}
	#endregion

	#region UltraToolbarsManager
	/// <summary>
	/// Holds the toolbars and the manager-level tools (which carry the captions and images) and
	/// raises the tool events.
	/// </summary>
	public class UltraToolbarsManager : Component, ISupportInitialize
	{
		#region Constructor
		/// <summary>
		/// Creates a manager and adds it to the container.
		/// </summary>
		public UltraToolbarsManager(IContainer container)
		{
			container.Add(this);
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised when a tool is clicked (a state button after it has toggled).
		/// </summary>
		public event ToolClickEventHandler ToolClick;
		/// <summary>
		/// Raised when the value of a tool changes (a font chosen in a font list).
		/// </summary>
		public event ToolEventHandler ToolValueChanged;
		#endregion

		#region Properties
		/// <summary>Gets or sets designer flags.</summary>
		public int DesignerFlags
		{
			get { return m_DesignerFlags; }
			set { m_DesignerFlags = value; }
		}
		/// <summary>Gets or sets the control the toolbars dock in.</summary>
		public Control DockWithinContainer
		{
			get { return m_DockWithinContainer; }
			set { m_DockWithinContainer = value; }
		}
		/// <summary>Gets or sets the delay before full menus show, in milliseconds.</summary>
		public int ShowFullMenusDelay
		{
			get { return m_ShowFullMenusDelay; }
			set { m_ShowFullMenusDelay = value; }
		}
		/// <summary>Gets or sets whether the quick customize button shows.</summary>
		public bool ShowQuickCustomizeButton
		{
			get { return m_ShowQuickCustomizeButton; }
			set { m_ShowQuickCustomizeButton = value; }
		}
		/// <summary>Gets or sets the visual style.</summary>
		public ToolbarStyle Style
		{
			get { return m_Style; }
			set { m_Style = value; }
		}
		/// <summary>Gets the default settings of all toolbars.</summary>
		public ToolbarSettings ToolbarSettings
		{
			get { return m_ToolbarSettings; }
		}
		/// <summary>Gets the toolbars.</summary>
		public ToolbarsCollection Toolbars
		{
			get { return m_Toolbars; }
		}
		/// <summary>Gets the manager-level tools.</summary>
		public ToolsCollection Tools
		{
			get { return m_Tools; }
		}
		#endregion

		#region ISupportInitialize
		/// <summary>
		/// Starts initialisation.
		/// </summary>
		public void BeginInit()
		{
		}
		/// <summary>
		/// Ends initialisation: builds the toolbars on the top dock area, by row and column.
		/// </summary>
		public void EndInit()
		{
			UltraToolbarsDockArea area = m_DockAreas.Find(delegate(UltraToolbarsDockArea a) { return a.DockedPosition == DockedPosition.Top; });
			if (area == null)
				return;

			foreach (UltraToolbar toolbar in m_Toolbars.OrderBy(t => t.DockedRow).ThenBy(t => t.DockedColumn))
				area.AddToolbar(toolbar, toolbar.CreateStrip(this));
			area.PerformLayout();
		}
		#endregion

		#region Protected
		/// <summary>
		/// Raises ToolClick.
		/// </summary>
		protected virtual void OnToolClick(ToolClickEventArgs e)
		{
			if (ToolClick != null)
				ToolClick(this, e);
		}
		/// <summary>
		/// Raises ToolValueChanged.
		/// </summary>
		protected virtual void OnToolValueChanged(ToolEventArgs e)
		{
			if (ToolValueChanged != null)
				ToolValueChanged(this, e);
		}
		#endregion

		#region Internal
		internal void AddDockArea(UltraToolbarsDockArea area)
		{
			m_DockAreas.Add(area);
		}
		internal void RaiseToolClick(ToolBase tool)
		{
			OnToolClick(new ToolClickEventArgs(tool, null));
		}
		internal void RaiseToolValueChanged(ToolBase tool)
		{
			OnToolValueChanged(new ToolEventArgs(tool));
		}
		#endregion

		#region Fields
		private int m_DesignerFlags;
		private Control m_DockWithinContainer;
		private int m_ShowFullMenusDelay;
		private bool m_ShowQuickCustomizeButton;
		private ToolbarStyle m_Style;
		private ToolbarSettings m_ToolbarSettings = new ToolbarSettings();
		private ToolbarsCollection m_Toolbars = new ToolbarsCollection();
		private ToolsCollection m_Tools = new ToolsCollection();
		private List<UltraToolbarsDockArea> m_DockAreas = new List<UltraToolbarsDockArea>();
		#endregion
	}
	#endregion
}
