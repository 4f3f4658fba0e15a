// Stand-in for the panes of the outside Infragistics.Win.UltraWinDock namespace, written from the
// callers: a control pane shows and hides the docked window that holds its control.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
	#region DockedLocation
	/// <summary>
	/// Side a dock area docks at.
	/// </summary>
	public enum DockedLocation
	{
		DockedLeft,
		DockedRight
	}
	#endregion

	#region PaneSettings
	/// <summary>
	/// Settings of a pane, or the defaults of all panes. Kept, not acted on.
	/// </summary>
	public class PaneSettings
	{
		/// <summary>Gets or sets the caption appearance of the active pane.</summary>
		public Appearance ActiveCaptionAppearance
		{
			get { return m_ActiveCaptionAppearance; }
			set { m_ActiveCaptionAppearance = value; }
		}
		/// <summary>Gets or sets the appearance.</summary>
		public Appearance Appearance
		{
			get { return m_Appearance; }
			set { m_Appearance = value; }
		}
		/// <summary>Gets or sets the caption appearance.</summary>
		public Appearance CaptionAppearance
		{
			get { return m_CaptionAppearance; }
			set { m_CaptionAppearance = value; }
		}
		/// <summary>Gets or sets the pane appearance.</summary>
		public Appearance PaneAppearance
		{
			get { return m_PaneAppearance; }
			set { m_PaneAppearance = value; }
		}
		/// <summary>Gets or sets whether a pane may show as an MDI child.</summary>
		public DefaultableBoolean CanDisplayAsMdiChild
		{
			get { return m_CanDisplayAsMdiChild; }
			set { m_CanDisplayAsMdiChild = value; }
		}
		/// <summary>Gets or sets whether the pane may be closed.</summary>
		public DefaultableBoolean AllowClose
		{
			get { return m_AllowClose; }
			set { m_AllowClose = value; }
		}
		/// <summary>Gets or sets whether the pane may dock as a tab.</summary>
		public DefaultableBoolean AllowDockAsTab
		{
			get { return m_AllowDockAsTab; }
			set { m_AllowDockAsTab = value; }
		}
		/// <summary>Gets or sets whether the pane may dock at the bottom.</summary>
		public DefaultableBoolean AllowDockBottom
		{
			get { return m_AllowDockBottom; }
			set { m_AllowDockBottom = value; }
		}
		/// <summary>Gets or sets whether the pane may dock at the left.</summary>
		public DefaultableBoolean AllowDockLeft
		{
			get { return m_AllowDockLeft; }
			set { m_AllowDockLeft = value; }
		}
		/// <summary>Gets or sets whether the pane may dock at the right.</summary>
		public DefaultableBoolean AllowDockRight
		{
			get { return m_AllowDockRight; }
			set { m_AllowDockRight = value; }
		}
		/// <summary>Gets or sets whether the pane may dock at the top.</summary>
		public DefaultableBoolean AllowDockTop
		{
			get { return m_AllowDockTop; }
			set { m_AllowDockTop = value; }
		}
		/// <summary>Gets or sets whether the pane may be dragged.</summary>
		public DefaultableBoolean AllowDragging
		{
			get { return m_AllowDragging; }
			set { m_AllowDragging = value; }
		}
		/// <summary>Gets or sets whether the pane may float.</summary>
		public DefaultableBoolean AllowFloating
		{
			get { return m_AllowFloating; }
			set { m_AllowFloating = value; }
		}
		/// <summary>Gets or sets whether the pane may be maximized.</summary>
		public DefaultableBoolean AllowMaximize
		{
			get { return m_AllowMaximize; }
			set { m_AllowMaximize = value; }
		}
		/// <summary>Gets or sets whether the pane may be minimized.</summary>
		public DefaultableBoolean AllowMinimize
		{
			get { return m_AllowMinimize; }
			set { m_AllowMinimize = value; }
		}
		/// <summary>Gets or sets whether the pane may be pinned.</summary>
		public DefaultableBoolean AllowPin
		{
			get { return m_AllowPin; }
			set { m_AllowPin = value; }
		}
		/// <summary>Gets or sets whether the pane may be resized.</summary>
		public DefaultableBoolean AllowResize
		{
			get { return m_AllowResize; }
			set { m_AllowResize = value; }
		}

		private Appearance m_ActiveCaptionAppearance;
		private Appearance m_Appearance;
		private Appearance m_CaptionAppearance;
		private Appearance m_PaneAppearance;
		private DefaultableBoolean m_CanDisplayAsMdiChild;
		private DefaultableBoolean m_AllowClose;
		private DefaultableBoolean m_AllowDockAsTab;
		private DefaultableBoolean m_AllowDockBottom;
		private DefaultableBoolean m_AllowDockLeft;
		private DefaultableBoolean m_AllowDockRight;
		private DefaultableBoolean m_AllowDockTop;
		private DefaultableBoolean m_AllowDragging;
		private DefaultableBoolean m_AllowFloating;
		private DefaultableBoolean m_AllowMaximize;
		private DefaultableBoolean m_AllowMinimize;
		private DefaultableBoolean m_AllowPin;
		private DefaultableBoolean m_AllowResize;
	}
	#endregion

	#region DockablePaneBase
	/// <summary>
	/// A pane of the dock manager.
	/// </summary>
	public abstract class DockablePaneBase
	{
		/// <summary>Gets or sets whether the pane is maximized.</summary>
		public bool Maximized
		{
			get { return m_Maximized; }
			set { m_Maximized = value; }
		}
		/// <summary>Gets or sets the size.</summary>
		public Size Size
		{
			get { return m_Size; }
			set { m_Size = value; }
		}
		/// <summary>Gets the settings of this pane.</summary>
		public PaneSettings Settings
		{
			get { return m_Settings; }
		}

		/// <summary>
		/// Adds the control panes in this pane to the list, in order.
		/// </summary>
		internal abstract void CollectControlPanes(List<DockableControlPane> panes);

		private bool m_Maximized;
		private Size m_Size;
		private PaneSettings m_Settings = new PaneSettings();
	}
	#endregion

	#region DockAreaPane
	/// <summary>
	/// A dock area: panes docked at one side of the host.
	/// </summary>
	public class DockAreaPane : DockablePaneBase
	{
		/// <summary>
		/// Creates a dock area at the given side with the given id.
		/// </summary>
		public DockAreaPane(DockedLocation dockedLocation, Guid id)
		{
			m_DockedLocation = dockedLocation;
			m_Id = id;
		}

		/// <summary>Gets or sets the id of the dock area this one is docked before.</summary>
		public Guid DockedBefore
		{
			get { return m_DockedBefore; }
			set { m_DockedBefore = value; }
		}
		/// <summary>Gets the panes of this area, in order.</summary>
		public List<DockablePaneBase> Panes
		{
			get { return m_Panes; }
		}

		internal override void CollectControlPanes(List<DockableControlPane> panes)
		{
			foreach (DockablePaneBase pane in m_Panes)
				pane.CollectControlPanes(panes);
		}

		private DockedLocation m_DockedLocation;
		private Guid m_Id;
		private Guid m_DockedBefore;
		private List<DockablePaneBase> m_Panes = new List<DockablePaneBase>();
	}
	#endregion

	#region DockableControlPane
	/// <summary>
	/// A pane that holds one control. Close hides the docked window holding the control (and its
	/// docking area when no window there shows); Show shows them again.
	/// </summary>
	public class DockableControlPane : DockablePaneBase
	{
		/// <summary>
		/// Creates a control pane with the given ids and positions.
		/// </summary>
		public DockableControlPane(Guid id, Guid floatingParentId, int floatingIndex, Guid dockedParentId, int dockedIndex)
		{
			m_Id = id;
			m_DockedParentId = dockedParentId;
		}

		/// <summary>Gets or sets the control the pane holds.</summary>
		public Control Control
		{
			get { return m_Control; }
			set { m_Control = value; }
		}
		/// <summary>Gets or sets the size when unpinned and flown out.</summary>
		public Size FlyoutSize
		{
			get { return m_FlyoutSize; }
			set { m_FlyoutSize = value; }
		}
		/// <summary>Gets or sets the maximum size.</summary>
		public Size MaximumSize
		{
			get { return m_MaximumSize; }
			set { m_MaximumSize = value; }
		}
		/// <summary>Gets or sets the minimum size.</summary>
		public Size MinimumSize
		{
			get { return m_MinimumSize; }
			set { m_MinimumSize = value; }
		}
		/// <summary>Gets or sets the control's bounds before it was docked.</summary>
		public Rectangle OriginalControlBounds
		{
			get { return m_OriginalControlBounds; }
			set { m_OriginalControlBounds = value; }
		}
		/// <summary>Gets or sets the caption.</summary>
		public string Text
		{
			get { return m_Text; }
			set { m_Text = value; }
		}

		/// <summary>
		/// Hides the pane.
		/// </summary>
		public void Close()
		{
			SetShown(false);
		}
		/// <summary>
		/// Shows the pane.
		/// </summary>
		public void Show()
		{
			SetShown(true);
		}

		internal override void CollectControlPanes(List<DockableControlPane> panes)
		{
			panes.Add(this);
		}

		private void SetShown(bool shown)
		{
			if (m_Control == null)
				return;
			DockableWindow window = m_Control.Parent as DockableWindow;
			if (window != null)
				window.SetShown(shown);
			else
				m_Control.Visible = shown;
		}

		private Guid m_Id;
		private Guid m_DockedParentId;
		private Control m_Control;
		private Size m_FlyoutSize;
		private Size m_MaximumSize;
		private Size m_MinimumSize;
		private Rectangle m_OriginalControlBounds;
		private string m_Text;
	}
	#endregion
}
