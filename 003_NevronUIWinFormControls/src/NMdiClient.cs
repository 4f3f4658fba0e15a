using System;
using System.Collections;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
    /// <summary>
    /// Hosts the MDI children; children are tracked in m_Children alongside the Controls
    /// collection. The WM_MDI* messages are answered by managed code, which also runs where no
    /// native MDICLIENT exists (Mono).
    /// </summary>
    internal class NMdiClient : Control
    {
        #region Constructor

        internal NMdiClient()
		{
			//create the child collection
			m_Children = new ArrayList();

			this.Dock = DockStyle.Fill;
		}

		protected override void Dispose(bool disposing)
		{
			base.Dispose (disposing);
		}


		#endregion

		#region WinForms Control Overrides

		/// <summary>
		/// Gets the required creation parameters when the control handle is created.
		/// </summary>
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams createParams = base.CreateParams;

				// Using the system MDICLIENT class gives native cascade, tile, arrange and
				// next-window handling through the WM_MDI* messages.
				createParams.ClassName = "MDICLIENT";
				createParams.Style |= (int) (NUser32.WindowStyleFlags.WS_HSCROLL | NUser32.WindowStyleFlags.WS_VSCROLL); 

				// The MDI client expects a CLIENTCREATESTRUCT as the creation parameter; a zero
				// window menu means no window list menu is kept, and child IDs start at 1.
				NUser32.CLIENTCREATESTRUCT ccs = new NUser32.CLIENTCREATESTRUCT();
				ccs.hWindowMenu = IntPtr.Zero;
				ccs.idFirstChild = 1;

				createParams.Param = ccs;

				return createParams;
			}
		}

		/// <summary>
		/// Defines the scaling performed by the control on its contents.
		/// </summary>
		protected override void ScaleCore(float dx, float dy)
		{
			SuspendLayout();

			try
			{
				Rectangle rect = Bounds;
				// Rounds half away from zero, so negative coordinates round symmetrically; e.g. X
				// = -3 with dx = 1.5 gives -4.5 - 0.5 = -5.
				float xOffset = (rect.X < (int) 0) ? -0.5F : 0.5F;
				float yOffset = (rect.Y < (int) 0) ? -0.5F : 0.5F;

				int X = (int) (rect.X * dx + xOffset);
				int Y = (int) (rect.Y * dy + yOffset);

				// Width is taken from the scaled right edge minus the scaled left edge, so
				// adjacent controls keep meeting without gaps; e.g. X = 10, Width = 21, dx = 1.5
				// gives 47 - 15 = 32.
				int width = (int) ((rect.X + rect.Width) * dx + 0.5F) - X;
				int height = (int) ((rect.Y + rect.Height) * dy + 0.5F) - Y;

				SetBounds(X, Y, width, height, BoundsSpecified.All);
			}
			finally
			{
				ResumeLayout();
			}
		}
		
		/// <summary>
		/// Manages the windows messages for the MDI client
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				// Menu messages are swallowed because the window menu is handled by the menu
				// target, not the native frame menu.
				case (int)NUser32.Messages.WM_MDISETMENU:
				case (int)NUser32.Messages.WM_MDIREFRESHMENU:
					return;
				case (int)NUser32.Messages.WM_MDIDESTROY:
					WmMdiDestroy(ref m);
					return;
				case (int)NUser32.Messages.WM_NCCALCSIZE:
					WmNcCalcSize(ref m);
					return;
				case (int)NUser32.Messages.WM_DESTROY:
					WmDestroy(ref m);
					return;
				case (int)NUser32.Messages.WM_MDINEXT:
					WmMdiNext(ref m);
					return;
				case (int)NUser32.Messages.WM_MDITILE:
				case (int)NUser32.Messages.WM_MDICASCADE:
				case (int)NUser32.Messages.WM_MDIICONARRANGE:
					// Redrawing is suspended during the layout so children do not repaint once per
					// move; EndUpdate runs even if the layout throws.
					try
					{
						NControlHelper.BeginUpdate(this);
						LayoutChildren(m.Msg, m.WParam);
					}
					finally
					{
                        NControlHelper.EndUpdate(this, true); 
						
						// After cascade or tile no child stays maximized, so the merged menu on
						// the target is cleared; icon arrangement leaves maximized state
						// unchanged.
						if (m.Msg != (int) NUser32.Messages.WM_MDIICONARRANGE)
						{
							UpdateMenuTarget();
							if (m_MenuTarget != null)
								m_MenuTarget.SetMenu(null);
						}
					}
					return;
				case (int)NUser32.Messages.WM_MDIGETACTIVE:
					// Answers with the active child, which activation keeps in m_ActiveChild.
					m.Result = m_ActiveChild == null ? IntPtr.Zero : m_ActiveChild.Handle;
					return;
				default:
					base.WndProc (ref m);
					return;
			}
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated (e);		
			m_Destroyed = false;
		}
		#endregion
		
		#region Interop
        internal void UpdateMinimizedPositions(int oldHeight)
		{
			// Minimized children are anchored to the bottom, so they are shifted by the height
			// change; e.g. shrinking from 400 to 350 moves them up by 50.
			int dChange = (oldHeight - this.Height);

			NUser32.WINDOWPLACEMENT wndPlace = new NUser32.WINDOWPLACEMENT();
			wndPlace.length = Marshal.SizeOf(typeof(NUser32.WINDOWPLACEMENT));

			int iCount = Controls.Count;
			
			//handle all location changes
			for (int i = 0; i < iCount; i++)
			{
				NMdiChild mdiChild = Controls[i] as NMdiChild;
				if (mdiChild != null && mdiChild.m_State == FormWindowState.Minimized)
				{
					IntPtr handle = mdiChild.Handle;

					// Without native placements (Mono) the child itself is moved.
					if (!NUser32.GetWindowPlacement(handle, ref wndPlace))
					{
						mdiChild.Top -= dChange;
						continue;
					}
					wndPlace.ptMinPosition_y -= dChange;

                    // A minimized position of -1 means the default position to Windows, so a
                    // shifted value landing on -1 is nudged to 0 or -2 to keep it explicit.
                    if (wndPlace.ptMinPosition_y == -1)
                        wndPlace.ptMinPosition_y = (dChange < 0) ? 0 : -2;

					wndPlace.flags = (uint) NUser32.WindowPlacementFlags.WPF_SETMINPOSITION;
					NUser32.SetWindowPlacement(handle, ref wndPlace);
					// Flags are reset so the shared placement read for the next child does not
					// carry the set-position flag into GetWindowPlacement.
					wndPlace.flags = 0;
				}
			}
		}

		internal void UpdateWindowRegion()
		{
			NWin32.RECT rcFrame = new NWin32.RECT();

            CreateParams cp = this.CreateParams;

            // With an empty rectangle, AdjustWindowRectEx yields negative left/top and positive
            // right/bottom equal to the frame thickness for the current styles.
            NUser32.AdjustWindowRectEx(ref rcFrame, (int)cp.Style, false, (int)cp.ExStyle);

			//get region
			Rectangle rcWnd	= this.Bounds;
			IntPtr hWndRgn	= NGdi32.CreateRectRgn(0,0,rcWnd.Width,rcWnd.Height);
			IntPtr hClRgn	= IntPtr.Zero;

			try
			{
				//subtract the border size
				hClRgn = NGdi32.CreateRectRgn(-rcFrame.left,-rcFrame.top,rcWnd.Width - rcFrame.right,rcWnd.Height - rcFrame.bottom);
				// The resulting region is only the frame band: the full window minus the inner
				// client rectangle.
				int iRes = NGdi32.CombineRgn(hWndRgn, hWndRgn, hClRgn, RGN_DIFF);
				
				//check result
				if (iRes == 0)
				{
					throw new InvalidOperationException("ErrorSettingWindowRegion");
				}

				//set region
                iRes = NUser32.SetWindowRgn(this.Handle, hWndRgn, true);

				//check result
				if (iRes == 0)
				{
					throw new InvalidOperationException("ErrorSettingWindowRegion");
				}
						
				// After a successful SetWindowRgn the system owns the region, so it must not be
				// deleted in finally.
				hWndRgn = IntPtr.Zero;
			}
			finally
			{
				if (hWndRgn != IntPtr.Zero)
					NGdi32.DeleteObject(hWndRgn);

				if (hClRgn != IntPtr.Zero)
					NGdi32.DeleteObject(hClRgn);
			}
		}

        internal void AddDocument(NUIDocument doc, bool activate)
        {
			NMdiChild child = new NMdiChild();
            m_Children.Add(child);

			child.m_MdiClient = this;
			child.Attach(doc);
            child.Location = this.m_NextLocation;

			// New documents are staggered by one caption plus frame height per step and wrap to
			// the origin after seven steps.
			int delta = SystemInformation.CaptionHeight + SystemInformation.FrameBorderSize.Height;
            this.m_NextLocation.X += delta;
            this.m_NextLocation.Y += delta;

            if (this.m_NextLocation.Y >= 7 * delta)
                this.m_NextLocation = Point.Empty;

            if (!activate)
                return;

			// showing the window may fail due to the restore messages it can receive while still loading
			try
			{
				// Exceptions from the first show are swallowed; the document stays in m_Children
				// even if showing fails.
				child.Show(true);
			}
			catch
			{
			}
		}

        

		/// <summary>
		/// Adds all documents first, then shows them, with layout and painting suspended so the
		/// container redraws once; an empty list does nothing.
		/// </summary>
		internal void BatchAdd(ArrayList documents)
		{
			int dCount = documents.Count;
			if(dCount == 0)
				return;

			SuspendLayout ();
			NControlHelper.BeginUpdate(this);

			for(int i = 0; i < dCount; i ++)
			{
				NUIDocument doc = (NUIDocument)documents[i];
				AddDocument(doc, false);
			}
			
			for(int i = 0; i < dCount; i ++)
			{
				NUIDocument doc = (NUIDocument)documents[i];
				((NMdiChild)doc.m_Host).Show(false);
			}
			
			ResumeLayout(true);

			// The parent is assumed to be an NMdiHost; frames are recalculated once after the
			// batch.
			if (this.Parent != null)
				((NMdiHost)Parent).RedrawFrames();
			
			NControlHelper.EndUpdate(this, true);
		}
		
		#endregion

		#region Windows message handlers
		/// <summary>
		/// Lets the document manager remove the document before the native client destroys the
		/// child; if it was maximized, the next active child is re-maximized and the merged menu
		/// follows it.
		/// </summary>
		internal void WmMdiDestroy(ref Message m) 
		{
			NMdiChild child = Control.FromHandle(m.WParam) as NMdiChild;
			
			if (child == null)
				return;

			bool bMaximized = child.m_State == FormWindowState.Maximized;
				
			if (bMaximized)
				NControlHelper.BeginUpdate(this);
				
			if (child.m_Document != null)
				if (child.m_Document.m_Manager != null)
					child.m_Document.m_Manager.RemoveDocument(child.m_Document);

			// Destroys the child, which also picks the next active child read below.
			DestroyChild(child);
			
			if (!bMaximized)
				return;
			
			UpdateMenuTarget();
			if (m_ActiveChild != null)
			{
				m_ActiveChild.OnMaximized();
				if (m_MenuTarget != null)
					m_MenuTarget.SetMenu(m_ActiveChild.m_Document);
			}	
			else if (m_MenuTarget != null)
				m_MenuTarget.SetMenu(null);
			
			NControlHelper.EndUpdate(this, true);
		}
		
		internal void WmDestroy(ref Message m)
		{
			// Marks the client destroyed and detaches the menu before the handle goes away, so no
			// menu keeps a reference to a dead child.
			m_Destroyed = true;
			if (m_MenuTarget != null)
				m_MenuTarget.SetMenu(null);
			m_MenuTarget = null;
			base.WndProc(ref m);
		}

		#region Mdi Restore Problem
		
		/// <summary>
		/// The active child is restored before the native switch and the new active child maximized
		/// after it, inside one update, so a maximized view stays maximized while cycling.
		/// </summary>
		internal void WmMdiNext(ref Message m)
		{
			NMdiChild child = m_ActiveChild;
			bool bMaximized = child != null && child.m_State == FormWindowState.Maximized;			
			try
			{
				if (bMaximized)
				{
					NControlHelper.BeginUpdate(this);
					child.OnRestored();
				}
				
				// As with WM_MDINEXT, LPARAM 0 moves to the next child and 1 to the previous one.
				ActivateNext(m.WParam, m.LParam != IntPtr.Zero);
				
				child = m_ActiveChild;
				if (child != null)
				{
					if (bMaximized)
						child.OnMaximized();
				}
			}
			finally
			{
				if (bMaximized)
					NControlHelper.EndUpdate(this, true);
			}
		}
		
		internal unsafe void WmNcCalcSize(ref Message m)
		{
			// With a non-maximized active child the default frame calculation is used; otherwise
			// the client area is forced to the owner's full client rectangle, hiding scroll bars
			// and borders.
			if (m_ActiveChild != null && m_ActiveChild.m_State != FormWindowState.Maximized)
			{
				base.WndProc(ref m); 
				return;
			}

			Rectangle rec = m_Owner.ClientRectangle;
			
			NWin32.NCCALCSIZE_PARAMS* prop	= (NWin32.NCCALCSIZE_PARAMS*)m.LParam.ToPointer();
            (*prop).rgc1.left				= 0;
            (*prop).rgc1.right              = rec.Width;
            (*prop).rgc1.top				= 0;
            (*prop).rgc1.bottom				= rec.Height;
		}
		#endregion
		#endregion

		#region Managed MDI
		/// <summary>
		/// Cascades (WM_MDICASCADE) or tiles (WM_MDITILE; wParam 1 one above the other, 0 side by
		/// side) the children that are not minimized, restoring a maximized one first; or lines
		/// the minimized ones up at the bottom in the order they were added (WM_MDIICONARRANGE).
		/// </summary>
		internal void LayoutChildren(int msg, IntPtr wParam)
		{
			bool arrange = msg == (int)NUser32.Messages.WM_MDIICONARRANGE;
			ArrayList children = new ArrayList();
			foreach (Control control in arrange ? (IEnumerable)m_Children : Controls)
			{
				NMdiChild child = control as NMdiChild;
				if (child == null || !child.Visible || arrange != (child.m_State == FormWindowState.Minimized))
					continue;
				if (arrange)
					child.Bounds = GetIconBounds(children.Count);
				else
					child.SetState(FormWindowState.Normal);
				children.Add(child);
			}
			if (arrange)
				return;

			// The children come topmost first: the active child is tiled first and cascaded last.
			Rectangle area = ClientRectangle;
			int count = children.Count;
			int delta = SystemInformation.CaptionHeight + SystemInformation.FrameBorderSize.Height;
			for (int i = 0; i < count; i++)
			{
				NMdiChild child = (NMdiChild)children[i];
				int back = count - 1 - i;
				if (msg == (int)NUser32.Messages.WM_MDICASCADE)
					child.Bounds = new Rectangle(back * delta, back * delta, Math.Max(100, area.Width - (count - 1) * delta), Math.Max(60, area.Height - (count - 1) * delta));
				else if (wParam != IntPtr.Zero)
					child.Bounds = Rectangle.FromLTRB(0, area.Height * i / count, area.Width, area.Height * (i + 1) / count);
				else
					child.Bounds = Rectangle.FromLTRB(area.Width * i / count, 0, area.Width * (i + 1) / count, area.Height);
				child.m_NormalBounds = child.Bounds;
			}
		}

		/// <summary>
		/// Returns the slot at the bottom of the client for a minimized child, the first slot that
		/// no other minimized child holds.
		/// </summary>
		internal Rectangle GetIconBounds(NMdiChild child)
		{
			for (int slot = 0; ; slot++)
			{
				Rectangle rect = GetIconBounds(slot);
				bool taken = false;
				foreach (NMdiChild other in m_Children)
				{
					if (other != child && other.m_State == FormWindowState.Minimized && other.Bounds.IntersectsWith(rect))
						taken = true;
				}
				if (!taken)
					return rect;
			}
		}

		private Rectangle GetIconBounds(int slot)
		{
			Size size = new Size(160, NMdiChild.CaptionHeight + 2 * SystemInformation.FrameBorderSize.Width);
			int perRow = Math.Max(1, ClientSize.Width / size.Width);
			return new Rectangle(slot % perRow * size.Width, ClientSize.Height - (slot / perRow + 1) * size.Height, size.Width, size.Height);
		}

		/// <summary>
		/// Activates the child after (or, with previous, before) the specified one in the order of
		/// the children (WM_MDINEXT).
		/// </summary>
		internal void ActivateNext(IntPtr hChild, bool previous)
		{
			NMdiChild current = Control.FromHandle(hChild) as NMdiChild;
			if (current == null)
				current = m_ActiveChild;
			int count = m_Children.Count;
			int index = m_Children.IndexOf(current);
			if (count < 2 || index < 0)
				return;
			index = (index + (previous ? count - 1 : 1)) % count;
			((NMdiChild)m_Children[index]).Activate();
		}

		/// <summary>
		/// Removes and disposes the child (what WM_MDIDESTROY does); the topmost other child becomes
		/// active.
		/// </summary>
		internal void DestroyChild(NMdiChild child)
		{
			m_Children.Remove(child);
			Controls.Remove(child);
			if (child.m_Document != null && child.m_Document.m_Host == child)
				child.m_Document.SetHost(null);
			child.Dispose();
			if (m_ActiveChild != child)
				return;
			m_ActiveChild = null;
			if (Controls.Count > 0 && Controls[0] is NMdiChild)
				((NMdiChild)Controls[0]).Activate();
		}
		#endregion

		#region MasterFormMenuTarget

		internal void UpdateMenuTarget()
		{
			m_MenuTarget = NUIManager.GetMdiMenuTarget(FindForm());
		}
		#endregion

		#region Properties

		/// <summary>
		/// Returns a copy, so callers cannot change the internal list.
		/// </summary>
		public NMdiChild[] MdiChildren
		{
			get
			{
				NMdiChild[] children = new NMdiChild[m_Children.Count];
				m_Children.CopyTo(children,0);
				return children;	
			}
		}

		/// <summary>
		/// Returns the first maximized child in insertion order, or null.
		/// </summary>
		public NMdiChild MaximizedChild
		{
			get
			{
				int iCount = m_Children.Count;
				for(int i = 0; i < iCount; i ++)
				{		
					NMdiChild child = (NMdiChild)m_Children[i];
					if(child.m_State == FormWindowState.Maximized)
						return child;
				}
				return null;
			}
		}

		#endregion

		#region Fields

		/// <summary>
		/// Mode value passed to CombineRgn to subtract the second region.
		/// </summary>
		private const int RGN_DIFF = 4;

		[ NonSerialized ]internal System.Collections.ArrayList m_Children;
		[ NonSerialized ]internal NMdiChild m_ActiveChild;
		[ NonSerialized ]internal bool m_Flag;
		[ NonSerialized ]internal bool m_Destroyed;
		[ NonSerialized ]internal NMdiHost m_Owner;
		[ NonSerialized ]internal INMdiMenuTarget m_MenuTarget;
		[ NonSerialized ]internal System.Drawing.Point m_NextLocation = System.Drawing.Point.Empty;

		#endregion
	}
}
