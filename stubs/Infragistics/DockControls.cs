// Stand-in for the docking controls of the outside Infragistics.Win.UltraWinDock namespace,
// written from the callers: plain containers that the designer code fills and docks.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
	#region DockManagerControl
	/// <summary>
	/// A control that belongs to a dock manager.
	/// </summary>
	public abstract class DockManagerControl : Control
	{
		/// <summary>
		/// Gets or sets the dock manager the control belongs to.
		/// </summary>
		public UltraDockManager Owner
		{
			get { return m_Owner; }
			set { m_Owner = value; }
		}

		private UltraDockManager m_Owner;
	}
	#endregion

	#region DockableWindow
	/// <summary>
	/// The window holding one pane's control, under a caption strip showing the pane's text.
	/// </summary>
	public class DockableWindow : DockManagerControl
	{
		/// <summary>
		/// Creates the window.
		/// </summary>
		public DockableWindow()
		{
			ResizeRedraw = true;
		}

		/// <summary>
		/// Shows or hides the window, and its docking area with it when no window there shows.
		/// </summary>
		internal void SetShown(bool shown)
		{
			m_Shown = shown;
			Visible = shown;
			WindowDockingArea area = Parent as WindowDockingArea;
			if (area != null)
				area.Visible = area.HasShownWindow();
		}
		internal bool Shown
		{
			get { return m_Shown; }
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (Owner == null)
				return;
			foreach (DockableControlPane pane in Owner.ControlPanes)
			{
				if (pane.Control == null || pane.Control.Parent != this)
					continue;
				Rectangle caption = new Rectangle(0, 0, Width, pane.Control.Top);
				e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, caption);
				TextRenderer.DrawText(e.Graphics, pane.Text, Font, caption, SystemColors.ActiveCaptionText, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
			}
		}

		private bool m_Shown = true;
	}
	#endregion

	#region WindowDockingArea
	/// <summary>
	/// A docked container of dockable windows.
	/// </summary>
	public class WindowDockingArea : DockManagerControl
	{
		internal bool HasShownWindow()
		{
			foreach (Control control in Controls)
			{
				DockableWindow window = control as DockableWindow;
				if (window != null && window.Shown)
					return true;
			}
			return false;
		}
	}
	#endregion

	#region UnpinnedTabArea
	/// <summary>
	/// The area that holds the tabs of unpinned panes; no pane is unpinned, so it stays empty.
	/// </summary>
	public class UnpinnedTabArea : DockManagerControl
	{
	}
	#endregion

	#region AutoHideControl
	/// <summary>
	/// The fly-out of unpinned panes; no pane is unpinned, so it stays hidden.
	/// </summary>
	public class AutoHideControl : DockManagerControl
	{
		/// <summary>
		/// Creates the fly-out, hidden.
		/// </summary>
		public AutoHideControl()
		{
			Visible = false;
		}
	}
	#endregion
}
