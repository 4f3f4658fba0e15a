using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This class defines a docking toolbar object.
	/// </summary>
	[DesignerAttribute(typeof(NDockingToolbarDesigner))]
	[ToolboxItemAttribute(false)]
	public class NDockingToolbar : NToolbar, INDockingControl, INShortcutProvider, INSerializable
	{	
		#region Fields

		[NonSerialized]
		internal NToolbarRow m_ToolbarRow;
		[NonSerialized]
		internal int m_iPrefferedRowIndex;
		internal NShortcut m_Shortcut;
		internal Point m_FloatLocation;
		internal Size m_FloatSize;
		internal bool l1lI1I1Il;
		internal bool m_bDragging;
		internal bool m_bCanFloat;
		internal bool m_bCanDock;
		internal bool m_bCanDockLeft;
		internal bool m_bCanDockRight;
		internal bool m_bCanDockTop;
		internal bool m_bCanDockBottom;
		internal bool m_bCanMove;
		internal bool m_bAllowHide;
		internal bool m_bAllowDelete;
		internal bool m_bAllowRename;
		internal bool m_bGripperVisible;
		internal DockStyle m_DockStyle;
		internal NDockedState m_DockedInfo;
		internal NFloatingState m_FloatingInfo;
		internal Size m_ComputedSize;
		internal Point m_DefaultLocation;
		internal Point m_GrabPoint;

		#endregion

		#region Construction

		/// <summary>
		/// Creates a new instance of the <see cref="NDockingToolbar"/> class given a command bar manager.
		/// </summary>
		/// <param name="manager">Command bar manager to attach the current instance to.</param>
		public NDockingToolbar(NCommandBarsManager manager)
		{
			m_Manager = manager;						
		}
		/// <summary>
		/// Creates a new instance of the class.
		/// </summary>
		public NDockingToolbar()
		{
			
		}

		#region Destructor

		/// <summary>
		/// Standard Dispose override.
		/// </summary>
		protected override void PerformDispose()
		{
			base.PerformDispose();

			if (m_Manager != null)
			{
				m_Manager.RemoveDisposedToolbar(this);
			}

			// A floating toolbar owns its floating window. The toolbar is removed from the window
			// first, so the window can be disposed without disposing this control a second time.
			if (m_DockStyle == DockStyle.None)
			{
				Control parent = Parent;

				if (parent == null) return;
				
				parent.Controls.Remove(this);
				
				( parent as Component ).Dispose();
			}
		}
		#endregion

		#region Initialization & Dispose

		/// <summary>
		/// <see cref="NToolbar.UpdateAfterReset"/>
		/// </summary>
		protected override void UpdateAfterReset()
		{
			// After a reset the pendant command is added again if it is enabled but missing. The
			// close command is recreated when the toolbar is floating.
			if (m_bHasPendantCommand)
			{
				if (!m_Commands.Contains(m_PendantCommand))
				{
					m_Commands.Add(m_PendantCommand);
					UpdatePendantCommand();
				}
			}
			if (m_DockStyle == DockStyle.None)
			{
				CreateCaptionCommands();
			}
		}
		/// <summary>
		/// <see cref="NToolbar.InitDefault"/>
		/// </summary>
		protected override void InitDefault()
		{
			base.InitDefault();

			// A value of -1 means there is no preferred row.
			m_iPrefferedRowIndex						=	-1;
			m_bGripperVisible						=	true;

			m_BackgroundType						= BackgroundType.ControlSpecific;
			m_bHasBorder						= true;	

			m_Shortcut						= new NShortcut(Keys.None, Keys.None);

			m_PendantCommand						= new NToolbarPendantCommand();
			
			m_ToolbarRow						= null;
			
			#region Pendant

			HasPendantCommand				= true;
			#endregion
			
			#region DockingToolbar specific

			m_bAllowHide						=	true;
			m_bAllowDelete						=	true;
			m_bAllowRename						=	true;
			m_bAllowReset							=	true;
			m_DockedInfo						=	new NDockedState(this);
			m_FloatingInfo						=	new NFloatingState(this);
			#endregion
			
			#region Docking

			m_DockStyle						= DockStyle.Top;

			m_bCanDock						= true;
			m_bCanFloat						= true;
			m_bCanMove						= true;
			m_bCanDockLeft						= true;
			m_bCanDockRight						= true;
			m_bCanDockTop						= true;
			m_bCanDockBottom							= true;
			#endregion

		}
		#endregion		

		#endregion 

		#region Operations

		#region Size & Arrange

		/// <summary>
		/// Overriden to handle access to the
		/// control's docking status.
		/// </summary>
		/// <param name="e"><see cref="EventArgs"/> object.</param>
		protected override void OnResize(EventArgs e)
		{
						
			base.OnResize(e);
			if (m_DockStyle == DockStyle.None)
			{
				m_Layout.Rearrange();
			}		
		}

		/// <summary>
		/// Overriden to refresh the dock area behind the toolbar
		/// when the toolbar background depends on it.
		/// </summary>
		/// <param name="e"><see cref="EventArgs"/> object.</param>
		protected override void OnLocationChanged(EventArgs e)
		{
			base.OnLocationChanged(e);

			// The dock area behind the toolbar is repainted only when the background depends on
			// it. It is also skipped while that dock is suspended.
			bool paletteDependent = (int)m_Renderer.m_Palette.m_ColorScheme == 0 && m_Renderer.m_Palette.IsXPThemeEnabled;
			bool update = paletteDependent || m_BackgroundType == BackgroundType.Transparent;
			if (!update) return;

			if (m_ToolbarRow == null || m_ToolbarRow.m_ToolbarDock.SuspendLevel > 0) return;

			m_ToolbarRow.m_ToolbarDock.Update(m_ToolbarRow.m_Bounds, true);
		}

		#endregion

		#region Sizing & Arranging

		/// <summary>
		/// Sizes the toolbar.
		/// </summary>
		protected internal override void SetSize()
		{					
			Size size = m_Layout.GetPrefferedSize();
			
			int x = 2;
			int y = 2;

			// The extra space depends on the layout: gripper and caption sizes are added, plus
			// fixed margins of 2 or 3 pixels. The pendant command extends the length in the single
			// row and single column layouts only.
			switch (m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					if (m_bShowGrip) x += m_GripperSize;
					if (m_bHasCaption) y += m_CaptionMargin;
					size.Width = Math.Max(m_MinSize.Width, size.Width + x + 2);
					size.Height += y + 3;					
					if (m_bHasPendantCommand)
					{
						size.Width += m_PendantCommand.m_State.m_Bounds.Width;
					}
					break;					
				case CommandLayout.HorizontalWrapping:			
					if (m_bShowGrip) x += m_GripperSize;
					if (m_bHasCaption) y += m_CaptionMargin;
					size.Width = Math.Max(m_MinSize.Width, size.Width + x + 1);
					size.Height += y + 1;						
					break;					
				case CommandLayout.VerticalSingleColumn:
					if (m_bShowGrip) y += m_GripperSize;
					if (m_bHasCaption) y += m_CaptionMargin;					
					size.Width += x + 3;					
					size.Height = Math.Max(m_MinSize.Height, size.Height + y + 2);					
					if (m_bHasPendantCommand)
					{
						size.Height += m_PendantCommand.m_State.m_Bounds.Height;
					}							
					break;					
			}				
			// The result is never smaller than the minimum size m_MinSize in either direction.
			size.Width = Math.Max(m_MinSize.Width, size.Width);
			size.Height = Math.Max(m_MinSize.Height, size.Height);

			Size oldSize = Size;
			m_ComputedSize = size;
			SetBoundsCore( Left, Top, size.Width, size.Height, BoundsSpecified.All);
						
			// The row is laid out again only when docked, and UpdateRow does so only when the
			// thickness across the dock changed.
			if (m_DockStyle != DockStyle.None)
			{
				UpdateRow(oldSize);
			}
		}
		/// <summary>
		/// Overriden to handle docking logic.
		/// </summary>
		protected internal override void BeginMove(Point pt)
		{

			// Dragging is ignored when m_bCanMove is false.
			if (!m_bCanMove) return;

			m_GrabPoint	= pt;
			m_bDragging	= true;
			Cursor		= Cursors.SizeAll;
				
		}		
		/// <summary>
		/// Updates all visible commands.
		/// </summary>
		/// <param name="measure">Should the visible
		/// commands be measured, or just arranged in rows and columns</param>
		/// <param name="refresh">Should the visible
		/// commands be refreshed.</param>
		public override void UpdateCommands(bool measure , bool refresh)
		{		
			// Updates are skipped while the suspend counter is nonzero.
			if (SuspendLevel != 0) return;
			
			if (measure)
			{
				MeasureCommands();
			}

			NCommand command;

			// A wrapping layout decides its own size, so it is arranged before sizing. The other
			// layouts are sized first and then arranged within that size.
			switch (m_CommandLayout)
			{
				case CommandLayout.HorizontalWrapping:
					m_Layout.Arrange();
					SetSize();
					break;

				default:
					SetSize();
					m_Layout.Arrange();
					break;
			}

			UpdateRegion();
			
		
			if (Parent is NFloatingWindow)
			{
				((NFloatingWindow)Parent).SetSize();
				Parent.Invalidate(true);
			}
			
			else if (m_ToolbarRow != null)
			{				
				if (measure)
				{
					m_ToolbarRow.m_ToolbarDock.UpdateRows(false);
				}
			}

			if (refresh)
			{
				Invalidate(true);
			}
		
			#region DroppedDown
			// An open drop-down is closed and reopened so that it follows the command's new
			// position. A dropped-down pendant command is left as it is.
			if (m_Manager == null || !NCommandBarsManager.m_bReopenDroppedDown) return;
			
			
			command = m_Commands[CommandState.DroppedDown] as NCommand;
			if (command == null || command.m_CommandType == CommandMeaning.Pendant) return ;
			
			ClearDropped(command);
			SetDropped(command);		
			#endregion
		}
		#endregion

		#region toolbar update

		/// <summary>
		/// Overriden to synchronize the command bounds.
		/// </summary>
		protected internal override void UpdateAfterResize()
		{

			UpdateRegion();
			UpdatePendantCommand();

		}
		#endregion
		#region Mouse Events

		/// <summary>
		/// Overriden to take the necessary 
		/// action when the 
		/// user stops dragging the toolbar.
		/// </summary>
		/// <param name="e"><see cref="MouseEventArgs"/> object passed to this method.</param>
		protected override void OnMouseUp(MouseEventArgs e)
		{			

			Cursor = Cursors.Default;
			
			if (m_bDragging)
			{
				// At the end of a drag, the last computed location becomes the preferred location
				// for later layouts.
				DefaultLocation = m_DefaultLocation;
			}

			m_bDragging = false;
			base.OnMouseUp(e);

		}
		#endregion

		#region Drag Events
		/// <summary>
		/// Overriden to hide any opened pop-up menus.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnDragEnter(DragEventArgs e)
		{	
			base.OnDragEnter(e);
			// Drop-downs open on other toolbars of the manager are closed when a drag enters this
			// one.
			foreach(NToolbar toolbar in m_Manager.m_Toolbars)
			{
				if (toolbar != this)
				{
					NCommand menu = (NCommand)toolbar.m_Commands[CommandState.DroppedDown];
					if (menu != null)					
						toolbar.ClearDropped(menu);				
				}								
			}
		}
		#endregion
		#region Windows Message Handling

		/// <summary>
		/// Overriden to hide pop-up menu on left mouse button up.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				// Activates the owning form on a mouse click, so that clicking a floating toolbar
				// gives focus to the application form. In design mode the default handling is used
				// instead.
				case 33 ://WM_MOUSEACTIVATE
				{
					if (DesignMode)
					{
						base.WndProc(ref m);
						return;
					}

					Form form = GetForm();
					if (form != null)
						form.Activate();

					base.WndProc(ref m);
					return;
				}
				case 0x204://WM_RBUTTONDOWN
				{

					if (Parent is NFloatingWindow)
					{					
						// A floating window is brought to the front before its context menu is
						// shown.
						NUser32.BringToFront(Parent.Handle , false);				
					}

					if (m_bInLoop)
					{
						ExitLoop();
					}
					else
					{
						NCommand command = m_Commands[CommandState.Hovered] as NCommand;
						if (command != null)
						{
							ClearHovered(command);
							Update();
						}
					}

					// The message is consumed here and never reaches the base handler, so the
					// default right-click processing does not run.
					if (m_Manager != null && !m_DragDropTool.IsDragging())
						m_Manager.m_Toolbars.ShowContextMenu();				
					return;
				}
			}			

			base.WndProc(ref m);
		}
		#endregion

		#region Event Handling
			
		/// <summary>
		/// Overriden to handle docking operations.
		/// </summary>
		/// <param name="e"><see cref="EventArgs"/> argument,
		/// passed to this method.</param>
		protected override void OnDoubleClick(EventArgs e)
		{
			base.OnDoubleClick(e);

			Point point	= PointToClient(MousePosition);

			// A double-click on a command is ignored. Only a double-click on empty toolbar space
			// toggles between docked and floating, and only if the matching CanDock or CanFloat
			// flag is set.
			NCommand command = m_Commands[point] as NCommand;
			if (command != null)
				return;

			switch(m_DockStyle)
			{
				case DockStyle.None:							
					if (m_bCanDock)
					{
						MakeDocked(true);																			
					}
					break;
				default:					
					if (m_bCanFloat)
					{
						MakeFloating(MousePosition , false);
					}					
					break;
			}


		}
		#endregion
		#endregion
		#region Protected & Internal Interface

		
		#region Property ShouldSerializeXXX Methods

		/// <summary>
		/// Does property BackColor needs to be serialized.
		/// </summary>
		/// <returns>Boolen indicating property serialization status.</returns>
		[NObfuscatorVisibleAttribute(false)]     
		protected override bool ShouldSerializeBackgroundType()
		{
			return (m_BackgroundType == BackgroundType.ControlSpecific) ? false : true;
		}
		/// <summary>
		/// Does property HasBorder needs to be serialized.
		/// </summary>
		/// <returns>Boolen indicating property serialization status.</returns>
		[NObfuscatorVisibleAttribute(false)]     
		protected override bool ShouldSerializeHasBorder()
		{
			bool defaultValue = true;
			return (m_bHasBorder == defaultValue) ? false : true;
		}		
		#endregion
	

		#endregion

		#region Public Interface

		#region Properties

		#region Half Hacked Properties
		/// <summary>
		/// Overriden to make gripper possibly always visible.
		/// </summary>
		public override bool HasGripper 
		{
			set
			{
				base.HasGripper = value;
				m_bGripperVisible        = value;
			}
			get
			{
				return m_bGripperVisible;
			}
		}
		#endregion

		#region Floating & Docking

		/// <summary>
		/// Gets or sets a value whether the toolbar can be in a floating state.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can be in a floating state.")]			
		public virtual bool CanFloat
		{
			set
			{
				m_bCanFloat = value;
			}
			get
			{
				return m_bCanFloat;
			}

		}

		/// <summary>
		/// Gets or sets a value whether the toolbar can be in a docked state.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can be in a docked state.")]			
		public virtual bool CanDock 
		{
			set
			{
				m_bCanDock = value;
			}
			get
			{
				return m_bCanDock;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the toolbar can dock left.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock left.")]			
		public virtual bool CanDockLeft 
		{
			set
			{
				m_bCanDockLeft = value;
			}
			get
			{
				return m_bCanDockLeft;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the toolbar can dock right.
		/// </summary>		
		[DefaultValue(true)]
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock right.")]			
		public virtual bool CanDockRight 
		{
			set
			{
				m_bCanDockRight = value;
			}
			get
			{
				return m_bCanDockRight;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the toolbar can dock top.
		/// </summary>		
		[DefaultValue(true)]
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock top.")]			
		public virtual bool CanDockTop
		{
			set
			{
				m_bCanDockTop = value;
			}
			get
			{
				return m_bCanDockTop;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the toolbar can dock bottom.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingControl")]
		[Description("Gets or sets a value whether the toolbar can dock bottom.")]			
		public virtual bool CanDockBottom
		{
			set
			{
				m_bCanDockBottom = value;
			}
			get
			{
				return m_bCanDockBottom;
			}
		}		
		/// <summary>
		/// Gets the shorcut keyboard combination that gives the toolbar keyboard focus.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[Category("Nevron.Toolbar")]
		[Description("Gets the shorcut keyboard combination that gives the toolbar keyboard focus.")]
		public NShortcut Shortcut 
		{   
			set
			{
				m_Shortcut = value;
			}
			get
			{
				return m_Shortcut;
			}
		}


		/// <summary>
		/// Does property Shortcut needs to be serialized.
		/// </summary>        
		[NObfuscatorVisibleAttribute(false)]     
		private bool ShouldSerializeShortcut()
		{
			return ( (m_Shortcut.KeyCode != Keys.None) ? true : false );
		}		
		#endregion

		#region Visibility

		/// <summary>
		/// Gets or sets toolbar visibility.
		/// </summary>
		new public bool Visible
		{
			set
			{		
				// Before the toolbar has a parent there is no floating window or row to update.
				if (Parent == null)
				{
					base.Visible = value;
					return;
				}

				// Hiding the toolbar first closes any open drop-down so that no popup is left
				// behind.
				if (!value)
				{
					NCommand command = (NCommand)m_Commands[CommandState.DroppedDown];
					if (command != null)
						ClearDropped(command);
				}				

				switch(m_DockStyle)
				{

					case DockStyle.None:					
						if (value)
						{							
							if (Parent is NFloatingWindow)
							{
								// The floating window is shown without activating it, so focus
								// stays where it was.
								NUser32.ShowWindow(Parent.Handle , NUser32.SW_SHOWNOACTIVATE);					
							}
						}
						else
						{						
							if (Parent is NFloatingWindow)
							{
								Parent.Hide();					
							}
						}
						
						base.Visible = value;				
						break;					
					default:
					{
						base.Visible = value;
						
						if (m_ToolbarRow == null) return;
						
						m_ToolbarRow.m_ToolbarDock.UpdateRows(false);							
						break;
					}
					
				}
			}
			get
			{
				return base.Visible;
			}
		}

		#endregion

		#region Docking

		/// <summary>
		/// Gets or sets the docking status.
		/// </summary>		
		[DefaultValue(DockStyle.Top)]
		public override DockStyle Dock
		{
			get
			{
				return m_DockStyle;
			}
			set
			{
				
				// Setting the same value does nothing. A toolbar without a manager, or one not yet
				// registered with it, only stores the value, so it can be configured before it is
				// added.
				if (m_DockStyle == value) return;

				if (m_Manager == null || m_Manager.m_Toolbars.IndexOf(this) == -1)
				{
					m_DockStyle = value;
					return;

				}

				// Floating is refused outright while the manager flag is off. All other styles
				// pass through MoveToDock and its per-edge checks.
				if (value == DockStyle.None && !m_Manager.m_bAllowFloating) return;
				MoveToDock(value);
			}
		}

		#endregion

		#region Pendant		
		/// <summary>
		/// Gets or sets a value indicating whether the toolbar has a special
		/// pendant command.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets a value indicating whether the toolbar has a special pendant command.")]
		public virtual bool HasPendantCommand
		{
			set
			{
				if (value)
				{
					// The pendant can be turned on only when CanHavePendant allows it, otherwise
					// the value becomes false.
					value = CanHavePendant();				
				}

				m_bHasPendantCommand = value;

				if (m_bHasPendantCommand)
				{
					m_Commands.Add(m_PendantCommand);
				}
				else
				{
					m_Commands.Remove(m_PendantCommand);
				}
				UpdatePendantCommand();
			}
			get
			{				
				return m_bHasPendantCommand;
			}
			
		}		
		#endregion

		#region Preffered docking positions

		/// <summary>
		/// Gets or sets the preffered location of the
		/// toolbar. During a layout operation the layout manager
		/// will always try to achieve each toolbar's default location.
		/// </summary>		
		[Browsable(false)]
		[Description("Gets or sets the preffered location of the " +
			"toolbar. During a layout operation the layout manager " +
			"will always try to achieve each toolbar's default location.")]
		public Point DefaultLocation
		{			
			set
			{
				m_DefaultLocation = value;
			}
			get
			{
				return m_DefaultLocation;
			}			
		}

		/// <summary>
		/// Gets or sets the row index at which the toolbar is located.
		/// </summary>
		[Browsable(false)]
		[DefaultValue(-1)]
		[Description("Gets or sets the row index at which the toolbar is located.")]
		public int RowIndex
		{
			set
			{
				
				// The value is always stored as the preferred row index, even when the move below
				// does not happen. A negative value means there is no preference.
				m_iPrefferedRowIndex = value;				

				if (value < 0) return;
				if (m_Manager == null || !m_Manager.m_bAllowFloating) return;
				// This compares the current actual row with the requested one, so there is no move
				// when the toolbar is already there.
				if (RowIndex == value)		return;
				if (m_ToolbarRow == null || m_DockStyle == DockStyle.None) return;

				NToolbarDock dock = m_ToolbarRow.m_ToolbarDock;
				value = Math.Max(0,value);

				NToolbarRow row;

				// An index past the last row appends a single new row, so for example 7 on a dock
				// with 3 rows lands in row 3, not row 7.
				if (value > dock.m_Rows.Count - 1)
				{
					row = new NToolbarRow(dock);
					dock.AddRow(row);				
				}
				else
				{										
				
					row = (NToolbarRow)dock.m_Rows[value];
				
					if (row == m_ToolbarRow) return;


					// When either row carries the flag, the two rows are handled by the dock as a
					// whole instead of moving this toolbar alone.
					if (m_ToolbarRow.HasMenuBar || row.HasMenuBar)
					{
						dock.SwapRows(m_ToolbarRow , row);
						return;
					}
				}

				// The toolbar is detached from its old row before being added to the new one, then
				// all rows are laid out again.
				m_ToolbarRow.RemoveToolbar(this, false);
				row.AppendToolbar(this);
			
				dock.UpdateRows(false);

			}
			get
			{
				// The getter returns -1 when the toolbar has no row, for example while it is
				// floating.
				if (m_ToolbarRow == null)
					return -1;
				return m_ToolbarRow.m_ToolbarDock.m_Rows.IndexOf( m_ToolbarRow );
			}			
		}

		/// <summary>
		/// Gets or sets the zero-based index of the preffered row(column) on which the 
		/// toolbar is to be located.
		/// </summary>
		[DefaultValue(-1)]
		[Browsable(false)]
		[Description("Gets or sets the zero-based index of the preffered row(column) on which the " +
			"toolbar is to be located.")]
		public int PrefferedRowIndex
		{			
			set
			{
				if (m_iPrefferedRowIndex == value) return;
				m_iPrefferedRowIndex = value;				
			}
			get
			{
				return m_iPrefferedRowIndex;
			}			
		}	
		#endregion

		#region Restrictions
		/// <summary>
		/// Gets or sets a value whether the toolbar can be hidden 
		/// either by pressing the "Close" command in floating state or by unchecking
		/// the toolbar from the editor.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets a value whether the toolbar can be hidden " +
			"either by pressing the \"Close\" command in floating state or by unchecking " +
			"the toolbar from the editor.")]
		public bool AllowHide
		{
			set
			{
				m_bAllowHide = value;
			}
			get
			{
				return m_bAllowHide;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the toolbar/ group (row) can be deleted at run-time.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets a value whether the toolbar can be deleted at run-time.")]
		public bool AllowDelete
		{
			set
			{
				m_bAllowDelete = value;
			}
			get
			{
				return m_bAllowDelete;
			}
		}

		/// <summary>
		/// Gets or sets a value whether the toolbar can be renamed at run-time.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets a value whether the toolbar can be renamed at run-time.")]
		public bool AllowRename
		{
			set
			{
				m_bAllowRename = value;
			}
			get
			{
				return m_bAllowRename;
			}
		}

		#endregion

		#region Floating

		/// <summary>
		/// Gets or sets the preffered location to use when the toolbar will float
		/// for the first time.
		/// </summary>
		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets the preffered location to use when the toolbar will float " +
			"for the first time.")]
		public Point FloatingLocation
		{
			get 
			{                               
                // While floating, the live window position is reported instead of the stored one.
                if( m_DockStyle == DockStyle.None && Parent != null )
                    return Parent.Location;
                
                return m_FloatLocation;				
			}
			set
			{
				m_FloatLocation	= value;
			}
		}

        private bool ShouldSerializeFloatingLocation()
        {
            // The floating location and size are always serialized while floating, and otherwise
            // only when they are set.
            if( m_DockStyle == DockStyle.None )
                return true;

            return m_FloatLocation != Point.Empty;
        }        

		/// <summary>
		/// Gets or sets the preffered size to use when the toolbar will float
		/// for the first time.
		/// </summary>
		[Category("Nevron.DockingToolbar")]
		[Description("Gets or sets the preffered size to use when the toolbar will float " +
			"for the first time.")]
		public Size FloatingSize
		{		
			get 
			{
				// While floating, the current size is reported.
				if (m_DockStyle == DockStyle.None) return Size;

				return m_FloatSize;
			}
			set
			{
				m_FloatSize	= value;
			}
			
		}

        private bool ShouldSerializeFloatingSize()
        {
            if( m_DockStyle == DockStyle.None )
                return true;

            return m_FloatSize != Size.Empty;
        }
		#endregion
		#endregion
	
		#region INSerializable Members

		/// <summary>
		/// Gets the serialization data to use when serializing
		/// the toolbar.
		/// </summary>
		/// <returns>Serialization data to use when serializing
		/// the toolbar.</returns>
		public virtual NSerializationData GetSerializationData()
		{			
			NDockingToolbarData data = new NDockingToolbarData();
			data.Toolbar = this;
			return data;			
		}

		#endregion

		#region INDockingControl Members

		/// <summary>
		/// Gets the description of the current instance.
		/// </summary>
		[Browsable(false)]
		public string Description
		{	
			get
			{				
				return "Toolbar: " + this.Text;
			}
		}

		#endregion

		#endregion
		#region Private & Internal Methods and Data

		#region Float

		/// <summary>
		/// Makes the current toolbar floating.
		/// </summary>
		/// <param name="pt">Preffered location of the floating toolbar.</param>
		/// <param name="undocking">Setting this flag will force the 
		/// current instance to always make the toolbar floating even if
		/// allow hide is false.</param>
		protected internal virtual void MakeFloating(Point pt , bool undocking)
		{			
			if (m_Manager == null) return;
						
			SizeF oldSize = Size;

			Suspend = true;

			// The docked position is saved before the dock style changes to None, because the save
			// reads the current docked state.
			m_DockedInfo.Save();
			
			m_DockStyle				= DockStyle.None;

			// A floating toolbar always wraps its commands, has no gripper and gets a caption.
			// This has to be set before the close command is created, because that command is only
			// added when the caption flag is set.
			m_CommandLayout				= CommandLayout.HorizontalWrapping;
			m_bShowGrip				= false;
			m_bHasCaption					= true;

			CreateCaptionCommands();
			UpdateCommandVisibility(false);

			// The manager is told about the change before the floating window exists. A value of
			// false is passed while undocking.
			m_Manager.m_Toolbars.UndockToolbar(this,!undocking);

			NFloatingWindow floatingWindow = new NFloatingWindow(m_Manager.m_ParentControl.FindForm() , this);
		
			// A saved floating position wins over the requested point, except while undocking.
			// After that comes the FloatingLocation property, and the point passed in is used only
			// when neither is set.
			if (m_FloatingInfo.m_bHasSavedBounds && !undocking)
			{
				pt	=	m_FloatingInfo.m_Bounds.Location;
				
			}
			else if (m_FloatLocation != Point.Empty)
			{
				pt = m_FloatLocation;
			}
			
			floatingWindow.Show(pt);

			// The grab point is rescaled after the window is shown, because by then the toolbar
			// has its floating size.
			ScaleGrabPoint(oldSize);
			Suspend = false;
		}
		/// <summary>
		/// Makes the current toolbar docked.
		/// </summary>
		/// <param name="restoreRow">Restores the toolbar to
		/// its original row or column.</param>
		protected internal virtual void MakeDocked(bool restoreRow)
		{			
			SizeF oldSize = Size;
			
			// The floating bounds are saved before the window is removed, so the next MakeFloating
			// can reopen the toolbar where it was.
			m_FloatingInfo.Save();
						
			// The parent is assumed to be an NFloatingWindow. The window is hidden first, then the
			// toolbar is detached from it, and only then is the window disposed, so the toolbar
			// itself is not disposed along with it.
			NFloatingWindow floatingWindow = Parent as NFloatingWindow;
			NUser32.ShowWindow(floatingWindow.Handle , NUser32.SW_HIDE);
			floatingWindow.Controls.Remove(this);
			floatingWindow.Dispose();

			m_bHasCaption = false;			

			// The docked state saved by MakeFloating is restored. With restoreRow set to true, the
			// toolbar goes back to its original row or column.
			m_DockedInfo.Restore(restoreRow); 
			
			// Caption commands exist only while floating, so they are removed once the toolbar is
			// docked.
			RemoveCaptionCommands();
			ScaleGrabPoint(oldSize);
		}

		/// <summary>
		/// Drops the toolbar on some dock.
		/// </summary>
		/// <param name="dock">Dock to be dropped upon.</param>
		protected internal virtual void DropOnDock(NToolbarDock dock)
		{		
			if (m_Manager == null) return;
            
            Point pt = dock.PointToClient( MousePosition );

			NToolbarRow row = null;			

			switch(dock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					row = dock.RowAtY(pt.Y, true);
					break;
				case DockStyle.Left:
				case DockStyle.Right:
					row = dock.RowAtX(pt.X, true);
					break;
			}

			// When no row is found under the cursor, a new row is created. It takes the location
			// of the last row, so it starts out next to the existing rows.
			if (row == null)
			{
				row = new NToolbarRow(dock);											
				if (dock.m_Rows.Count > 0)
				{
					NToolbarRow lastRow = dock.m_Rows[dock.m_Rows.Count - 1] as NToolbarRow;
					row.m_Bounds.Location = lastRow.m_Bounds.Location;
				}
                
				dock.AddRow(row);
	
			}
		
			// The insertion index is read from the row before the toolbar is added to it. The dock
			// style is set before the manager call so the toolbar arrives with the dock's
			// orientation.
			int index = row.GetDropIndex();		
			
            m_DockStyle = dock.Dock;
			m_Manager.m_Toolbars.DockToolbar(dock , this , row , false );
			m_ToolbarRow.MoveToolbar(this , index);	
		}
		#endregion

		#region Docking

		/// <summary>
		/// Updates the row of the toolbar.
		/// </summary>
		/// <param name="previousSize">previous toolbar size</param>
		internal void UpdateRow(Size previousSize)
		{
			if (m_ToolbarRow == null || m_DockStyle == DockStyle.None)
				return;

			bool update = false;

			switch(m_ToolbarRow.m_ToolbarDock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					update = !(previousSize.Height == Height);
					break;
				case DockStyle.Left:
				case DockStyle.Right:
					update = !(previousSize.Width == Width);						
					break;
			}

			if (!update)
				return;

			m_ToolbarRow.m_ToolbarDock.UpdateRows(false);
		}		
		internal void ScaleGrabPoint(SizeF previousSize)
		{
			float fX = m_GrabPoint.X;
			float fY = m_GrabPoint.Y;

			// Scales the drag grab point from the old size into the new one so the cursor keeps
			// the same relative position on the toolbar. Example: a grab at X 50 on a 200 wide
			// toolbar gives 0.25; on a 120 wide toolbar it becomes X 30. A zero old width or
			// height gives infinity or NaN, and the clamps below bound only the finite results.
			float fRelX = fX/previousSize.Width;
			float fRelY = fY/previousSize.Height;

			// The names are swapped: fHeight holds the new Width and fWidth holds the new Height.
			// The products below are still X against width and Y against height.
			float fHeight	= Width;
			float fWidth	= Height;

			float fOX = fHeight * fRelX;
			float fOY = fWidth * fRelY;

			int OX = (int)Math.Floor(fOX);
			int OY = (int)Math.Floor(fOY);

			// Clamps the scaled grab point into the range 0 to the current width and height.
			OX = Math.Min(Width , OX);
			OX = Math.Max(0 , OX);

			OY = Math.Min(Height , OY);
			OY = Math.Max(0 , OY);

			m_GrabPoint.X = OX;
			m_GrabPoint.Y = OY;
		}
		#endregion

		#region Pendant

		/// <summary>
		/// Changes visibility to all consisting toolbar commands when docking/ floating styles change
		/// </summary>		
		internal void UpdateCommandVisibility(bool docked)
		{
			ArrayList commands = m_Commands.GetCommands(CommandMeaning.Default,true);
			
			foreach(NCommand command in commands)
			{				
				command.SetVisibility(command.m_Properties.m_bVisible , false);
			}

			if (m_bHasPendantCommand)
			{
				m_PendantCommand.ResetHiddenState();
			}
		}
		/// <summary>
		/// Deletes the caption commands.
		/// </summary>
		internal virtual void RemoveCaptionCommands()
		{
			NCommand command;
			// The loop runs backwards because disposing a command can remove it from the
			// collection, which would shift later indices.
			for(int i=m_Commands.Count - 1;i>=0;i--)
			{
				command = m_Commands[i];
				if (command.m_CommandType == CommandMeaning.Caption)
				{
					command.Dispose();
				}
			}
		}
		/// <summary>
		/// Creates the pendant command.
		/// </summary>
		internal virtual void CreateCaptionCommands()
		{
			
			// The close command is created only when there is a caption and hiding is allowed.
			// With AllowHide set to false, a floating toolbar has no close button.
			if (!m_bHasCaption || !m_bAllowHide) return;

			NCaptionCloseCommand closeCommand = new NCaptionCloseCommand();
			
			#region Pendant Command is Loading
			closeCommand.m_Properties.m_sText = "r";
			#endregion
			
			closeCommand.Click += new CommandEventHandler(OnCloseCommandClick);
			m_Commands.Add(closeCommand);

		}
		/// <summary>
		/// Closes the toolbar.
		/// </summary>
		/// <param name="sender"><see cref="NCommand"/> object on which a Close
		/// message has occured.</param>
		/// <param name="e">Proper <see cref="CommandEventArgs"/></param>
		private void OnCloseCommandClick(object sender, CommandEventArgs e)
		{    
			Visible = false;
		}		
		#endregion

		#region Docking
		/// <summary>
		/// Sets the toolbar dock.
		/// </summary>
		/// <param name="style"></param>
		internal void SetBaseDock(DockStyle style)
		{
			base.Dock = style;
		}

		#endregion

		/// <summary>
		/// Processes a mnemonic.
		/// </summary>
		/// <param name="ch">Mnemonic char.</param>
		internal bool HandleMnemonic(char ch)
		{
			return ProcessMnemonic(ch);
		}		
		/// <summary>
		/// Updates the toolbar region.
		/// </summary>
		protected internal virtual void UpdateRegion()
		{
			Rectangle r = ClientRectangle;

			GraphicsPath p = new GraphicsPath();

			if (m_DockStyle == DockStyle.None)
			{
				p.AddRectangle(r);
			}
			else
			{

				switch (m_DockStyle)
				{
					case DockStyle.Top:
					case DockStyle.Bottom:
						// Builds an outline with the corners cut by about 2 pixels.
						p.AddLine(r.Left,r.Top + 2, r.Left, r.Bottom - 3);
						p.AddLine(r.Left, r.Bottom - 3, r.Left+2, r.Bottom);
						p.AddLine(r.Left + 2, r.Bottom, r.Right - 2, r.Bottom);
						p.AddLine(r.Right - 2, r.Bottom , r.Right, r.Bottom - 3);
						p.AddLine(r.Right, r.Bottom - 2,r.Right,r.Top + 2);
						p.AddLine(r.Right,r.Top + 2, r.Right - 1,r.Top);
						p.AddLine(r.Right - 1,r.Top, r.Left + 2, r.Top);
						p.AddLine(r.Left + 2,r.Top,r.Left,r.Top+2);
						break;
					case DockStyle.Left:
					case DockStyle.Right:
						p.AddLine(r.Left,r.Top + 2, r.Left, r.Bottom - 2);
						p.AddLine(r.Left, r.Bottom - 2, r.Left+2, r.Bottom);
						p.AddLine(r.Left + 2, r.Bottom, r.Right - 2, r.Bottom);
						p.AddLine(r.Right - 2, r.Bottom , r.Right, r.Bottom - 2);
						p.AddLine(r.Right, r.Bottom - 2,r.Right,r.Top + 2);
						p.AddLine(r.Right,r.Top + 2, r.Right - 2,r.Top);
						p.AddLine(r.Right - 1,r.Top, r.Left + 2, r.Top);
						p.AddLine(r.Left + 2,r.Top,r.Left,r.Top+2);
						break;
				}
			}
			Region = new Region(p);
		}	
		/// <summary>
		/// Updates the floating window caption.
		/// </summary>
		internal virtual void UpdatePendantCommand()
		{
			// The caption is updated only when the pendant command is present in the toolbar's
			// commands.
			if (m_PendantCommand == null || !m_Commands.Contains(m_PendantCommand)) return;
			
			m_PendantCommand.SetLocation(Point.Empty);
			m_PendantCommand.UpdatePath();
		}
		/// <summary>
		/// Moves the toolbar to the specified
		/// dock style, if the current instance
		/// is registered by the Docking Manager.
		/// </summary>
		/// <param name="style"><see cref="DockStyle"/> to use when moving the toolbar.</param>
		internal void MoveToDock(DockStyle style)
		{
			// Fill is always rejected. None routes to floating, and only if CanFloat allows it.
			// Each edge is refused when its CanDockXXX flag is false.
			switch (style)
			{
				case DockStyle.Fill:
					MessageBox.Show("DockStyle.Fill is not accepted!");
					return;				
				case DockStyle.None:
					if (!m_bCanFloat) return;
					MakeFloating(MousePosition, false);
					return;								
				case DockStyle.Top:
					if (!m_bCanDockTop) return;
					break;									
				case DockStyle.Bottom:
					if (!m_bCanDockBottom) return;
					break;									
				case DockStyle.Left:
					if (!m_bCanDockLeft) return;
					break;									
				case DockStyle.Right:
					if (!m_bCanDockRight) return;
					break;									
			}

			// The dock style is stored before the membership check. An unregistered toolbar keeps
			// the new value without moving.
			// A floating toolbar leaves its floating window first.
			if (Parent is NFloatingWindow)
			{
				MakeDocked(false); 							
			}
			m_DockStyle = style;
			if (m_Manager.m_Toolbars.IndexOf(this) == -1) return;

			// Removing and then re-adding the toolbar makes the manager place it on the dock that
			// matches the new style.
			m_Manager.m_Toolbars.Remove(this);					
			m_Manager.m_Toolbars.Add(this);
		}

		#endregion
		#region Hacked Properties

		/// <summary>
		/// AutoSize is hacked.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]		
		public override bool AutoSize
		{			
			// The value is ignored. The toolbar always sizes itself.
			set
			{}
			get
			{
				return true;
			}

		}
		/// <summary>
		/// CommandLayout is hacked.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]		
		public override CommandLayout CommandLayout
		{			
			// The value is ignored. Layout is set internally by the docking and floating code.
			set
			{}
			get
			{
				return base.CommandLayout;
			}

		}
		#endregion
	}
}
