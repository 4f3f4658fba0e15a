using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Drawing.Design;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base class for different types of command parents.
	/// </summary>
	[ToolboxItem(false)]
	public abstract partial class NCommandParent : Control, INImageListProvider, INRendererProvider, INPaletteProvider, INCommandCollection
	{
		#region Constructors and Destructors
		/// <summary>
		/// A constructor taking in the NCommandBarsManager associated with this parent.
		/// </summary>
		/// <param name="manager">NCommandBarsManager</param>
		public NCommandParent(NCommandBarsManager manager) : this()
		{
			m_Manager = manager;
		}
		/// <summary>
		/// Default this parent's constructor.
		/// </summary>
		public NCommandParent()
		{
			LicenseManager.IsValid(GetType());		
			InitDefault();			

			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);

			m_Timer = new Timer();
			m_Timer.Interval = NUIManager.ActiveDefaults.DropDownHoverDelay;
			m_Timer.Tick += new EventHandler(OnTimer);

			m_iState = 0;
		}

		/// <summary>
		/// Static constructor sets the event keys.
		/// </summary>
		static NCommandParent()
		{
			EventCommandClick = new object();
			EventCommandPopup = new object();
		}

		#endregion

        #region Events
		/// <summary>
		/// Occurs when a command has been clicked.
		/// </summary>
		[Category("Nevron.CommandParent")]
		[Description("Fired when a command hosted by this parent is clicked. Typically this event is fired only by a top level parents such as NToolbar and NContextMenu.")]
		public event CommandEventHandler CommandClick
		{
			add
			{
				Events.AddHandler(EventCommandClick, value);
			}
			remove
			{
				Events.RemoveHandler(EventCommandClick, value);
			}
		}

		/// <summary>
		/// Occurs when a command is about to popup.
		/// </summary>
		[Description("Fired when a command hosted by this parent is about to display its drop-down menu. Typically " +
			 "this event is fired only by a top level parents such as NToolbar and NContextMenu.")]
		[Category("Nevron.CommandParent")]
		public event CommandEventHandler CommandPopup
		{
			add
			{
				Events.AddHandler(EventCommandPopup, value);
			}
			remove
			{
				Events.RemoveHandler(EventCommandPopup, value);
			}
		}
		#endregion

		#region Overrides

		#region Overridables
		/// <summary>
		/// Gets all normal commands hosted by this parent and their sub commands.
		/// </summary>
		/// <returns>A list of commands</returns>
		public ArrayList GetCommands()
		{
			return GetCommands(false);
		}

		/// <summary>
		/// Gets the normal commands hosted by this parent and their sub commands.
		/// </summary>
		/// <param name="visibleOnly">Specifies if only the currently visible commands should be returned.</param>
		/// <returns>A list of commands</returns>
		public ArrayList GetCommands(bool visibleOnly)
		{
			if (m_Commands == null)
				return null;

			ArrayList list = new ArrayList();
			NCommand comm;
			int count = m_Commands.Count;
			CommandMeaning mask = CommandMeaning.Default;
			for (int i = 0; i < count; i++)
			{
				comm = m_Commands[i];

				// Only commands whose meaning has a bit in common with Default are listed. Other
				// kinds, such as the logger, are left out.
				if ((comm.m_Meaning & mask) == 0)
					continue;

				// A command without a parent counts as not visible even if it is marked displayed.
				if (visibleOnly && (!comm.m_State.m_bDisplayed || comm.m_Parent == null))
					continue;

				list.Add(comm);

				// With visibleOnly, sub commands are walked only under the command that is dropped
				// down, because other sub menus are not on screen.
				if (comm.m_Commands.Count != 0 && (!visibleOnly || comm.m_State.m_State == CommandState.DroppedDown))
					list.AddRange(GetSubCommands(comm, visibleOnly));
			}
			return list;
		}

		/// <summary>
		/// Applies a style to a command.
		/// </summary>
		/// <param name="comm">NCommand</param>
		public virtual void ApplyStyle(NCommand comm)
		{
			if(comm.m_Properties.m_Style == CommandStyle.Default)
			{
                comm.m_State.m_CommandStyle = m_CommandStyle;
			}
			else
			{
				comm.m_State.m_CommandStyle = comm.m_Properties.m_Style;
			}

			if(comm.m_Properties.m_ImageList == null)
			{
				comm.m_Properties.m_ImageList = m_ImageList;
			}
		}
		/// <summary>
		/// Gets a value indicating if a property value can be changed. This method is called 
        /// when the Palette property is changed.
		/// </summary>
		/// <param name="propName">Property name</param>
		/// <param name="value">new value to be applied to the property</param>
		/// <returns>True if the property value can be changed, False otherwise</returns>
		public virtual bool CanAcceptPropertyChange(string propName, object value)
		{
            return true;
		}

	/// <summary>
	/// This shortcut parser works by an exhaustive search to find matches on the given key strokes
	/// </summary>
	/// <param name="e">The KeyEventArgs passed by the base form object</param>
	/// <returns></returns>
	public virtual bool ProcessShortcut(KeyEventArgs e)
	{
		// no shortcuts are to be handled
		if (m_Commands == null || m_Commands.Count==0) 
			return false; 

			// Look thru each one of our commands  
			NCommand comm;
		int count = m_Commands.Count;
		for (int i = 0; i < count; i++) 
		{
				comm = m_Commands[i];

				// Disabled or hidden top-level commands are skipped together with all of their sub
				// commands. FindCommand itself does not check enabled or visible on the sub
				// commands.
				if (!comm.m_bEffectiveEnabled || !comm.m_Properties.m_bVisible || !comm.m_Properties.m_bEnabled)
					continue;

                // The first match in collection order wins: depth-first, with a parent checked
                // before its children. Duplicate shortcuts after it are never reached.
                if (comm.m_Properties.m_Shortcut.KeyCode == e.KeyCode && comm.m_Properties.m_Shortcut.Modifiers == e.Modifiers) 
				{  
					comm.PerformClick();
					return true;
				}
				else if (comm.m_Commands.Count > 0)
				{
					NCommand result = FindCommand(e, comm);
					if (result != null) 
					{
						result.PerformClick();
						return true;
					}
				}
		}
		return false;
	}
		/// <summary>
		/// Updates the parent and all of its commands only if the parent has been initialized with AllowReset = true.
		/// </summary>
		/// <param name="showConfirm">Specifies if the user will be asked to confirm the reset operation.</param>
		public virtual void Reset (bool showConfirm)
		{
			if (!m_bAllowReset) 
				return;

			if (showConfirm)
			{
				DialogResult res = MessageBox.Show(
					"Are you sure you want to reset the state of the \"" + this.Text + "\" command parent?", 
					"Nevron CommandBars",  
					MessageBoxButtons.YesNoCancel, 
					MessageBoxIcon.Warning);   				

				// continue only if the user sayed yes
				if(res != DialogResult.Yes)  
					return;				
			} 
			
			// check if there is restore information available...if not
			// resort to dynamic command means of resetting
			if (m_DefaultRangeID == -1 || m_Manager == null)
			{
				foreach (NCommand comm in m_Commands)
					comm.SetVisibility(comm.m_Properties.m_bVisible, false);

				UpdateCommands(true, true);
				return;
			} 

			// magic suspends layout
			Suspend = true;
			// at this point dispose all commands...exclude the Logger command
			m_Commands.Remove(m_LoggerCommand);
			int count = m_Commands.Count;
			// Runs backwards because a disposed command may leave the collection, which would
			// shift the indices still to be visited.
			for (int i = count - 1; i >= 0; i--) 
				m_Commands[i].Dispose();

			// now restore all top level commands as commands
			ArrayList list = m_Manager.ResultsManager.GetContextsByRangeID(m_DefaultRangeID, true);
			for (int i = 0; i < list.Count; i++)
			{
				NCommandContext context = list[i] as NCommandContext;
				// Only top-level contexts become direct commands. Nested contexts are expected to
				// come in through their top-level command.
				if (context.IsTopLevel)
				{
					NCommand comm = NCommand.FromContext(context);
					m_Commands.Add(comm);
					ApplyStyle(comm);
				}
			}
			UpdateAfterReset();

			Suspend = false;
			
			UpdateCommands (true, true);

		}
		/// <summary>
		/// Smartly refreshes the command parent. All commands that use the 
		/// NCommand.QueryUIState event will be updated and then invalidated.
		/// </summary>
		public virtual void SmartRefresh()
		{
			if (m_Commands == null)
				return;

			int count = m_Commands.Count;
			NCommand comm;

			Rectangle bounds = Rectangle.Empty;
			int count2 = 0;

			NCommandUIState state = NCommandUIState.Empty;

            const CommandMeaning mask = CommandMeaning.Default;
			for (int i = 0; i < count; i++)
			{
				comm = m_Commands[i];

				if ((comm.m_Meaning & mask) == 0 || !comm.m_State.m_bDisplayed) 
					continue;

                state.Reset();
                // A command copied from another command takes its UI state from the source, so
                // both stay in step.
                state.Command = comm.m_Properties.m_Source is NCommand ? (NCommand)comm.m_Properties.m_Source : comm;
                state.Context = state.Command.Context;

                comm.OnQueryUIState(ref state);

				if (state.Changed)
				{
					// The first changed command sets the region, and each later one widens it by
					// union. One Invalidate and one Update then repaint all changes, for example
					// 0,0,20,20 plus 40,0,20,20 gives 0,0,60,20.
					bounds = count2 == 0 ? comm.m_State.m_Bounds :
						Rectangle.Union(bounds, comm.m_State.m_Bounds);
					count2++;
				}
			}

			// No command reported a change, so nothing is repainted.
			if (count2 == 0) 
				return;

			Invalidate(bounds, true);
			Update();
		}
		/// <summary>
		/// Updates this parent and its commands.
		/// </summary>
		/// <param name="measure">Specifies if the commands should be measured</param>
		/// <param name="refresh">Specifies if the size of the parent should be recalculated after the command has been measured.</param>
		public virtual void UpdateCommands (bool measure, bool refresh)
		{
			// While disposing or suspended, no measure or layout is done; the caller must call
			// UpdateCommands again after the last Suspend = false.
			if (m_bDisposing || m_CheckPendantsContextLevel != 0) 
				return;

			if (measure) 
				MeasureCommands();

            NCommand droppedDown;
			CommandLayout layout = m_CommandLayout;
			// A wrapping layout finds its rows first and sizes the parent from them. The other
			// layouts size the parent first and then arrange within that size.
			if (m_CommandLayout == CommandLayout.HorizontalWrapping)
			{
				// Arrange first since this is a wrapping parent.
				m_Layout.Arrange();
				SetSize();
			}
			else
			{
				SetSize();
				m_Layout.Arrange();
			}
			if (refresh) 
				Invalidate(true);	

            // test if pendants are supported
            if (m_Manager == null || !NCommandBarsManager.m_bPendantsSupport)
                return;

            // get the dropped down command
			droppedDown = m_Commands[CommandState.DroppedDown];
			// test if it's not a pendant
			if(droppedDown == null || droppedDown.m_Meaning == CommandMeaning.Pendant) 
				return;
            // The dropped-down command is cleared and dropped again so its menu reopens at the
            // command's new bounds after layout.
            ClearDropped(droppedDown);
            SetDropped(droppedDown);
        }

		/// <summary>
		/// Test if this parents contains a menu
		/// </summary>
		/// <param name="menu"></param>
		/// <returns></returns>
		public virtual bool ContainsMenu(NMenuWindow menu)
		{
			if (m_Commands.Count == 0) 
				return false;

			NCommand comm = this.m_Commands[CommandState.DroppedDown];
			if (comm == null) 
				return false;

			if (comm.m_Menu == menu) 
				return true;

			// try to find a command that contains the comm
			return comm.m_Menu.Contains(menu);
		}

		/// <summary>
		/// Invalidates a command. The caller is responsible for calling the Update method.
		/// </summary>
        public virtual void InvalidateCommand(NCommand comm)
        {
            if (!m_Commands.Contains(comm))
                return;

            Rectangle rect = comm.m_State.m_Bounds;

            // A command showing a menu caption draws outside its bounds, so the area is grown by 6
            // pixels on each side.
            if (comm.m_Properties.m_bShowMenuCaption)
                rect.Inflate(6, 6);

            Invalidate(rect, true);
        }
		#endregion
		
        #region Virtual Methods

        protected internal virtual void MeasureCommands()
		{			
			if (m_bDisposing) 
				return;

			Graphics g = this.CreateGraphics ();
			m_MaxCommandWidth = 0;
			m_MaxCommandHeight = 0;

			m_Renderer.StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;

            NCommand comm;
			int count = m_Commands.Count;
			MeasureCommandEventArgs e = new MeasureCommandEventArgs(null, g);
			for (int i = 0; i < count; i++)
			{				
				comm = m_Commands[i];
				e.m_Command = comm;
				// A command that measures itself without a handler keeps the command size, not the
				// size of the command measured before it.
				e.m_Size = m_DefaultCommandSize;

				// Commands outside the Default meaning always measure themselves. A normal command
				// is measured by the parent at design time or when it has no user measure handler.
				if ((comm.m_Meaning & CommandMeaning.Default) == 0)
				{
					// only normal commands are measured by the parent
					comm.OnMeasure(e);
				}
				else if (m_bDesignSite)
				{
					MeasureCommand(e);
				}
				else if (comm.m_bUserMeasureHandler)
				{
					comm.OnMeasure(e);
				}
				else
				{
					MeasureCommand(e);
				}

				// check with the command for the measured size
				comm.m_State.m_Bounds.Size = e.m_Size;
				comm.m_State.m_ImageWidth = e.m_ImageWidth;
				comm.m_State.m_TextWidth = e.m_TextWidth;

				m_MaxCommandWidth = Math.Max(m_MaxCommandWidth, comm.m_State.m_Bounds.Width);
				m_MaxCommandHeight = Math.Max(m_MaxCommandHeight, comm.m_State.m_Bounds.Height);
			}
			// Control hosts are set after the max width and height are known, because Resize may
			// change those maxima again.
			UpdateControlHosts();

			g.Dispose();
		}

        protected internal virtual void MeasureCommand(MeasureCommandEventArgs args)
        {
        }

		protected virtual void UpdateControlHosts()
		{
			ArrayList list = m_Commands.GetCommands(CommandMeaning.ControlHost, true);
			if (list.Count == 0) 
				return;

			int count = list.Count;
			for (int i = 0; i < count; i++)
			{
				NControlHostCommand cont = list[i] as NControlHostCommand;
				if (!cont.m_Properties.m_bVisible || cont.m_Control == null)
					continue;

				// At design time a hidden-on-overflow host keeps its full required size, so it
				// stays editable.
				if (this.DesignMode && cont.m_ExceedBoundsLogic == ExceedBoundsLogic.Hide)
				{
					cont.m_Control.Width = cont.m_RequiredWidth;
					cont.m_Control.Height = cont.m_RequiredHeight;
					continue;
				}

                if (cont.m_ExceedBoundsLogic == ExceedBoundsLogic.Default)
                {
                    cont.m_Control.Width = cont.m_RequiredWidth;
                    cont.m_Control.Height = cont.m_RequiredHeight;

                    cont.SetVisibility(cont.m_Properties.m_bVisible, false);

                    cont.m_State.m_bControlHasCaption = true;
                    cont.m_bLayoutByFitEnding = false;
                    continue;
                }


				switch (m_CommandLayout)
				{
					case CommandLayout.VerticalSingleColumn:
					case CommandLayout.VerticalWrapping:
						switch(cont.m_ExceedBoundsLogic)
						{
							case ExceedBoundsLogic.Hide:
								cont.SetVisibility(false, false);
                                cont.m_State.m_bControlHasCaption = false;								
								break;
							case ExceedBoundsLogic.Resize:
                                // In vertical layouts the width is capped at the popup width minus
                                // 5, for example a popup 200 wide allows at most 195.
                                cont.m_State.m_Bounds.Width = Math.Min(m_PopupSize.Width - 5, cont.m_State.m_Bounds.Width);
                                cont.m_State.m_Bounds.Height = cont.m_RequiredHeight;								
								m_MaxCommandWidth = Math.Max(m_MaxCommandWidth, cont.m_State.m_Bounds.Width);
								cont.m_Control.Size = cont.m_State.m_Bounds.Size;
								break;
						}
						cont.m_bLayoutByFitEnding = true;
						break;
					case CommandLayout.HorizontalSingleRow:
					case CommandLayout.HorizontalWrapping:
					case CommandLayout.VerticalMaxWidth:
						switch(cont.m_ExceedBoundsLogic)
						{
							case ExceedBoundsLogic.Hide:
								cont.SetVisibility(cont.m_Properties.m_bVisible, false);
                                cont.m_State.m_bControlHasCaption = true;																
								break;
							case ExceedBoundsLogic.Resize:
								cont.m_State.m_Bounds.Width = cont.m_RequiredWidth;
                                // In horizontal layouts the height is capped at the popup height
                                // minus 5.
                                cont.m_State.m_Bounds.Height = Math.Min(m_PopupSize.Height - 5, cont.m_State.m_Bounds.Height);
								m_MaxCommandHeight = Math.Max(m_MaxCommandHeight, cont.m_State.m_Bounds.Height);
								cont.m_Control.Size = cont.m_State.m_Bounds.Size;
								break;
						}
						cont.m_bLayoutByFitEnding = false;
						break;
				}
			}
		}

		protected virtual void DrawCommand (NCommand comm, Graphics g)
		{
			m_Renderer.DrawCommand (comm, g);
		}

		protected internal virtual void SetCommandState (NCommand comm, CommandState state)
		{			 
            // Setting the current state again does nothing, so no repaint or select and deselect
            // event is repeated.
            if (comm.m_State.m_State == state)
                return;

            bool beenHovered;

            CommandState commState = state;
            switch (commState)
			{
				case CommandState.Hovered:
                    if (!comm.m_Properties.m_bEnabled) 
						return;
					// The delay is read again from the active defaults each time, so a change to
					// them is picked up on the next hover.
					m_Timer.Interval = NUIManager.ActiveDefaults.DropDownHoverDelay;
					SetHovered (comm);

                    if (comm is NControlHostCommand)
                        ((NControlHostCommand)comm).OnSelect();
					break;						
				case CommandState.Pushed:
					SetPushed (comm);
					break;
				case CommandState.Default:
                    // Read before SetDefault, which overwrites the state; OnDeselect fires only
                    // when leaving Hovered.
                    beenHovered = comm.m_State.m_State == CommandState.Hovered;
					SetDefault (comm);                    
					if (beenHovered)
                        comm.OnDeselect();
                    
					break;
				case CommandState.DroppedDown:
					SetDropped (comm);
					break;
			}

			bool isControlHost = false;
            if (comm.m_Meaning == CommandMeaning.ControlHost)
                isControlHost = ((NControlHostCommand)comm).m_bTransparentBackground;

            // The second argument invalidates child controls too, only for a control host with a
            // transparent background.
            Invalidate (comm.m_State.m_Bounds , isControlHost); 				
		}

		protected internal virtual void SetSize()
		{
		}

		protected internal virtual void SetLayout (CommandLayout layout, bool update)
		{
		    m_CommandLayout = layout;

			if (update) 
				UpdateCommands (true, true);
		}

		protected virtual void PreInit ()
		{
            m_bSupportCommands = true;
		}

		protected internal virtual Size GetMinSize ()
		{
			return m_DefaultCommandSize;	
		}

		protected virtual void OnLoad()
		{
			UpdateCommands (true, true);					
		}

		protected virtual bool GetCommandSupported (CommandMeaning meaning)
		{
			return true;
		}

		protected virtual void PerformDispose()
		{
			m_bDisposing = true;

            int count = Controls.Count - 1;
            // Child controls are removed from last to first, so the index stays valid while the
            // collection shrinks.
            for (int i = count; i >= 0; i--)
                this.Controls.RemoveAt(i);

			// The command collection is disposed only when this parent owns it.
			if (m_OwnCommands)
				m_Commands.Dispose ();

			if (m_Renderer != null)
				m_Renderer.Dispose ();
			if (m_Timer != null)
				m_Timer.Dispose ();
			if (m_ToolTip != null)
				m_ToolTip.Dispose ();

			if (m_KeyboardTool != null)
				m_KeyboardTool.Dispose ();
		}
		#endregion
        
		#region Create Methods

		protected virtual NCommandRenderer CreateRendererCore()
		{
			return new NCommandRenderer(this);
		}

		protected virtual void CreateMouseToolCore()
		{
			m_MouseTool = new NMouseTool(this);
		}

		protected virtual NCommandCollection CreateCommandsCore()
		{
            if (!m_bSupportCommands)
                return null;

			return new NCommandCollection(this);
		}

		internal virtual void CreateDragDropTool()
		{
			m_DragDropTool = new NDragDropTool (this);
		}

		internal virtual void CreateAmbientCommands()
		{
			m_AmbientCommands = new NAmbientCommands (this);
		}

		internal virtual void CreatePopinTool()
		{
		}

		internal virtual void CreateLayoutEngine()
		{
			m_Layout = new NCommandLayoutEngine(this);
		}
		#endregion
        
		#region State Setters
		protected virtual void SetHovered (NCommand comm)
		{
            NCommand current = m_Commands[CommandState.Hovered];
			if (current != null && current != comm)
			{
				// clear the current hovered command
				ClearHovered (current);
			}

            if (!comm.m_Properties.m_bEnabled)
                return;

            INHookProvider hookProvider = null;
            if (this is INHookProvider)
                hookProvider = (INHookProvider)this;

			// the popin loop has not been entered - set the hovered state
			if(hookProvider == null || !hookProvider.LoopEntered)
			{
				// the toolbar is not in modal loop - set hovered state
				comm.m_State.m_State = CommandState.Hovered;
				comm.OnSelect ();
				return;
			}

            NCommand droppedDown = m_Commands[CommandState.DroppedDown];

			// test for command hovering delay
			if(m_bAutoDropDownDelay)
			{
				// start the timer...wait for it for a time interval
				m_Timer.Stop();
				m_Timer.Start();
				comm.m_State.m_State = CommandState.Hovered;
				comm.OnSelect ();					
				return;
			}

			// the popin loop has been entered - check if this command should be poped-in.
			Point p = PointToClient(MousePosition);
			// Inside the loop with no delay, moving over the drop-down area opens the command at
			// once.
			if (comm.PointInDropDownSpan (p, false))
			{
				// drop comm down
				this.SetCommandState (comm, CommandState.DroppedDown);					
			}
			else
			{
				// clear dropped down comm
				if (droppedDown != comm)
				{
					this.ClearDropped (droppedDown);
				}

				// set to hovered state
				comm.m_State.m_State = CommandState.Hovered;
				comm.OnSelect ();					
			}
		}

		protected virtual void SetPushed (NCommand comm)
		{
			// clear dropped down
            NCommand current = m_Commands[CommandState.DroppedDown];
			if (current != null) this.ClearDropped(current);

			comm.m_State.m_bPushedByMouse = true;
			comm.m_State.m_State = CommandState.Pushed;
		}

		protected virtual void SetDropped (NCommand comm)
		{
			// clear the current dropped command
            NCommand current = m_Commands[CommandState.DroppedDown];
			if(current != null) ClearDropped(current);

			comm.m_State.m_State = CommandState.DroppedDown;

			bool isControlHost = false;
            if (comm.m_Meaning == CommandMeaning.ControlHost)
                isControlHost = ((NControlHostCommand)comm).m_bTransparentBackground;

            Invalidate (comm.m_State.m_Bounds, isControlHost);

			// The argument is true only when no other menu was open before, so switching between
			// menus can show the new one differently.
			comm.ShowMenu(current == null);
		}

		protected virtual void SetDefault (NCommand comm)
		{
			// clear the state of the command
            if(comm.m_State.m_State == CommandState.DroppedDown) 
            {
                ClearDropped(comm);
            }
            else if(comm.m_State.m_State == CommandState.Hovered)
            {
                ClearHovered(comm);
            }

			comm.m_State.m_State = CommandState.Default;

			bool isControlHost = false;
            if (comm.m_Meaning == CommandMeaning.ControlHost)
                isControlHost = ((NControlHostCommand)comm).m_bTransparentBackground;
            Invalidate (comm.m_State.m_Bounds, isControlHost); 
		}

		protected virtual void UpdateChildControl(Control c)
		{
            NUIManager.ApplyPalette(c, m_Renderer.m_Palette, false);
		}
		protected virtual void UpdateAfterReset()
		{
		}
		#endregion
		
		#region State Clearers
		protected internal virtual void ClearHovered (NCommand comm)
		{
			// clear the state of the command
			comm.m_State.m_State = CommandState.Default;

			bool isControlHost = false;
			if (comm is NControlHostCommand)
			{
                ((NControlHostCommand)comm).OnDeselect();
                isControlHost = ((NControlHostCommand)comm).m_bTransparentBackground;
			}

			Invalidate (comm.m_State.m_Bounds, isControlHost); 
		}

		protected internal virtual void ClearDropped(NCommand comm)
		{
			// Null means the command that is dropped down now, if any.
			if(comm == null) 
				comm = m_Commands[CommandState.DroppedDown];

			// if the dropped down command is null - return
			if(comm == null) 
				return;

			// if the menu of the command is null - return
			if(comm.m_Menu == null) 
				return;

			// clear the state of the command - this will prevent recursion
			comm.m_State.m_State = CommandState.Default;
			// bring the child menus of the popin comm down (if any)
			comm.CloseMenu();
			m_MouseTool.m_bControlPop = false;
			// repaint the area of the command
			Invalidate (comm.m_State.m_Bounds, true);
		}
		#endregion
        
		#region Event Firing Methods
		protected internal virtual void OnCommandClick(CommandEventArgs args)
		{
			CommandEventHandler handler = Events[EventCommandClick] as CommandEventHandler;
			if (handler != null) 
				handler(this, args);
		}
		
		protected internal virtual void OnCommandPopup(CommandEventArgs args)
		{
			CommandEventHandler handler = Events[EventCommandPopup] as CommandEventHandler;
			if (handler != null) 
				handler(this, args);
		}

		protected virtual void OnAfterInsertCommand(object sender, EventArgs e)
		{
			// Inserts and removes while suspended or disposing are not processed here; Reset
			// re-applies styles itself.
			if (m_bDisposing || m_CheckPendantsContextLevel != 0)
				return;

			NCommand comm = sender as NCommand;
			// An unsupported command type is removed again right after insertion and the user is
			// told.
			if (!GetCommandSupported(comm.m_Meaning))
			{
				MessageBox.Show("This command parent does not supports the \"" + comm.m_Meaning + "\" command type");
				m_Commands.Remove(comm);
				return;
			}

			ApplyStyle(comm);
			UpdateCommands(true, true);
		}

		protected virtual void OnAfterRemoveCommand(object sender, EventArgs e)
		{
			if (m_bDisposing || m_CheckPendantsContextLevel != 0)
				return;

			UpdateCommands(true, true);
		}

		protected virtual void OnTimer(object sender, EventArgs e)
		{
			if (m_bDisposing)
				return;

			// The timer fires only while something is hovered; if the hover is gone, the timer
			// stops.
			NCommand hovered = m_Commands[CommandState.Hovered];
			if (hovered == null)
			{
				m_Timer.Stop();
				return;
			}

			Point p = PointToClient(MousePosition);
			// Still over the drop-down area after the delay, so it opens. Otherwise any open menu
			// is closed.
			if (hovered.PointInDropDownSpan(p, false))
			{
				// drop the hovered command down
				SetCommandState(hovered, CommandState.DroppedDown);
				return;
			}

			NCommand dropped = m_Commands[CommandState.DroppedDown];
			if (dropped != null)
				ClearDropped(dropped);

			m_Timer.Stop();
		}

		#endregion
        
		#region Base Methods
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing) 
				PerformDispose();

			base.Dispose(disposing);
		}

		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// The control is never made smaller than GetMinSize, which by default is the command
			// size.
			Size size = GetMinSize();
			width = Math.Max (width, size.Width);
			height = Math.Max (height, size.Height);
			base.SetBoundsCore (x, y, width, height, specified);
		}

		protected override void OnPaint (PaintEventArgs e)
		{
			Rectangle clip = e.ClipRectangle;			
			Graphics g = e.Graphics;

			if (m_bHasBorder) 
				m_Renderer.DrawParentBorder(g);

            NCommand comm;
			int count = m_Commands.Count;
			for (int i = 0; i < count; i++)
			{
				comm = m_Commands[i];

				if (!comm.m_State.m_bDisplayed) 
					continue;

				Rectangle bounds = comm.m_State.m_Bounds;
				// Grown by 1, or 5 with a menu caption, so edges drawn just outside the bounds are
				// repainted when only they are clipped.
				bounds.Inflate(1, 1);

				if (comm.m_Properties.m_bShowMenuCaption)
					bounds.Inflate(4, 4);
				
				if (!bounds.IntersectsWith(clip)) 
					continue;

				// Painting follows the same selection as measuring: design time always uses the
				// renderer.
				if ((comm.m_Meaning & CommandMeaning.Default) == 0)
				{
					// only normal commands are drawn by the parent
					comm.OnPaint(g);
				}
				else if (m_bDesignSite)
				{
					DrawCommand (comm, g);
				}
				else if (comm.m_bUserDraw)
				{
					comm.OnPaint(g);				
				}
				else
				{
					DrawCommand (comm, g);
				}
			}

			Rectangle gripper = m_Renderer.GetGripperRect();
			if (gripper.IntersectsWith(clip) && m_bShowGrip)
				m_Renderer.DrawGripper (g, gripper);

			// draw the drag mark (right/up...etc).
			if (!NCommandBarsManager.m_bPendantsSupport)
				return;

			if (clip.IntersectsWith(m_DragDropTool.m_DragMarkBounds)) 
				m_Renderer.DrawDragMark(g, m_DragDropTool.m_DragMarkBounds);
		}

		protected override void OnPaintBackground(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			if (m_BackgroundType != BackgroundType.ControlSpecific)
			{
				base.OnPaintBackground(e);
			}
			else
			{
				m_Renderer.DrawParentBackground(g);
			}

			if (m_bHasCaption) 
				m_Renderer.DrawCaption (g);
		}

		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded (e);
			UpdateChildControl(e.Control);
		}

		protected override void OnMouseMove (MouseEventArgs e)
		{						
			// forward to specialized mouse tool if exists
			if (!m_MouseTool.IsMouseToolActive())
			{
				// call the base implementation so the Mouse event will be fired
				base.OnMouseMove (e);
				return;
			}

			m_MouseTool.OnMouseMove(e);
			base.OnMouseMove (e);
		}

		protected override void OnMouseUp (MouseEventArgs e)
		{
			// Only a left-button release can click a command.
			if(e.Button != MouseButtons.Left)
			{
				// fire the event for other mouse buttons
				base.OnMouseUp (e);
				return;
			}

			// forward to specialized mouse tool if exists
			if (m_MouseTool.IsMouseUpHandled())
			{
				// call the base implementation so the Mouse event will be fired
				base.OnMouseUp (e);
				return;
			}

			// get a command clicked if there is one...
			NCommand clicked = m_MouseTool.OnMouseUp(e);

			// if there is one, fire the click event
			if (clicked != null) 
				clicked.PerformClick();

			// fire the event for other mouse buttons
			base.OnMouseUp (e);
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			// make sure there is no control pressed capture
			m_MouseTool.m_Pressed = null;
            m_ToolTip.RemoveTooltip();

			// forward to specialized mouse tool if exists
			if (!m_MouseTool.IsMouseToolActive())
			{
				// call the base implementation so the Mouse event will be fired
				base.OnMouseLeave (e);
				return;
			}			

			// clear the hovered state
			NCommand hovered;
			// During the loop, the hover stays while nothing is dropped down.
			if(m_bMouseLeaveOnLoop)
			{
				NCommand dropped = m_Commands[CommandState.DroppedDown];

				if(dropped == null)
				{
					base.OnMouseLeave (e);
					return;
				}
			}

			hovered = m_Commands[CommandState.Hovered];
			if (hovered != null) 
				ClearHovered (hovered);

			base.OnMouseLeave (e);
		}
		public override ISite Site
		{
			get
			{
				return base.Site;
			}
			set
			{
				base.Site = value;
				m_bDesignSite = value != null;
			}
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated (e);

			if (m_ToolTip == null || m_ToolTip.m_Window.m_bDisposed) 
				return;

			m_ToolTip.m_Window.CreateHandle();
		}

		protected override void OnHandleDestroyed(EventArgs e)
		{
			base.OnHandleDestroyed (e);

			if (m_ToolTip == null || m_ToolTip.m_Window.m_bDisposed) 
				return;

			m_ToolTip.m_Window.DestroyHandle();
		}

		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);

			if (!m_bInitialized) 
				return;

			UpdateCommands(true, true);
		}

		public DragDropEffects DoDragDrop(object data, DragDropEffects allowedEffects)
		{
			// drag & drop
			DragDropEffects effect = base.DoDragDrop (data, allowedEffects);
			// Read and clear the shared flags right after the drag, so the next drag starts from
			// None and no cancel.
			bool enterCancel = m_bDragCancel;
			DragDropEffects targetEffect = m_TargetEffect;
			m_TargetEffect = DragDropEffects.None;
			m_bDragCancel  = false;
			// A drop target set an effect, or the drag was cancelled, so the drag-drop tool has
			// already handled the end of the drag; only a drag that ended without a target falls
			// through.
			if (targetEffect != DragDropEffects.None || enterCancel)
			{
				// inform that the drag has end from using the tool
				return effect;
			}

			// cast to command
			if (!(data is NCommand)) return effect;

			// no target effect...cancel the drag operation
			if (m_DragDropTool != null) 
				m_DragDropTool.CloseDesignMode ();

			return effect;
		}

		protected override void OnDragEnter(DragEventArgs e)
		{
			// Clear any effect left in the shared field so the drop handler sets it again for this
			// drag.
			m_TargetEffect = DragDropEffects.None;
			m_DragDropTool.OnDragEnter(e);
			
			base.OnDragEnter (e);
		}

		protected override void OnDragOver(DragEventArgs e)
		{
			m_DragDropTool.OnDragOver(e);
			base.OnDragOver (e);
		}

		protected override void OnDragDrop(DragEventArgs e)
		{
			// test to see if the effect is Move...if it is this means
			// that the command will be inserted new in this parent...
			m_TargetEffect = e.Effect;

			//  insert is performed in tool
			m_DragDropTool.OnDragDrop(e);			
			//  standart cursor			
			System.Windows.Forms.Cursor.Current = Cursors.Default;

			base.OnDragDrop (e);
		}

		protected override void OnQueryContinueDrag(QueryContinueDragEventArgs e)
		{
			if (e.Action == DragAction.Cancel)
				m_bDragCancel = true;

			base.OnQueryContinueDrag (e);
		}

		protected override void OnDragLeave(EventArgs e)
		{
			base.OnDragLeave (e);
			m_DragDropTool.OnDragLeave();
		}
		
		/// <summary>
		/// Replaces the base method. Invoke this method to activate the control.
		/// </summary>
		/// <returns>Indicates success or failure.</returns>
		public bool Focus()
		{
			// Focus is set straight through the native call, and true is returned without any
			// check.
			NUser32.SetFocus(this.Handle);
			return true;
		}

		protected override void WndProc (ref Message m)
		{
			if (m_bDisposing)
			{
				base.WndProc (ref m);
				return;
			}

			switch(m.Msg)
			{
				case WM_SHOWWINDOW:
					// test if it is really a visible show...
					if(m.WParam.ToInt32() == 1)
					{
						OnLoad ();
						m_bInitialized = true;
					}
					base.WndProc (ref m);
					break;
				case WM_NCDESTROY:
					// The tooltip window handle is released with this window.
					if (m_ToolTip != null && m_ToolTip.m_Window != null)
						m_ToolTip.m_Window.DestroyHandle();

					base.WndProc (ref m);
					break;
				default:
					base.WndProc (ref m);
					break;
			}
		}

        /// <summary>
        /// Applies the whole palette or some of its ColorTable colors and visual properties on the parent and its children.
        /// </summary>
        public virtual void ApplyPalette(NPalette palette)
        {
            if (palette != null)
            {
                Palette.Copy(palette);
            }

            NUIManager.UpdateChildControls(this, this.Palette);

            if (m_BackgroundType == BackgroundType.Transparent)
            {
                BackColor = Color.Transparent;
            }

            Invalidate(true);
        }
		#endregion

		#endregion

        #region Properties
        

        #region Class Public

        /// <summary>
		/// Gets or sets the renderer for this command parent.
		/// </summary>
		[DefaultValue((string)(null))]
		[Description("Gets or sets the renderer for this command parent.")]
		[Browsable(false)]
		public NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				// Only command renderers are accepted. The new renderer takes a copy of the
				// current palette and its inheritance, so the look stays the same.
				if (!(value is NCommandRenderer))
				{
					throw new ArgumentException("The associated renderer must be a NCommandRenderer!");
				}

				value.m_Palette.Copy(m_Renderer.m_Palette);
                value.m_Palette.PaletteInheritance = m_Renderer.m_Palette.PaletteInheritance;

				m_Renderer = value as NCommandRenderer;
				m_Renderer.m_Parent = this;

				Invalidate (true);
			}
		}

		/// <summary>
		/// Gets or sets the NPalette used to render the control.
		/// </summary>
		[Description("Gets or sets the NPalette used to render the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Nevron.PaletteProvider")]
		public virtual NPalette Palette
		{
			get
			{
				return m_Renderer.m_Palette;
			}
			set
			{
				if (value == null)
				{
					throw new ArgumentException("You may not assign null as Palette.");
				}

                // The assigned palette takes the old inheritance setting, so PaletteInheritance
                // survives the swap.
                value.PaletteInheritance = m_Renderer.m_Palette.PaletteInheritance;

				m_Renderer.m_Palette = value;

				Invalidate(true);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize();
		}

		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette change.
		/// </summary>
		[DefaultValue (PaletteInheritance.All)]
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public virtual PaletteInheritance PaletteInheritance
		{
			get
			{
				return Palette.PaletteInheritance;
			}
			set
			{
				Palette.PaletteInheritance = value;
			}
		}
		#endregion
				
		#region Class Internal

		internal Form GetForm()
		{
			if (m_Manager != null && m_Manager.m_FormOwner != null) 
				return m_Manager.m_FormOwner.FindForm();

			Form form = FindForm();
			// Without a manager owner, the topmost owner form is returned.
			if (form == null) return null;
			while (form.Owner != null) form = form.Owner;
			return form;
		}

		internal void ClearCapture()
		{
			NCommand capture = m_Commands.GetCapture();
			if (capture != null)
				capture.m_State.m_bPushedByMouse = false;
		}

		internal void PerformMouseLeave()
		{
			OnMouseLeave(EventArgs.Empty);
		}

		internal void UpdateCommandStyles()
		{
			int count = m_Commands.Count;
			NCommand comm;
			for (int i = 0; i < count; i++)
			{
				comm = m_Commands[i];
				// Only normal commands that follow the parent's style are re-styled; commands with
				// their own style keep it.
				if (comm.m_Meaning == CommandMeaning.Normal && comm.m_Properties.m_Style == CommandStyle.Default)
					ApplyStyle(comm);
			}
		}

		internal object GetServiceInternal(Type type)
		{
			// Services come from the top-level parent when there is one.
			NCommandParent topLevelParent = TopLevelParent;
			if (topLevelParent != null)
				return topLevelParent.GetService(type);

			return this.GetService(type);
		}
		#endregion

		#region Private

		private ArrayList GetSubCommands(NCommand parent, bool visibleOnly)
		{
			ArrayList list = new ArrayList();
			if (parent.m_Commands.Count == 0)
				return list;

			NCommand comm;
			int count = parent.m_Commands.Count;
			CommandMeaning mask = CommandMeaning.Default;
			for (int i = 0; i < count; i++)
			{
				comm = parent.m_Commands[i];

				if ((comm.m_Meaning & mask) == 0)
					continue;

				if (visibleOnly && (!comm.m_State.m_bDisplayed || comm.m_Parent == null))
					continue;

				list.Add(comm);

				if (comm.m_Commands.Count != 0 && (!visibleOnly || comm.m_State.m_State == CommandState.DroppedDown))
					list.AddRange(GetSubCommands(comm, visibleOnly));
			}
			return list;
		}

		/// <summary>
		/// Depth-first search for the first sub command whose key code and modifiers both match.
		/// Returns null when nothing under the parent matches.
		/// </summary>
		private NCommand FindCommand(KeyEventArgs e, NCommand parent)
		{
			NCommand comm;
			int count = parent.m_Commands.Count;
			for (int i = 0; i < count; i++)
			{
				comm = parent.m_Commands[i];

				if (comm.m_Properties.m_Shortcut.KeyCode == e.KeyCode && comm.m_Properties.m_Shortcut.Modifiers == e.Modifiers)
					return comm;

				if (comm.m_Commands.Count != 0)
				{
					NCommand result = FindCommand(e, comm);
					if (result != null)
						return result;
				}
			}
			return null;
		}
		#endregion
        
		#region Command Management
		/// <summary>
		/// Gets/sets a value representing the size of the parent if the layout
		/// of the commands it holds is single column
		/// </summary>
		[Description("Gets or sets the image size for the command parent.")]
		[Category("Nevron.CommandParent")]
		public virtual System.Drawing.Size ImageSize
		{
			get{return m_DefaultImageSize;}
			set
			{
				m_DefaultImageSize = value;
				UpdateCommands(true, true);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool ShouldSerializeImageSize()
		{
			return m_DefaultImageSize != new Size (16, 16);
		}

		/// <summary>
		/// Gets the preffered size for this command parent based on its layout.
		/// </summary>
		[Browsable(false)]
		public virtual System.Drawing.Size PrefferedSize
		{
			get 
			{
                if (m_Layout == null)
                {
                    return Size;
                }
				return m_Layout.GetPrefferedSize(); 
			}
		}

		/// <summary>
		/// Gets/sets a value representing the size of every command
		/// Min: Size(4, 4)
		/// </summary>
		[Description("Gets or sets the command size for the command parent.")]
		[Category("Nevron.CommandParent")]
		public Size CommandSize
		{
			get{return m_DefaultCommandSize;}
			set
			{
				// Sizes below 4 pixels on either side are refused.
				if (value.Width < 4 || value.Height < 4) 
					throw new System.ArgumentException ("Minimum command size is Size(4, 4)!");

				m_DefaultCommandSize = value;
				UpdateCommands (true, true);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		protected virtual bool ShouldSerializeCommandSize()
		{
			return m_DefaultCommandSize != new Size (20, 20);
		}

		/// <summary>
		/// Gets a value indicating whether the command parent will display tooltips for commands
		/// which aren't constantly visible.
		/// </summary>
		[DefaultValue(true)]
		[Description("Gets or sets a value whether the command parent will display a tooltip when the mouse hovers a command.")]
		[Category("Nevron.CommandParent")]
		public virtual bool ShowTooltips
		{
			get
			{
				return m_ShowTooltips;
			}
			set
			{
				m_ShowTooltips = value;
			}
		}

        [Description("Gets the collection of NCommand objects for the parent.")]
        [Category("Nevron.CommandParent")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public virtual NCommandCollection Commands
        {
            get
            {
                return m_Commands;
            }
        }

        [Nevron.Utility.NObfuscatorVisible(false)]
		private bool ShouldSerializeCommands()
		{			
			return Commands.Count > 0;
		}

		/// <summary>
		/// Gets or sets the image list the command parent will supply if a command hosted by it doesn't have
		/// a specified one.
		/// </summary>
		[Description("Gets or sets the ImageList for the command parent. Note that if a NCommand object already has an assigned ImageList value it will keep it, otherwise it will get the value from its parent.")]
		[Category("Nevron.CommandParent")]
		[DefaultValue ((string)null)]
		public ImageList ImageList
		{
			get{return m_ImageList;}
			set
			{
				if (m_ImageList == value) return;

				m_ImageList = value;

				ArrayList commands = GetCommands(false);
				foreach(NCommand cmd in commands)
				{
					// Commands that have their own images keep their image list.
					if (cmd.m_Properties.m_bHasImages == false)
						cmd.SetImageList(value);
				}

				UpdateCommands(true, true);
			}
		}

		/// <summary>
		/// Specifies if any number of commands changes should be performed in one.
		/// Note that when the value is true, no commands rendering is performed
		/// at all. So an inverse call should be performed when all changes are done.
		/// </summary>
		[Browsable (false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool Suspend
		{
			set
			{
				// Suspend works as a nesting counter, not a flag: each true must be matched by one
				// false. A single false after two trues leaves layout suspended, and an extra
				// false drives the level negative, which still counts as suspended.
				if(value == false)
					m_CheckPendantsContextLevel--;
				else
					m_CheckPendantsContextLevel++;
			}
			get
			{
				return m_CheckPendantsContextLevel != 0;
			}
		}

		internal bool InDesignMode
		{
			get{return DesignMode;}
		}

		internal bool InDesignTimeMode
		{
			get
			{
				if(DesignMode)
					return true;

				NCommandParent topLevelParent = this.TopLevelParent;
				// return false if there isn't a top parent!
				if(topLevelParent == null) 
					return false;
				
				return topLevelParent.InDesignMode;
			}
		}

		/// <summary>
		/// Get/sets the default command range id for the toolbar. When such a range is
		/// specified the "Reset" method will populate all the commands from that range.
		/// </summary>
		[DefaultValue (-1)]
		[Category("Nevron.CommandParent")]
		[Description("Gets or sets the default command range id for the toolbar. When such a range is specified " +
			"the \"Reset\" method will populate all the commands from that range.")]			
		public int DefaultRangeID
		{
			get{return m_DefaultRangeID;}
			set{m_DefaultRangeID = value;}
		}

		/// <summary>
		/// Gets or sets the default command style (@see CommandStyle) to be applied on commands with CommandStyle.Default
		/// </summary>
		[Description("Gets or sets the default command style to be applied on commands with CommandStyle.Default")]
		[Category("Nevron.CommandParent")]
		[DefaultValue (CommandStyle.Image)]
		public virtual CommandStyle DefaultCommandStyle
		{
			get{return m_CommandStyle;}
			set
			{
				// Default is not a valid parent style, since ApplyStyle sets it on commands that
				// use Default.
				if (m_CommandStyle == value || value == CommandStyle.Default) 
					return;

				m_CommandStyle = value;
				UpdateCommandStyles();	
				UpdateCommands(true, true);
			}
		}

		/// <summary>
		/// Gets the top level parent for this command parent.
		/// </summary>
		[Browsable(false)]
        public virtual NCommandParent TopLevelParent
        {
            get
            {
                // The base parent has no top-level parent; InDesignTimeMode then depends on its
                // own DesignMode only.
                return null;
            }
        }
		#endregion

		#region Misc

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new System.Drawing.Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			return false;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new System.Drawing.Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
			}
		}
		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}

		/// <summary>
		/// Gets or sets a value indicating whether the command parent can reset itselft to some default state.
		/// </summary>
		[DefaultValue (true)]
		[Category("Nevron.CommandParent")]
		[Description("Gets or sets a value whether the command parent can be reset - that is restoring its default set of commands.")]
		public virtual bool AllowReset
		{
			get
			{
				return m_bAllowReset;
			}
			set
			{
				m_bAllowReset = value;
			}
		}

		/// <summary>
		/// Gets or sets the layout type applied on commands.
		/// </summary>
		[Description("Gets or sets the current layout to be applied on commands.")]
		[DefaultValue (CommandLayout.HorizontalSingleRow)]
		[Category("Nevron.CommandParent")]
		public virtual CommandLayout CommandLayout
		{
			get
			{
				return m_CommandLayout;
			}
			set
			{
				if(m_CommandLayout == value) 
					return;

				SetLayout(value, true);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating if there will be a delay when the command popin has entered
		/// the modal loop and a command which will be dropped down is hovered.
		/// </summary>
		[Description("Gets or sets a value whether there will be a delay when the parent has entered modal loop and a command which will bedropped down is hovered.")]
		[DefaultValue (true)]
		[Category("Nevron.CommandParent")]
		public virtual bool AutoDropDownDelay
		{
			get
			{
				return m_bAutoDropDownDelay;
			}
			set
			{
				m_bAutoDropDownDelay = value;
			}
		}

		/// <summary>
		/// Gets/sets a value indicating that the Control is a Transparent or a Opaque control.
		/// </summary>
		[Category("Nevron.CommandParent")]
		[Description("Gets or sets a value specifying how the control's background is rendered.")]
		public virtual BackgroundType BackgroundType
		{
			get
			{
				return m_BackgroundType;
			}
			set
			{
				if (m_BackgroundType == value) 
					return;

				m_BackgroundType = value;
				if (m_BackgroundType == BackgroundType.Transparent)
				{
					BackColor = Color.Transparent;
				}
				else
				{
					BackColor = m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
				}

				Invalidate(true);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		protected virtual bool ShouldSerializeBackgroundType()
		{
			return (m_BackgroundType != BackgroundType.ControlSpecific);
		}

		/// <summary>
		/// Gets or sets a value indicating whether the Control will have border.
		/// Note that the border will be one pixel wide in all cases.
		/// </summary>
		[Description("Gets or sets a value specifying whether the control has border.")]
		[Category("Nevron.CommandParent")]
		public virtual bool HasBorder
		{
			get
			{
				return m_bHasBorder;
			}
			set
			{
				if (m_bHasBorder == value) 
					return;

				m_bHasBorder = value;
				Invalidate(true);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		protected virtual bool ShouldSerializeHasBorder()
		{
			const bool def = true;
			// True when HasBorder differs from true, so it is serialized only when the border is off.
			return m_bHasBorder != def;
		}
		#endregion
		#endregion

        #region Fields

        #region Class Internal
        internal System.Drawing.Size m_DefaultCommandSize;
        internal System.Drawing.Size m_DefaultImageSize;
        internal System.Drawing.Size m_MinSize;
        internal System.Drawing.Size m_PopupSize;

        internal int m_iArrowWidth;
        internal int m_iCheckImageBoxWidth;
        internal int m_iSpacing;
        internal int m_MaxCommandWidth;
        internal int m_MaxCommandHeight;
        internal int m_DefaultRangeID;

        internal bool m_bAllowReset;
        internal bool m_bShowGrip;
        internal bool m_bHasCaption;
        internal bool m_bMouseLeaveOnLoop;
        internal bool m_bMenuParent;
        internal bool m_bInitialized;
        internal bool m_bSupportCommands;
        internal static bool m_bDragCancel;
        /// <summary>
        /// Static, so the drag flags are shared by every command parent: a drop on one parent is
        /// seen by the DoDragDrop call that started on another.
        /// </summary>
        internal static DragDropEffects m_TargetEffect;

        internal BackgroundType m_BackgroundType;
        internal bool m_bHasBorder;
        internal bool m_ShowTooltips;
        internal bool m_bAutoDropDownDelay;
        internal bool m_OwnCommands;

        internal bool m_bDisposing;

        internal int m_CheckPendantsContextLevel;
        internal CommandStyle m_CommandStyle;
        internal CommandLayout m_CommandLayout;

        [NonSerialized] internal ImageList m_ImageList;
        [NonSerialized] internal NCommandRenderer m_Renderer;
        [NonSerialized] internal NCommandCollection m_Commands;
        [NonSerialized] internal NCommandBarsManager m_Manager;
        [NonSerialized] internal int m_iState;
        [NonSerialized] internal bool m_bDesignSite;
        [NonSerialized] internal NCommandLayoutEngine m_Layout;
        [NonSerialized] internal NMouseTool m_MouseTool;
        [NonSerialized] internal NDragDropTool m_DragDropTool;
        [NonSerialized] internal NAmbientCommands m_AmbientCommands;
        [NonSerialized] internal Timer m_Timer;
        [NonSerialized] internal NTooltip m_ToolTip;
        [NonSerialized] internal NKeyboardTool m_KeyboardTool = null;
        [NonSerialized] internal NLoggerCommand m_LoggerCommand = null;
        #endregion

        #region Private
        private static object EventCommandClick;
        private static object EventCommandPopup;

        private const int WM_SHOWWINDOW = 0x0018;
        private const int WM_NCDESTROY = 0x0082;
        #endregion

        #endregion
    }
}
