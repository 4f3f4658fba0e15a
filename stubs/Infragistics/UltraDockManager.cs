// Stand-in for the dock manager of the outside Infragistics.Win.UltraWinDock namespace, written
// from the callers. The designer code already places the panes' controls in plain docked
// containers; the manager keeps its settings and hands out the control panes in dock-area order.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
	#region Enums
	/// <summary>Caption style of the panes; the designer passes numeric values.</summary>
	public enum CaptionStyle
	{
	}
	/// <summary>Orientation of sliding groups; the designer passes numeric values.</summary>
	public enum DefaultableOrientation
	{
	}
	/// <summary>Style of the window shown while dragging; the designer passes numeric values.</summary>
	public enum DragWindowStyle
	{
	}
	/// <summary>Layout style of the dock areas; the designer passes numeric values.</summary>
	public enum DockAreaLayoutStyle
	{
	}
	/// <summary>Window style of the panes; the designer passes numeric values.</summary>
	public enum WindowStyle
	{
	}
	#endregion

	#region GroupSettings
	/// <summary>
	/// Default settings of group panes. Kept, not acted on.
	/// </summary>
	public class GroupSettings
	{
		/// <summary>Gets or sets the orientation of sliding groups.</summary>
		public DefaultableOrientation SlidingGroupOrientation
		{
			get { return m_SlidingGroupOrientation; }
			set { m_SlidingGroupOrientation = value; }
		}
		/// <summary>Gets or sets the tab style.</summary>
		public Infragistics.Win.UltraWinTabs.TabStyle TabStyle
		{
			get { return m_TabStyle; }
			set { m_TabStyle = value; }
		}

		private DefaultableOrientation m_SlidingGroupOrientation;
		private Infragistics.Win.UltraWinTabs.TabStyle m_TabStyle;
	}
	#endregion

	#region UltraDockManager
	/// <summary>
	/// Holds the dock areas of a host control and their panes.
	/// </summary>
	public class UltraDockManager : Component, ISupportInitialize
	{
		#region Constructor
		/// <summary>
		/// Creates a dock manager and adds it to the container.
		/// </summary>
		public UltraDockManager(IContainer container)
		{
			container.Add(this);
		}
		#endregion

		#region Properties
		/// <summary>Gets or sets whether sliding is animated.</summary>
		public bool AnimationEnabled
		{
			get { return m_AnimationEnabled; }
			set { m_AnimationEnabled = value; }
		}
		/// <summary>Gets or sets the border style of the splitter bars.</summary>
		public UIElementBorderStyle BorderStyleSplitterBars
		{
			get { return m_BorderStyleSplitterBars; }
			set { m_BorderStyleSplitterBars = value; }
		}
		/// <summary>Gets or sets the border style of the unpinned tab areas.</summary>
		public UIElementBorderStyle BorderStyleUnpinnedTabArea
		{
			get { return m_BorderStyleUnpinnedTabArea; }
			set { m_BorderStyleUnpinnedTabArea = value; }
		}
		/// <summary>Gets or sets the caption style.</summary>
		public CaptionStyle CaptionStyle
		{
			get { return m_CaptionStyle; }
			set { m_CaptionStyle = value; }
		}
		/// <summary>Gets the default group settings.</summary>
		public GroupSettings DefaultGroupSettings
		{
			get { return m_DefaultGroupSettings; }
		}
		/// <summary>Gets the default pane settings.</summary>
		public PaneSettings DefaultPaneSettings
		{
			get { return m_DefaultPaneSettings; }
		}
		/// <summary>Gets the dock areas, in order.</summary>
		public List<DockAreaPane> DockAreas
		{
			get { return m_DockAreas; }
		}
		/// <summary>Gets or sets the drag window style.</summary>
		public DragWindowStyle DragWindowStyle
		{
			get { return m_DragWindowStyle; }
			set { m_DragWindowStyle = value; }
		}
		/// <summary>Gets or sets whether the panes are drawn flat.</summary>
		public bool FlatMode
		{
			get { return m_FlatMode; }
			set { m_FlatMode = value; }
		}
		/// <summary>Gets or sets the control that hosts the dock areas.</summary>
		public Control HostControl
		{
			get { return m_HostControl; }
			set { m_HostControl = value; }
		}
		/// <summary>Gets or sets the layout style of the dock areas.</summary>
		public DockAreaLayoutStyle LayoutStyle
		{
			get { return m_LayoutStyle; }
			set { m_LayoutStyle = value; }
		}
		/// <summary>Gets or sets whether disabled caption buttons show.</summary>
		public bool ShowDisabledButtons
		{
			get { return m_ShowDisabledButtons; }
			set { m_ShowDisabledButtons = value; }
		}
		/// <summary>Gets or sets whether the menu button shows.</summary>
		public DefaultableBoolean ShowMenuButton
		{
			get { return m_ShowMenuButton; }
			set { m_ShowMenuButton = value; }
		}
		/// <summary>Gets or sets whether the pin button shows.</summary>
		public bool ShowPinButton
		{
			get { return m_ShowPinButton; }
			set { m_ShowPinButton = value; }
		}
		/// <summary>Gets or sets whether the unpinned tab areas show.</summary>
		public DefaultableBoolean ShowUnpinnedTabAreas
		{
			get { return m_ShowUnpinnedTabAreas; }
			set { m_ShowUnpinnedTabAreas = value; }
		}
		/// <summary>Gets or sets the splitter bar width.</summary>
		public int SplitterBarWidth
		{
			get { return m_SplitterBarWidth; }
			set { m_SplitterBarWidth = value; }
		}
		/// <summary>Gets or sets whether system themes are used.</summary>
		public bool SupportThemes
		{
			get { return m_SupportThemes; }
			set { m_SupportThemes = value; }
		}
		/// <summary>Gets or sets the window style.</summary>
		public WindowStyle WindowStyle
		{
			get { return m_WindowStyle; }
			set { m_WindowStyle = value; }
		}
		/// <summary>
		/// Gets the control panes of all dock areas, in dock-area and pane order.
		/// </summary>
		public List<DockableControlPane> ControlPanes
		{
			get
			{
				List<DockableControlPane> panes = new List<DockableControlPane>();
				foreach (DockAreaPane area in m_DockAreas)
					area.CollectControlPanes(panes);
				return panes;
			}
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
		/// Ends initialisation.
		/// </summary>
		public void EndInit()
		{
		}
		#endregion

		#region Fields
		private bool m_AnimationEnabled;
		private UIElementBorderStyle m_BorderStyleSplitterBars;
		private UIElementBorderStyle m_BorderStyleUnpinnedTabArea;
		private CaptionStyle m_CaptionStyle;
		private GroupSettings m_DefaultGroupSettings = new GroupSettings();
		private PaneSettings m_DefaultPaneSettings = new PaneSettings();
		private List<DockAreaPane> m_DockAreas = new List<DockAreaPane>();
		private DragWindowStyle m_DragWindowStyle;
		private bool m_FlatMode;
		private Control m_HostControl;
		private DockAreaLayoutStyle m_LayoutStyle;
		private bool m_ShowDisabledButtons;
		private DefaultableBoolean m_ShowMenuButton;
		private bool m_ShowPinButton;
		private DefaultableBoolean m_ShowUnpinnedTabAreas;
		private int m_SplitterBarWidth;
		private bool m_SupportThemes;
		private WindowStyle m_WindowStyle;
		#endregion
	}
	#endregion
}
