using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandBarsManager

	/// <summary>
	/// Manages the toolbar docks, toolbars, command contexts, palette and keyboard shortcuts of a host control.
	/// </summary>
    [DefaultProperty("ImageList")]
    [ToolboxBitmap(typeof(NCommandBarsManager), "Resources.ToolboxBitmaps.NCommandBarsManager.bmp")]
    [LicenseProvider(typeof(l11IIIII))]
    [Designer(typeof(NCommandBarsManagerDesigner))]
	public class NCommandBarsManager : Component, 
        INImageListProvider, 
		INPaletteProvider, 
		INShortcutProvider, 
        INSerializable,
		INKeyboardListener
	{
		#region Constructors And Destructor

        public NCommandBarsManager(ContainerControl parent)
		{
			InitDefault();
			this.ParentControl  = parent;
		}

		public NCommandBarsManager()
			: base()
		{
			InitDefault();
		}

		[EditorBrowsable(EditorBrowsableState.Never)] 
		public NCommandBarsManager(IContainer container)
		{
			InitDefault();

            container.Add(this);
        }

		#endregion

		#region Events

		/// <summary>
		/// Notifies that a command, sharing the specified context is abound to be executed. This event is useful
		/// if you want to prevent a command from being executed under certain conditions.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Notifies that a command, sharing the specified context is abound to be executed. This event is useful if you want to prevent a command from being executed under certain conditions.")]
		public event CommandContextCancelEventHandler CommandContextExecuting
		{
			add	{ base.Events.AddHandler(m_CommandContextExecutingKey, value); }
			remove { base.Events.RemoveHandler(m_CommandContextExecutingKey, value); }
		}
		/// <summary>
		/// Notifies that a command, sharing the specified context has been executed.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Notifies that a command, sharing the specified context has been executed.")]
		public event CommandContextEventHandler CommandContextExecuted
		{
			add	{ base.Events.AddHandler(m_CommandContextExecutedKey, value); }
			remove { base.Events.RemoveHandler(m_CommandContextExecutedKey, value); }
		}
		/// <summary>
		/// Notifies that a command has been clicked.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Notifies that a command has been clicked.")]
		public event CommandEventHandler CommandClicked
		{
			add	{ base.Events.AddHandler(m_CommandClickedKey, value);	}
			remove { base.Events.RemoveHandler(m_CommandClickedKey, value); }
		}
		/// <summary>
		/// Notifies that a command is about to show its context menu.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Notifies that a command is about to show its context menu.")]
		public event CommandEventHandler CommandPopup
		{
			add	{base.Events.AddHandler(m_CommandPopupKey, value); }
			remove { base.Events.RemoveHandler(m_CommandPopupKey, value); }
		}
		/// <summary>
		/// Fired just before the command is painted. Use this event if you want to dynamically
		/// update the command's state.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Fired just before the command is painted. Use this event if you want to dynamically update the command's state.")]
		public event QueryCommandUIStateEventHandler QueryCommandUIState
		{
			add	{ base.Events.AddHandler(m_QueryCommandUIStateKey, value);}
			remove { base.Events.RemoveHandler(m_QueryCommandUIStateKey, value); }
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Enters customization mode.
		/// </summary>
		public void ShowEditor()
		{
			#region Preconditions

			// m_bCustomizing is static, so only one manager in the process can be in customisation
			// mode at a time, and a second call returns without doing anything.
			if(NCommandBarsManager.m_bCustomizing || this.ParentControl == null || !this.m_bAllowCustomize) 
				return;

			Form parentForm = this.ParentControl.FindForm();

			// Without a parent form the editor has no owner, so this path is only taken in
			// extender-provider mode.
			if(parentForm == null && !m_bExtenderProvider)
				return;

			#endregion

			NCommandBarsManager.m_bCustomizing = true;

			this.m_wndEditorForm = new NCommandBarsEditorForm(this);

			// In extender-provider mode the third editor tab is removed, so the tab order of the
			// editor form must keep that page at index 2.
			if(m_bExtenderProvider) 
				this.m_wndEditorForm.m_EditorTabs.TabPages.RemoveAt(2);
			else
			{
				this.m_wndEditorForm.m_MenuOptionsButton.Visible = m_EditorConfig.m_bShowMenuOptions;
				this.m_wndEditorForm.m_CommandSettingsButton.Visible = m_EditorConfig.m_bShowCommandSettings;
				this.m_wndEditorForm.m_ShowTooltipsCheck.Visible = m_EditorConfig.m_bShowTooltips;
			}
			//allow dropping on the toolbars and leave any active toolbar loop
			foreach(NToolbar tb in this.m_Toolbars)
			{
				tb.AllowDrop = true;
				if(tb.m_bInLoop)
					tb.ExitLoop();
			}
			// The owner is set before Show so the editor stays above its host form.
			this.m_wndEditorForm.Owner = parentForm;
			this.m_wndEditorForm.Show();
			this.m_bCustomize = true;

			// The window-procedure hook is always installed, but the message filter is added only
			// outside extender-provider mode.
			this.m_argMessageFilter.WndProcHook();
			if(!m_bExtenderProvider) this.m_argMessageFilter.AddFilter();
		}
		/// <summary>
		/// Gets a dock.
		/// </summary>
		/// <param name="style">Specifies which dock to be returned</param>
		/// <returns>The dock with the specified style</returns>
		public NToolbarDock GetDock(DockStyle style)
		{
			for(int i = 0; i < this.m_arrToolbarDocks.Count; i++)
			{
				NToolbarDock dock = this.m_arrToolbarDocks[i] as NToolbarDock;
				if(dock.Dock == style)
					return dock;
			}
			return null;
		}
		public ArrayList GetShortcutProviders()
		{
			ArrayList all = new ArrayList();
			all.AddRange(this.m_Toolbars);
			all.AddRange(this.m_CommandManager.m_arrContexts);
			all.AddRange(this.m_CommandManager.GetAllCommands());
			return all;
		}	

        /// <summary>
        /// Refreshes the floating toolbars and all toolbar docks.
        /// </summary>
        public virtual void Refresh()
		{
            // refresh floating toolbars
            NDockingToolbar toolBar = null;
            int count = m_Toolbars.Count;
            for (int i = 0; i < count; i++)
            {
                toolBar = m_Toolbars[i];

                // Only floating toolbars are refreshed here; docked ones are refreshed through
                // their dock below. A floating toolbar refreshes its parent window when it has
                // one, so the window frame repaints as well.
                if (toolBar.m_bDragging || toolBar.m_DockStyle != DockStyle.None)
                    continue;

                if(toolBar.Parent == null)
                    toolBar.Refresh();
                else
                    toolBar.Parent.Refresh();
            }

            // refresh tool dock panels
            count = m_arrToolbarDocks.Count;
            for (int i = 0; i < count; i++)
            {
                NToolbarDock dock = (NToolbarDock)m_arrToolbarDocks[i];
                dock.Refresh();
            }
		}
        /// <summary>
        /// Refreshes all visible toolbars via <see cref="NDockingToolbar.SmartRefresh"/>.
        /// </summary>
        public virtual void SmartRefresh()
		{
			//refresh all the visible toolbars
			int count = m_Toolbars.Count;
            NDockingToolbar toolBar = null;
			for(int i = 0; i < count; i++ )
			{
                toolBar = m_Toolbars[i];
				if(toolBar.Visible && !toolBar.m_bDragging)
				{
					toolBar.SmartRefresh();
				}
			}
		}
        /// <summary>
        /// Resets the state to its initial state.
        /// </summary>
        public virtual void Reset()
		{
			this.Clear();			
		}
        /// <summary>
        /// Clears the manager, removing the toolbars, image lists, contexts and ranges.
        /// </summary>
        public virtual void Clear()
		{
			this.m_Toolbars.Clear();
			if(this.m_arrImageLists != null)
				this.m_arrImageLists.Clear();
			this.m_CommandManager.m_arrContexts.Clear();
			this.m_CommandManager.m_arrRanges.Clear();
		}
        /// <summary>
        /// Layouts all docks in the framework.
        /// </summary>
        public virtual void LayoutDocks()
		{
			if (this.m_ParentControl == null) 
				return;

			if(NUIManager.m_bSuspendHostLayout)
			{
				NControlHelper.BeginUpdate(this.m_ParentControl);
			}

			int count = this.m_arrToolbarDocks.Count;
			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				dock.UpdateRows(false);
			}

			if(NUIManager.m_bSuspendHostLayout)
			{
				NControlHelper.EndUpdate(this.m_ParentControl, true);
			}
		}

        /// <summary>
        /// Call this method before adding multiple toolbars to the collection of the manager.
        /// Useful in cases when reading toolbars configuration from an XmlReader for example.
		/// <remarks>
		/// Calling BeginUpdate once and then calling EndUpdate after all is done should be
		/// a more efficient approach instead of calling NCommandBarsManager.Refresh after every manipulation.
		/// </remarks>
        /// </summary>
		public virtual void BeginUpdate()
		{
            // suspend docking toolbars
            int count = this.m_arrToolbarDocks.Count;
			for(int i = 0; i < count; i++)
			{
                NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				NControlHelper.BeginUpdate(dock);
			}

            // suspend floating toolbars
            count = this.m_Toolbars.Count;
            for (int i = 0; i < count; i++)
            {
                NDockingToolbar toolbar = this.m_Toolbars[i];
                // Floating toolbars are suspended through their parent window. EndUpdate checks
                // the same dock-style test, so the two calls stay paired as long as no toolbar
                // changes dock state in between.
                if (toolbar.m_DockStyle == DockStyle.None)
                    NControlHelper.BeginUpdate(toolbar.Parent);                    
            }
		}
        /// <summary>
        /// Resumes a call to BeginUpdate.
        /// </summary>
		public virtual void EndUpdate(bool refresh)
		{
            // resume docking toolbars
            int count = this.m_arrToolbarDocks.Count;
			for(int i = 0; i < count; i++)
			{
                NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				NControlHelper.EndUpdate(dock, false);
			}

            // resume floating toolbars
            count = this.m_Toolbars.Count;
            for (int i = 0; i < count; i++)
            {
                NDockingToolbar toolbar = this.m_Toolbars[i];
                if (toolbar.m_DockStyle == DockStyle.None)
                    NControlHelper.EndUpdate(toolbar.Parent, false);
            }


			if(refresh)
			{
				this.Refresh();
			}		
		}

		/// <summary>
		/// Temporarily suspends the layout logic for the framework.
		/// </summary>
		/// <seealso cref="ResumeDocksLayout"/>
		public virtual void SuspendDocksLayout()
		{
			int count = this.m_arrToolbarDocks.Count;
			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				// This is a nesting counter, so every call must be matched by exactly one
				// ResumeDocksLayout; it is not clamped at zero.
				dock.SuspendLevel ++;
			}			
		}
		/// <summary>
		/// Resumes the layout logic for the framework.
		/// </summary>
		/// <seealso cref="SuspendDocksLayout"/>
		public virtual void ResumeDocksLayout(bool performLayout)
		{
			int count = this.m_arrToolbarDocks.Count;
			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				dock.SuspendLevel --;
				// Toolbars are reassigned to rows on every resume, even when performLayout is
				// false.
				dock.SyncRows();
				if(performLayout)
					dock.UpdateRows(false);
			}
		}

		/// <summary>
		/// Copies the specified palette to the manager and the managed controls.
		/// </summary>
		public void ApplyPalette(NPalette palette)
		{
			if(palette == null)
				return;

			this.m_CommandManager.ResetCommandStates();

			// Events are suspended during the copy so that OnPaletteChanged does not reapply the
			// palette to every dock halfway through it.
			this.m_Palette.SuspendEvents = true;
			this.Palette.Copy(palette);
			this.m_Palette.SuspendEvents = false;

			// When a parent control is set, the docks and floating toolbars are updated from the
			// manager's own palette.
			if(this.m_ParentControl != null)
			{
				this.ApplyPaletteInternal();
				return;
			}

			for(int i = 0; i < this.m_arrToolbarDocks.Count; i++)
			{
				NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				dock.Palette.SuspendEvents = true;
				dock.ApplyPalette(palette);
				dock.Palette.SuspendEvents = false;
			}

			for(int i = 0; i < this.m_Toolbars.Count; i++)
			{
				NDockingToolbar tb = this.m_Toolbars[i];
				if(tb.m_DockStyle == DockStyle.None)
					tb.ApplyPalette(this.Palette);
			}
		}

		#endregion

		#region Protected Methods

        protected override void Dispose( bool disposing )
		{
			this.m_bDisposed = true;
			if(disposing)
			{
				// NUIManager.m_bSkipDisposeCleanup skips unregistering and skips disposing toolbars and docks;
				// the keyboard listener is always removed.
				if(!NUIManager.m_bSkipDisposeCleanup)
					NUIManager.UnregisterComponent(this);

				NKeyboardManager.Instance.RemoveListener(this);

				if (this.m_bCustomize)
					this.m_wndEditorForm.Close();

				//image lists
				if(this.m_arrImageLists != null)
					this.m_arrImageLists.Clear();

				//free the toolbars and the docks
				if(!NUIManager.m_bSkipDisposeCleanup)
				{
					this.m_Toolbars.Dispose();
					this.DisposeDocks();
				}

				//command manager
				this.m_CommandManager.m_arrRanges.Clear();
				this.m_CommandManager.m_arrContexts.Dispose();
			}

			base.Dispose( disposing );
		}
		internal void DisposeDocks()
		{
			// When the host is already being disposed, it removes and disposes its child controls
			// itself, so the docks are left alone.
			if(this.m_ParentControl != null && this.m_ParentControl.Disposing)
				return;

			//dispose all the docks
			int count = this.m_arrToolbarDocks.Count;
			for(int i = 0; i < count; i++)
			{
				NToolbarDock dock = (NToolbarDock)this.m_arrToolbarDocks[i];
				if(m_ParentControl != null)
					this.m_ParentControl.Controls.Remove(dock);
				dock.Dispose();
			}

			this.m_arrToolbarDocks.Clear();
		}

		protected internal virtual void OnQueryCommandUIState(ref NCommandUIState state)
		{
			QueryCommandUIStateEventHandler handler = base.Events[m_QueryCommandUIStateKey] as QueryCommandUIStateEventHandler;

			if(handler == null)
				return;
			
			QueryCommandUIStateEventArgs e = new QueryCommandUIStateEventArgs(state.Command, state);
			handler(this, e);
			// Handlers change e.UIState; copying it back into the by-reference state is what lets
			// them alter how the command is painted.
			state.Copy(e.UIState);
		}
		protected internal virtual bool OnCommandContextExecuting(CommandContextCancelEventArgs e)
		{
			CommandContextCancelEventHandler handler = base.Events[m_CommandContextExecutingKey] as CommandContextCancelEventHandler;
			
			if(handler != null)
			{
				handler(this, e);
				// Execution proceeds unless a handler sets Cancel. With no handlers attached,
				// execution always proceeds.
				return !e.Cancel;
			}
			return true;
		}
		protected internal virtual bool OnCommandContextExecuted(CommandContextEventArgs e)
		{
			CommandContextEventHandler handler = base.Events[m_CommandContextExecutedKey] as CommandContextEventHandler;
		
			if(handler != null)
			{
				handler( this, e );
				return true;
			}
			return false;
		}
		protected internal virtual bool OnCommandClicked(CommandEventArgs e)
		{
			CommandEventHandler handler = base.Events[m_CommandClickedKey] as  CommandEventHandler;
		
			if ( handler != null )
			{
				handler( this, e );
				return true;
			}
			return false;
		}
		protected internal virtual void OnCommandPopup(CommandEventArgs e)
		{
			CommandEventHandler handler = base.Events[m_CommandPopupKey] as  CommandEventHandler;

			if ( handler != null )
			{
				handler( this, e );
			}
		}
		protected internal virtual bool OnShortcut(KeyEventArgs e)
		{ 
			if(this.m_Shortcut == null || this.m_bCustomize) 
                return false;

			if(this.m_Shortcut.KeyCode != e.KeyCode || this.m_Shortcut.Modifiers != e.Modifiers) 
                return false;

			this.ShowEditor(); 
			return true;
		}
		protected internal virtual void RealizeFloatingToolbars()
		{
			//Get the point to mount the toolbars
			Point pt = Point.Empty;
			//realize all the toolbars in the dockable area
			NDockingToolbar tb;
			int count = this.m_Toolbars.Count;
			for(int i = 0; i < count; i++)
			{
				tb = this.m_Toolbars[i];
				if(tb.m_DockStyle == DockStyle.None)
				{
					// Each floating toolbar is placed relative to the previous mount point, so
					// successive toolbars shift down and right. The dock style is set to Top
					// before MakeFloating, just as MakeFloating(tb, pt) below does.
					pt = this.GetPointInDock(pt);
					tb.m_DockStyle = DockStyle.Top; 
					tb.MakeFloating(pt, false);
					// Assigning Visible to itself reapplies the visibility after the toolbar has
					// moved to its floating window.
					tb.Visible = tb.Visible;
				}
			}
		}
		protected internal virtual void OnLoad()
		{
			// Layout and floating are realised only on the first load, so later load events do not
			// lay out the toolbars again.
			if(this.m_bLoadOnce) return;

			this.m_bLoadOnce = true;

			//establish the rowset
			this.LayoutRows();

			//realize all the floating toolbars
			this.RealizeFloatingToolbars();
		}

		#endregion

		#region Internal Methods

		internal NToolbarDock GetDockByPoint()
		{
			NToolbarDock dock = null;
			for(int i = 0; i < this.m_arrToolbarDocks.Count; i++)
			{
				dock = this.m_arrToolbarDocks[i] as NToolbarDock;
				if(dock.Visible)
				{
					Rectangle bounds = dock.Parent.RectangleToScreen(dock.Bounds);
					// The dock bounds are widened by its own margin, so a drag near an empty or
					// thin dock still hits it.
					bounds.Inflate(dock.m_HotAreaInflate, dock.m_HotAreaInflate);
					if(bounds.Contains(Control.MousePosition))
						return dock;
				}
			}

			return null;
		}
		/// <summary>
		/// Called internally to show/hide a toolbar dock.
		/// </summary>
		/// <param name="style">The dock to show</param>
		/// <param name="bVisible">True to show the dock, false to hide it</param>
		internal void ShowDock(DockStyle style, bool bVisible)
		{
			if(this.m_ParentControl == null) return;

			// GetDock returns null for a style that has no dock, and this method does not check
			// for it.
			NToolbarDock dock = this.GetDock(style);

			//need to float docked toolbars
			if(!bVisible)
			{
				int count = dock.Controls.Count;
				// The loop runs backwards because MakeFloating removes each toolbar from
				// dock.Controls.
				for(int i = count - 1; i >= 0; i--)
				{
					NDockingToolbar tb = dock.Controls[i] as NDockingToolbar;
					Point pt = dock.PointToScreen(tb.Location);
					tb.MakeFloating(pt, false);
				}				
			}

			dock.UpdateRows(false);
			dock.Visible =  bVisible;	
		}
		/// <summary>
		/// Called internally to get a point in the dock area
		/// </summary>
		/// <param name="pt">A point to get the dock point from.</param>
		/// <returns>A point to mount the toolbar.</returns>
		internal Point GetPointInDock(Point pt)
		{
			if(this.ParentControl == null) return Point.Empty;

			Control parent = this.ParentControl.Parent;
			if (parent == null) 
				return this.ParentControl.Location;

			Rectangle parentControlRect = parent.RectangleToScreen(this.ParentControl.Bounds);
			// An empty point means "start from the host's screen position". Either way, the mount
			// point is moved 10 pixels past the left and top docks; with a 24-pixel left dock and
			// a 26-pixel top dock, X rises by 34 and Y by 36.
			Point ptMount = pt != Point.Empty ? pt : parentControlRect.Location;
			ptMount.X   += this.GetDock(DockStyle.Left).Width + 10;
			ptMount.Y   += this.GetDock(DockStyle.Top).Height + 10;
			return ptMount;
		}
		
		internal void MakeFloating(NDockingToolbar tb, Point pt)
		{
			tb.m_DockStyle = DockStyle.Top;
			Point ptMount = GetPointInDock(pt);
			tb.MakeFloating(ptMount, false);
			tb.Visible = tb.Visible;
		}

		internal void InitDefault()
		{
			//check licensing
            LicenseManager.IsValid(this.GetType());
			//Initialize the arrays
			this.m_arrImageLists		= new NImageListCollection();
			this.m_arrToolbarDocks		= new ArrayList();
			this.m_Toolbars				= new NDockingToolbarCollection(this);
			//default editor config
			this.m_EditorConfig         = new NCommandBarsEditorConfig();
			//Initialize the default docks
			this.SetupDocks();
			//default palette
			this.m_Palette = new NUIPalette();
			this.m_Palette.PaletteChanged += new PaletteChangeEventHandler(OnPaletteChanged);
			//default shortcut
			this.m_Shortcut             = new NShortcut(Keys.E, Keys.Control | Keys.Shift);
			//component manager
			this.m_CommandManager		= new NCommandManager(this);
			this.m_argMessageFilter     = new NCustomizeMessageFilter(this);
			this.m_bMnemonicRouted = false;
			this.m_bAllowCustomize = true;
			this.m_nMnemonicInCount = 0;
			NUIManager.RegisterComponent(this);

			NKeyboardManager.Instance.AddListener(this);
		}

		internal bool IsLicensed
		{
			get
			{
				return this.DesignMode;
			}
		}

		internal object GetServiceInternal(Type type)
		{
			return GetService(type);
		}
		internal void SetupDocks()
		{
			//left
			NToolbarDock dock = new NToolbarDock(this);
			this.m_arrToolbarDocks.Add(dock);
			dock.Dock = DockStyle.Left;
			dock.m_Renderer.m_Palette.Copy(m_Palette);
			//Right
			dock = new NToolbarDock(this);
			this.m_arrToolbarDocks.Add(dock);
			dock.Dock = DockStyle.Right;
			dock.m_Renderer.m_Palette.Copy(m_Palette);
			//Top
			dock = new NToolbarDock(this);
			this.m_arrToolbarDocks.Add(dock);
			dock.Dock = DockStyle.Top;
			dock.m_Renderer.m_Palette.Copy(m_Palette);
			//Bottom
			dock = new NToolbarDock(this);
			this.m_arrToolbarDocks.Add(dock);
			dock.Dock = DockStyle.Bottom;
			dock.m_Renderer.m_Palette.Copy(m_Palette);
			//set parent on a next load event
			m_bLoadDocksOnce = true;
		}
		internal void SetParent()
		{
			//update
			if(this.m_ParentControl != null && NUIManager.m_bSuspendHostLayout)
				NControlHelper.BeginUpdate(this.m_ParentControl);

			//always reassign parent
			foreach(NToolbarDock dock in this.m_arrToolbarDocks)
			{
				dock.Parent = this.m_ParentControl;
				//update the rowset
				dock.UpdateRows(false);				
			}

			// Toolbars are rebound after the docks are reparented, so the docks already belong to
			// the new host.
			this.m_Toolbars.BindToolbars(false);

			//update
			if(this.m_ParentControl != null && NUIManager.m_bSuspendHostLayout)
				NControlHelper.EndUpdate(this.m_ParentControl, true);
		}
		
		internal void SubscribeDisposed()
		{
			if(!this.DesignMode && this.m_ParentControl != null)
				this.m_ParentControl.Disposed += new EventHandler(this.OnHostDisposed);
		}
		internal void UnsubscribeDisposed()
		{
			if(!this.DesignMode && this.m_ParentControl != null)
				this.m_ParentControl.Disposed -= new EventHandler(this.OnHostDisposed);			
		}

		internal void OnMouseDownOnCommand(NCommand comm)
		{
			bool designMode = this.DesignMode;

			//hide focus
			if(this.m_MouseDownCommand != null && this.m_MouseDownCommand != comm)
			{
				this.HideFocus();
				// Dropped-down menus are closed only when the newly pressed command is on a
				// toolbar.
				if(comm.m_Parent is NToolbar) this.HideDroppedItems(true);
			}
			m_MouseDownCommand = comm;

			if (!this.m_bCustomize || designMode) 
                return;

			if(this.m_wndEditorForm == null) 
                return;

			this.m_wndEditorForm.m_PropertyPage.EditObject(comm);
		}
		internal void HideDroppedItems(bool bFocus)
		{
			int count = this.m_Toolbars.Count;
			for(int i = 0 ; i < count; i ++)
			{
				NToolbar tb = this.m_Toolbars[i];

				// The loop stops at the first toolbar whose command-state collection is null, so
				// toolbars after it are not cleared.
				if(tb.m_Commands == null) return;

				NCommand comm = tb.m_Commands[CommandState.DroppedDown];

				if(comm != null)
					tb.ClearDropped(comm);
			}
			if(bFocus)
				HideFocus();
		}
		internal void HideFocus()
		{
			if(this.m_MouseDownCommand == null)
				return;

            m_MouseDownCommand.l1l1I11I11 = false;
			if(this.m_wndEditorForm != null && !m_bExtenderProvider)
				this.m_wndEditorForm.m_PropertyPage.EditObject(null);
			NCommandParent parent = this.m_MouseDownCommand.m_Parent;

			if(parent == null)
				return;

			parent.Invalidate(this.m_MouseDownCommand.m_State.m_Bounds, true);
			// The focused command is cleared only after a parent was found; if the parent is null,
			// m_MouseDownCommand stays set.
			this.m_MouseDownCommand = null;

		}
		
		/// <summary>
		/// Rebinds the docks to the manager's palette.
		/// </summary>
		internal void RebindPalette()
		{
			//rebind to the palette of all the docks
			foreach(NToolbarDock dock in this.m_arrToolbarDocks)
			{
				dock.m_Renderer.m_Palette.SuspendEvents = true;
				dock.m_Renderer.m_Palette.Copy(this.m_Palette);
				dock.m_Renderer.m_Palette.SuspendEvents = false;
				dock.Invalidate(true);
				NUIManager.UpdateChildControls(dock, m_Palette);
			}
		}
		/// <summary>
		/// Copies the palette to all docks and floating toolbars.
		/// </summary>
		internal void ApplyPaletteInternal()
		{
			//clear the command state arrays
			this.m_CommandManager.ResetCommandStates();

			//Set up the colors for all the docks
			foreach(NToolbarDock dock in this.m_arrToolbarDocks)
			{
				dock.ApplyPalette(this.m_Palette);
			}

			//set up the colors for the floating toolbars
			NDockingToolbar tb;

			for(int i = 0; i < this.m_Toolbars.Count; i++)
			{
				tb = this.m_Toolbars[i];

				if(tb.m_DockStyle == DockStyle.None)
				{
					tb.ApplyPalette(this.m_Palette);
				}
			}
		}
		internal void AssignToolbarsToRows()
		{
			foreach(NToolbarDock dock in this.m_arrToolbarDocks)
			{
				dock.SyncRows();
			}
		}
		internal void RemoveFromManager(NDockingToolbar tb)
		{
			// Toolbars call this back while the manager or the collection is being disposed;
			// removing them then would change the collection mid-dispose.
			if(this.m_bDisposed || this.m_Toolbars.m_bDisposed)
				return;
			if(this.m_Toolbars.Contains(tb))
				this.m_Toolbars.Remove(tb);
		}

		internal void LayoutRows()
		{
            int nCount = m_Toolbars.Count;

            SuspendDocksLayout();

			//Assign the toolbars to the right dock with the stored position
            for (int i = 0; i < nCount; i++)
            {
                NDockingToolbar toolBar = m_Toolbars[i];
				// A row index of -1 means no stored row, so the toolbar keeps its current row.
				if(toolBar.m_DockStyle != DockStyle.None &&
                    toolBar.m_iPrefferedRowIndex != -1)
				{
					toolBar.RowIndex = toolBar.m_iPrefferedRowIndex;
				}
			}

            ResumeDocksLayout(true);
		}

		internal void RealizeDockStyles()
		{
			int nCount = m_Toolbars.Count;

            SuspendDocksLayout();

			//realize the dock style of all docked toolbars
            for (int i = 0; i < nCount; i++)
            {
                NDockingToolbar toolBar = m_Toolbars[i];
                if (toolBar.m_DockStyle != DockStyle.None)
                {
                    toolBar.MoveToDock(toolBar.m_DockStyle);
                }
			}

            ResumeDocksLayout(true);
		}
		internal void OnComponentChanged()
		{
			System.ComponentModel.Design.IComponentChangeService changed = (System.ComponentModel.Design.IComponentChangeService)GetService(typeof(System.ComponentModel.Design.IComponentChangeService));
			if(changed == null) return;

			changed.OnComponentChanged(this, null, null, null);
		}
		private void OnPaletteChanged(NPalette Palette, PaletteChangeEventArgs e)
		{
			this.ApplyPaletteInternal();
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the ImageList to apply to all abjects managed by the manager.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Gets or sets the ImageList to apply to all abjects managed by the manager.")]
		[TypeConverter(typeof(ReferenceConverter))]		
		[DefaultValue(null)]	
		public ImageList ImageList
		{
			get
			{
				return this.m_imageList;
			}
			set
			{
				m_imageList = value;

				foreach(NCommandContext context in this.m_CommandManager.m_arrContexts)
				{
					if(!context.m_Properties.m_bCommandImageListShouldBeSerialized)
						context.m_Properties.m_CommandImageList = value;
				}
			}
		}			
		/// <summary>
		/// Gets or sets the NPalette to be used for the entire framework.
		/// </summary>
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets the NPalette to be used for the entire framework.")]		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NPalette Palette
		{
			get
			{
				return m_Palette;
			}
			set
			{
				if ( value == null )
				{
					throw( new ArgumentException( "You may not assign null as a Palette!") );
				}
				// The new palette inherits the current inheritance mode, so a palette assigned
				// later keeps the setting chosen earlier.
				value.PaletteInheritance = m_Palette.PaletteInheritance;
				m_Palette = value;
				this.Refresh();
			}
		}
		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette change.
		/// </summary>
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return this.Palette.PaletteInheritance;
			}
			set
			{
				this.Palette.PaletteInheritance = value;
			}
		}
		/// <summary>
		/// Gets or sets the keyboard shortcut combination used to trigger the "Customize" editor.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Gets or sets the keyboard shortcut combination used to trigger the \"Customize\" editor.")]
		public NShortcut Shortcut
		{
			get
			{
				return this.m_Shortcut;
			}
			set
			{
				m_Shortcut = value;
			}
		}

		#region Serialization

		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return this.m_Palette.ShouldSerialize();
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeShortcut()
		{
			return (this.m_Shortcut.KeyCode != Keys.E 
				|| this.m_Shortcut.Modifiers != (Keys.Control | Keys.Shift));
		}

		#endregion

		[Browsable(false)]
		public string Description
		{
			get { return "NCommandBars Manager"; }
		}		
		public virtual NSerializationData GetSerializationData()
		{
			NCommandBarsManagerData data = new NCommandBarsManagerData();
			data.Manager = this;
			return data;
		}

		#region INKeyboardListener Members

		/// <summary>
		/// Prevents key messages from child to reach the parent control and lets the NCommandBarsManager to
		/// handle shortcuts and accelerators  (shortcut and mnemonics).
		/// </summary>
		public bool OnKeyPreview(KeyEventArgs e, ref Message m)
		{
			if(this.m_bCustomize)
				return false;

			// Capture active
			if(NUser32.GetCapture() != IntPtr.Zero)
				return false;

			#region NRequire the m_ParentControl to be in the path of calling ...

			if(this.m_ParentControl == null)
				return false;

		
			Control target = NControlHelper.GetActiveControl();
			if(target == null)
				return false;

			// Keys are handled only while the active control is the host or one of its ancestors.
			if(target != this.m_ParentControl && !target.Contains(this.m_ParentControl))
				return false;

			#endregion

			//
			// Notify
			//
			KeyEventHandler handler = base.Events[m_NEventPreviewKey] as KeyEventHandler;
			// A PreviewKey handler that sets Handled consumes the key before any shortcut or
			// mnemonic is processed.
			if(handler != null)
			{
				handler(this, e);
				if(e.Handled)
					return true;
			}


			// Key pressed
			int nWParam = ((IntPtr)m.WParam).ToInt32();

			NMenuBar mainMenu = m_Toolbars.GetMenu();

            // Only four raw messages are handled; every other message falls through to the default
            // branch and is left to normal processing. The return value means "consumed": true
            // stops the key from reaching the focused control.
            switch (m.Msg)
            {
                // Resetting the mnemonic flag on any plain key press cancels a pending Alt-tap
                // activation of the menu bar, so Alt followed by another key never opens the menu
                // on release.
                case WM_KEYDOWN:
                    {
                        m_bMnemonicRouted = false;

                        // Unmodified keys are never treated as shortcuts here, so ordinary typing
                        // always reaches the focused control. Modified keys try the customise
                        // shortcut, then toolbar commands, then context commands, and the first
                        // match wins.
                        if (Control.ModifierKeys == Keys.None)
                            return false;

                        if (this.OnShortcut(e))
                            return true;

                        // search in toolbars
                        if (this.m_Toolbars.ProcessShortcut(e))
                            return true;
                        // search in the command manager
                        if (this.m_CommandManager.ProcessShortcut(e))
                            return true;
                        return false;
                    }
                // WM_SYSCHAR carries the character typed with Alt held. Menu mnemonics are tried
                // before shortcuts, so a mnemonic hides any shortcut bound to the same Alt+key
                // combination.
                case WM_SYSCHAR:
                    {
                        m_bMnemonicRouted = false;

                        // mnemonic; char
                        bool bResult = this.m_Toolbars.ProcessMnemonic((char)nWParam);
                        if (bResult)
                            return true;

                        // and the shortcuts
                        e = new KeyEventArgs((Keys)(((IntPtr)m.WParam).ToInt32() | (int)Control.ModifierKeys));

                        if (this.OnShortcut(e))
                            return true;

                        // search in toolbars
                        if (this.m_Toolbars.ProcessShortcut(e))
                            return true;

                        // search in the command manager
                        if (this.m_CommandManager.ProcessShortcut(e))
                            return true;
                        return false;
                    }
                // WM_SYSKEYDOWN arms the Alt-tap menu activation. It always returns false, so the
                // key still reaches default processing, and the decision to open the menu is made
                // on WM_SYSKEYUP.
                case WM_SYSKEYDOWN:
                    {
                        // Ignore if there is no menubar
                        if (mainMenu == null || !mainMenu.Visible)
                            return false;

                        // Some command is in a state
                        if (mainMenu.m_bInLoop)
                        {
                            // If the menu bar is already in its loop, a second Alt closes it
                            // instead of reopening it.
                            mainMenu.ExitLoop();
                            m_bMnemonicRouted = false;
                            return false;
                        }

                        // Alt receiving/losing focus!
                        if (((IntPtr)m.WParam).ToInt32() != (int)Keys.Menu)
                            m_nMnemonicInCount++;

                        // Going to focus receiving, pressed many times
                        if (m_nMnemonicInCount > 1)
                        {
                            m_bMnemonicRouted = false;
                            return false;
                        }

                        m_bMnemonicRouted = true;

                        return false;
                    }
                case WM_SYSKEYUP:
                    {
                        // Main menu
                        bool bRun = m_bMnemonicRouted && (e.Modifiers & Keys.Alt) == 0;

                        // Focus receiving/losing
                        m_nMnemonicInCount = 0;
                        m_bMnemonicRouted = false;

                        // Give up if no menu
                        if (mainMenu == null || mainMenu.m_Commands.Count == 0 || !mainMenu.Visible)
                            return false;

                        // A system key-up that does not open the menu is still consumed while a
                        // visible menu with commands exists. Returning false instead would let
                        // default processing act on the release.
                        if (!bRun)
                            return true;

                        // Get the expecting popup menu
                        m_bMnemonicRouted = false;
                        // Entering the loop with the first default command selected gives keyboard
                        // focus to the menu bar. If that list is empty, the loop is never entered.
                        ArrayList popup = mainMenu.Commands.GetCommands(CommandMeaning.Default, false);
                        if (popup.Count == 0)
                            return true;

                        // Set up the first focus
                        mainMenu.KeyboardTool.SelectCommand(popup[0] as NCommand);

                        mainMenu.EnterLoop();

                        return true;
                    }

                default:
                    return false;
            }
		}

		/// <summary>
		/// Fired before the default processing of keyboard events occurs.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Fired before the default processing of keyboard events occurs.")]
		public event KeyEventHandler PreviewKey
		{
			add	{ base.Events.AddHandler(m_NEventPreviewKey, value); }
			remove { base.Events.RemoveHandler(m_NEventPreviewKey, value); }
		}
		#endregion

		/// <summary>
		/// Gets a reference to the NCommandManager instance that keeps track of command contexts and ranges.
		/// </summary>
		[Browsable(false)]
		public NCommandManager CommandManager
		{
			get
			{
				return this.m_CommandManager;
			}
		}

		/// <summary>
		/// Gets or sets a reference to a NCommandBarsEditorConfig object that keeps track of the
		/// customize editor's configuration.
		/// </summary>
		/// <remarks>
		/// Assigning null is ignored.
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public NCommandBarsEditorConfig EditorConfig
		{
			get {return m_EditorConfig;}
			set
			{
				if(value == null)
					return;
				m_EditorConfig = value;
			}
		}

		/// <summary>
		/// Gets the toolbar collection for the framework.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Gets the toolbar collection for the framework.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(false)]
		public virtual NDockingToolbarCollection Toolbars
		{
			get
			{
				return this.m_Toolbars; 
			}	
		}
		/// <summary>
		/// Gets or sets the control the docking framework will be on.
		/// </summary>
		[Category("Nevron.CommandBarsManager")]
		[Description("Gets or sets the control the docking framework will be on.")]		
		[TypeConverter(typeof(ReferenceConverter))]
		[DefaultValue(null)]
		public ScrollableControl ParentControl
		{
			get { return m_ParentControl; }
			set
			{
				if(value == this.m_ParentControl) 
					return;

				this.UnsubscribeDisposed();
				m_ParentControl = value;
				this.SubscribeDisposed();
				this.SetParent();
			}
		}
		/// <summary>
		/// Gets the collection of command contexts for the framework.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Gets the collection of command contexts for the framework.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual NCommandContextCollection Contexts
		{
			get
			{
				return this.m_CommandManager.m_arrContexts;
			}	
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeContexts()
		{
			return this.m_CommandManager.m_arrContexts.Count > 0;
		}
		/// <summary>
		/// Gets the collection of command context ranges for the framework.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Gets the collection of command context ranges for the framework.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual NRangeCollection Ranges
		{
			get
			{
				return this.m_CommandManager.m_arrRanges;
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeRanges()
		{
			return this.m_CommandManager.m_arrRanges.Count > 0;
		}

		/// <summary>
		/// Gets or sets a value whether the Manager can enter "Customizing" mode.
		/// </summary>
		[Category("Nevron.CommandBarsManager"), Description("Gets or sets a value whether the Manager can enter \"Customizing\" mode.")]
		[DefaultValue(true)]
		public bool AllowCustomize
		{
			get
			{return this.m_bAllowCustomize;}
			set
			{this.m_bAllowCustomize = value;}
		}

		/// <summary>
		/// Gets a value whether the framework runs in "Customizing" mode.
		/// </summary>
		[Browsable(false)]
		public static bool Customizing
		{
			get
			{return NCommandBarsManager.m_bCustomizing;}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NImageListCollection ImageLists
		{
			get
			{
				return m_arrImageLists;
			}
		}

		#endregion

		#region NEvent Handlers

		private void OnHostDisposed(object sender, System.EventArgs e)
		{
			// Docks are rebuilt only once the host is gone and the manager itself is still alive,
			// so the manager can later be attached to a new host.
			if(!this.m_bLoadDocksOnce || this.m_bDisposed)
				return;

			this.m_arrToolbarDocks.Clear();
            this.SetupDocks();
		}

		#endregion

		#region Fields

        [NonSerialized]
		internal ArrayList m_arrToolbarDocks;

        [NonSerialized]
		internal NDockingToolbarCollection m_Toolbars;
		
        [NonSerialized]
		internal NCommandManager m_CommandManager;

        [NonSerialized]
		internal ImageList m_imageList;
        [NonSerialized]
        internal NImageListCollection m_arrImageLists;

        internal NCommandBarsEditorConfig m_EditorConfig;

		internal NShortcut m_Shortcut;
		internal NPalette m_Palette;

		internal int  m_nMnemonicInCount;
		internal bool m_bMnemonicRouted;

        [NonSerialized]
		internal bool m_bLoadOnce;
		internal bool m_bAllowCustomize;

        [NonSerialized]
		internal bool m_bCustomize;
        [NonSerialized]
		internal bool m_bLoadDocksOnce;
        [NonSerialized]
		internal bool m_bExtenderProvider;
        [NonSerialized]
		internal bool m_bDisposed;

		// Underlying container
        [NonSerialized]
        internal ScrollableControl m_ParentControl;

		//manager for clicks and messages
        [NonSerialized]
		internal NCustomizeMessageFilter m_argMessageFilter;
        [NonSerialized]
		internal NCommandBarsEditorForm m_wndEditorForm;


		//the command the mouse is down on
        [NonSerialized]
        internal NCommand m_MouseDownCommand;

		private static readonly Object m_CommandContextExecutingKey = new Object(); 
		private static readonly Object m_CommandContextExecutedKey  = new Object(); 
		private static readonly Object m_CommandClickedKey			= new Object(); 
		private static readonly Object m_CommandPopupKey			= new Object(); 
		private static readonly Object m_QueryCommandUIStateKey		= new Object(); 

		private static readonly Object m_NEventPreviewKey			= new Object(); 

		/// <summary>
		/// This flag is shared across instances and is set in ShowEditor.
		/// </summary>
		internal static bool m_bCustomizing;

		private const int WM_KEYDOWN	= 0x0100;
		private const int WM_SYSKEYDOWN	= 0x0104;
		private const int WM_SYSKEYUP	= 0x0105;
		private const int WM_SYSCHAR	= 0x0106;

		#endregion

		#region Second names and switches of the command model
		internal Control m_FormOwner { get { return m_ParentControl; } }
		internal NCommandManager ResultsManager { get { return m_CommandManager; } }
		internal bool IsDesignMode { get { return DesignMode; } }
		/// <summary>
		/// Removes a disposed toolbar from the manager's toolbars.
		/// </summary>
		internal void RemoveDisposedToolbar(NDockingToolbar toolbar)
		{
			if (m_Toolbars != null && !m_Toolbars.m_bDisposed && m_Toolbars.Contains(toolbar))
				m_Toolbars.Remove(toolbar);
		}
		/// <summary>When set, menus are shown without animation.</summary>
		internal static bool m_bFakeAnimation;
		/// <summary>When set, bars offer the pendant "Toolbar Options" command and reopen a dropped-down command after a relayout.</summary>
		internal static bool m_bPendantsSupport = true;
		/// <summary>When set, a toolbar reopens its dropped-down command after it moved.</summary>
		internal static bool m_bReopenDroppedDown = true;
		/// <summary>Whether the toolbars may float.</summary>
		internal bool m_bAllowFloating = true;
		#endregion
	}
    #endregion
}
