/*
 * Adds an arrow (or "...") area to NButton and routes clicks to either a normal click or an
 * options action. OnClick picks the route, and ShowOptions dispatches on Mode. Modal mode calls
 * ShowModal, which subclasses override. DropDown mode marks the button pressed and shows an
 * NContextMenu below it; the menu is created lazily from the Commands getter. m_bDroppedDown is
 * set while the menu is open. It blocks a second drop-down, suppresses base mouse-up and
 * mouse-leave handling, and lets either HideOptions or the end of DropDown, whichever runs first,
 * restore the state and raise CloseDropDown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using Nevron.Utility;


namespace Nevron.UI.WinForm.Controls
{
	[DesignerAttribute(typeof(NControlDesigner))]
	[ToolboxBitmap(typeof(NOptionButton), "Resources.ToolboxBitmaps.NOptionButton.bmp")]
	[LicenseProvider(typeof(NLicenseProvider))]
	public class NOptionButton : NButton
	{
		#region Constructor
		public NOptionButton()
		{
			// Init members
			m_Mode				= OptionButtonMode.DropDown;
			// With the arrow shown, only clicks on the arrow open the options; clicks elsewhere
			// act as a normal button click.
			m_bArrowClickOptions= true;
			// Differs from the DefaultValue(16) declared on ArrowWidth, so the designer treats 14
			// as a changed value and writes it.
			m_iArrowWidth		= 14;
			m_bShowArrow		= true;
		}
		#endregion

		#region Predefined Events
		private static readonly object EventArrowClick = new object();
		private static readonly object EventCloseDropDown = new object();
		private static readonly object EventCommandClick = new object();
		#endregion

		#region Private Members
		[NCloneableField] protected internal int				m_iArrowWidth;
		[NCloneableField] protected internal OptionButtonMode	m_Mode;
		protected internal NContextMenu							m_ContextMenu;
		[NCloneableField] protected internal bool				m_bArrowClickOptions;
		[NCloneableField] protected internal bool				m_bShowArrow;
		/// <summary>
		/// True from just before the menu is shown until HideOptions runs or DropDown finishes
		/// after Show returns.
		/// </summary>
		protected internal bool									m_bDroppedDown;
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the mode for the button
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DefaultValue(OptionButtonMode.DropDown)]
		[Category("Nevron.OptionButton")]
		[Description("Gets or sets the mode for the NOptionButton.")]
		public virtual OptionButtonMode Mode
		{
			get{return m_Mode;}
			set
			{
				m_Mode = value;
				// Repaints because Mode decides whether DrawArrow draws an arrow or dots.
				this.Refresh();
			}
		}
		/// <summary>
		/// Gets the commands to be displayed by the drop-down menu.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Nevron.OptionButton")]
		[Description("Gets the commands to be displayed by the drop-down menu.")]
		public virtual NCommandCollection Commands
		{
			get
			{
				// Creates the menu on first access, so merely reading Commands in the designer
				// creates a menu.
				if (m_ContextMenu == null)
					m_ContextMenu = this.CreateMenuCore();

				return m_ContextMenu.Commands;
			}
		}
		/// <summary>
		/// Gets or sets the width oft he arrow part of the button
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DefaultValue(16)]
		[Category("Nevron.OptionButton")]
		[Description("Gets or sets the width of the arrow part of the NOptionButton.")]
		public int ArrowWidth
		{
			get{return m_iArrowWidth;}
			set
			{
				// The lower clamp runs first and the upper one second. With Width 40, 5 becomes 10
				// and 50 becomes 30. With Width 15, any value ends as 5, because the upper bound
				// wins.
				if (value < 10) 
					value = 10;

				if (value > this.Width - 10) 
					value = this.Width - 10;

				m_iArrowWidth = value;
				this.Refresh();
			}
		}
		/// <summary>
		/// Gets the rectangle occupied by the arrow part of the button.
		/// </summary>
		[Browsable(false)]
		public Rectangle ArrowRect
		{
			get
			{
				// Returns Empty when no arrow is shown, so OnClick never sees a click as being on
				// the arrow.
				if (!m_bShowArrow)
					return Rectangle.Empty;

				Rectangle rect = this.GetArrowRect();
				// Grows the rectangle to the full height for hit-testing. For example, with Height
				// 24 and a width of 14, (W−16, 5, 14, 14) becomes (W−16, 0, 14, 24).
				rect.Inflate(0, 5);
				return rect;
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether the button will expose its functionality
		/// only when the user clicks the arrow rect
		/// </summary>
		[NRunTimeBrowsable(true)]
		[Category("Nevron.OptionButton")]
		[Description("Gets or sets a value indicating whether the NOptionButton will expose its functionality only when the user clicks the arrow rect.")]
		[DefaultValue(true)]
		public bool ArrowClickOptions
		{
			get{return m_bArrowClickOptions;}
			set
			{
				m_bArrowClickOptions = value;
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether the NOptionButton will display 
		/// arrow or dots
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DefaultValue(true)]
		[Description("Gets or sets a value indicating whether the NOptionButton will display arrow or dots.")]
		[Category("Nevron.OptionButton")]
		public bool ShowArrow
		{
			get{return m_bShowArrow;}
			set
			{
				m_bShowArrow = value;
				this.Refresh();
			}
		}
		#endregion

		#region Events
		/// <summary>
		/// Occurs when the user clicks the ArrowRect of the NOptionButton.
		/// </summary>
		[Category("Nevron.OptionButton")]
		[Description("Occurs when the user clicks the ArrowRect of the NOptionButton.")]
		public event EventHandler ArrowClick
		{
			add{this.Events.AddHandler(EventArrowClick, value);}
			remove{this.Events.RemoveHandler(EventArrowClick, value);}
		}
		/// <summary>
		/// Occurs when the user a command from the Commands collection of the NOptionButton.
		/// This event is available only for OptionButtonMode.DropDown.
		/// </summary>
		[Description("Occurs when the user clicks a command from the Commands collection of the NOptionButton. This event is available only for OptionButtonMode.DropDown.")]
		[Category("Nevron.OptionButton")]
		public event CommandEventHandler CommandClick
		{
			add{Events.AddHandler(EventCommandClick, value);}
			remove{Events.RemoveHandler(EventCommandClick, value);}
		}
		/// <summary>
		/// Fired when the NOptionButton closes its drop-down part(available 
		/// only for OptionButtonMode.DropDown.
		/// </summary>
		[Description("Fired when the NOptionButton closes its drop-down part(available only for OptionButtonMode.DropDown.")]
		[Category("Nevron.OptionButton")]
		public event EventHandler CloseDropDown
		{
			add{this.Events.AddHandler(EventCloseDropDown, value);}
			remove{this.Events.RemoveHandler(EventCloseDropDown, value);}
		}
		#endregion

		#region Public Methods
		public virtual void ShowOptions()
		{
			switch (m_Mode)
			{
				case OptionButtonMode.Modal:
					{
						this.ShowModal();
						break;
					}

				case OptionButtonMode.DropDown:
					{
						// Ignores repeated requests while the menu is already open.
						if (m_bDroppedDown) 
							  return;
      
						m_Info.m_bDropDownVisible = true;
						// Sets the pressed state before DropDown so the button and arrow are drawn
						// pressed while the menu is open.
						m_Info.SetState(InteractiveState.Pressed);

						this.DropDown();
						break;
					}
			}
		}
		public virtual void HideOptions()
		{
			// Does nothing unless a drop-down is open.
			if (!m_bDroppedDown) return;

			// Ends the menu's loop so that Show inside DropDown returns.
			m_ContextMenu.ExitLoop();

			// Clears the flag before DropDown resumes, so its check after Show returns early and
			// CloseDropDown is raised only once, here.
			m_bDroppedDown = false;
			m_Info.m_bDropDownVisible = false;
			m_Info.SetState(InteractiveState.Hovered);

			this.OnCloseDropDown();
		}
		#endregion

		#region Protected Virtuals
		protected internal virtual Rectangle GetArrowRect()
		{
			 
			// Example: with a client width of 80, Height 24 and m_iArrowWidth 14, the result is
			// (64, 5, 14, 14). The height uses Height, not the client height.
			Rectangle rect		= this.ClientRectangle;
			
			//define the area into which the arrow will be drawn
			Rectangle rectArrow	= new Rectangle(rect.Width - m_iArrowWidth - 2, 5, 
				m_iArrowWidth, this.Height - 10);

			return rectArrow;
		}
		protected internal virtual void OnArrowClick()
		{
			EventHandler handler = (EventHandler)(Events[EventArrowClick]);

			if (handler != null)
				handler(this, EventArgs.Empty);
		}
		protected internal virtual void OnCloseDropDown()
		{
			EventHandler handler = (EventHandler)(Events[EventCloseDropDown]);

			if (handler != null)
				handler(this, EventArgs.Empty);
		}
		protected internal virtual void OnCommandClick(CommandEventArgs e)
		{
			CommandEventHandler handler = (CommandEventHandler)(Events[EventCommandClick]);
			
			if (handler != null)
				handler(this, e);
		}
		protected internal virtual void DrawArrow(Graphics g)
		{
			//set drawing region
			Rectangle ClientRect = this.ClientRectangle;
			// Clips drawing to the client area so the arrow can never paint outside the control.
			g.SetClip(ClientRect);

			//prepare rectangle that defines where the arrow should be drawn
			Rectangle ArrowRect = GetArrowRect();

			bool bShiftArrow = m_Renderer.m_Palette.m_ButtonStylePalette == ButtonStylePalette.Flat ||
				m_Renderer.m_Palette.m_Style3D == Style3D.Light3D;

			bShiftArrow = bShiftArrow && m_Info.m_State == InteractiveState.Pressed;

			if (bShiftArrow) 
	 			  ArrowRect.Offset(1, 1);

			//draw arrow part border
			m_Renderer.m_Pen.Color = m_Renderer.m_Palette.m_ColorTable.m_ButtonDisabledDark.Dark;
			// Draws a dark line with a lighter line one pixel right and one pixel lower, forming a
			// separator left of the arrow area.
			g.DrawLine(m_Renderer.m_Pen, ArrowRect.Left - 3, ArrowRect.Top, ArrowRect.Left - 3, ArrowRect.Bottom - 1);

			m_Renderer.m_Pen.Color = m_Renderer.m_Palette.m_ColorTable.m_ButtonLogicalBorderLightColor.LightLight;
			g.DrawLine(m_Renderer.m_Pen, ArrowRect.Left - 2, ArrowRect.Top + 1, ArrowRect.Left - 2, ArrowRect.Bottom);

			//select brush
			switch(m_Info.m_State)
			{
				case InteractiveState.Default:
				{
					m_Renderer.m_Brush.Color = this.Enabled ? 
						m_Renderer.m_Palette.m_ColorTable.m_ButtonDefaultText.Color : 
						m_Renderer.m_Palette.m_ColorTable.m_ButtonDefaultText.GetGrayed(-100);
					break;
				}
				case InteractiveState.Hovered:
				case InteractiveState.Pressed:
				{
					m_Renderer.m_Brush.Color = m_Renderer.m_Palette.m_ColorTable.m_ButtonHoveredBack.Color;

					if (m_Renderer.m_Palette.m_ButtonStylePalette == ButtonStylePalette.Flat) 
 						  m_Renderer.m_Brush.Color = m_Renderer.m_Palette.m_ColorTable.m_ButtonDefaultText.Color;
							
					break;
				}
			}

			//define dot size
			int iSmallArrowWidth	= 6;
			int iSmallArrowHeight	= 3;

			// Example for DropDown mode: ArrowRect (64, 5, 14, 14) gives x = 64 + 4 − 1 = 67 and y
			// = 5 + 11/2 = 10 (integer division), so the arrow is drawn at (67, 10, 6, 3).
			switch(m_Mode)
			{
				case OptionButtonMode.DropDown:
				{
					//small arrow
					ArrowRect = new Rectangle(ArrowRect.Left + (ArrowRect.Width - iSmallArrowWidth) / 2 - 1, 
						ArrowRect.Top + (ArrowRect.Height - iSmallArrowHeight) / 2, iSmallArrowWidth, iSmallArrowHeight);

					NUIRenderer.DrawArrow(g, ArrowRect, Direction.Bottom, m_Renderer.m_Brush.Color, true);
					break;
				}
				case OptionButtonMode.Modal:
				{
					//dots
					g.DrawString("...", this.Font, m_Renderer.m_Brush, ArrowRect, m_Renderer.m_TextStringFormat);
					break;
				}
			}
		}
		protected internal virtual bool CanDropDown()
		{
			if (m_ContextMenu == null)
				  return false;

			//don't allow dropping down twice
			if (m_bDroppedDown) 
				  return false;

			return true;
		}
		protected internal virtual void DropDown()
		{
			// CanDropDown is virtual, so subclasses can add conditions, such as requiring a
			// drop-down control.
			if (!this.CanDropDown()) 
				  return;

			//add to message filtering list
			if (!m_ContextMenu.m_Messenger.m_WindowFilter.Contains(this.Handle))
				  m_ContextMenu.m_Messenger.m_WindowFilter.Add(this.Handle);				

			//cancel our mouse capturing
			this.Capture = false;

			//define location
			Point location	= this.Parent.PointToScreen(this.Location);
			// Places the menu one pixel below the button's bottom edge, in screen coordinates.
			location.Y	   += this.Height + 1;
		
			m_ContextMenu.m_Renderer.m_Palette.Copy(m_Renderer.m_Palette);

			// Set before Show, so if Show returns with the flag still true, HideOptions has not
			// run and the cleanup below must restore the state and raise CloseDropDown.
			m_bDroppedDown = true;
			m_ContextMenu.Show(location);
			if (!m_bDroppedDown)
				  return;
			m_bDroppedDown = false;

			m_Info.m_bDropDownVisible = false;
			m_Info.SetState(InteractiveState.Hovered);

			OnCloseDropDown();
		}
		/// <summary>
		/// Has no body here, so Modal mode does nothing unless a subclass overrides this method.
		/// </summary>
		protected internal virtual void ShowModal()
		{
		}
		protected internal virtual NContextMenu CreateMenuCore()
		{
			NContextMenu menu = new NContextMenu();
			// Forwards command clicks from the menu to this button's CommandClick event.
			menu.CommandClick += new CommandEventHandler(OnContextMenuCommandClick);

			//add to filter
			menu.m_Messenger.m_WindowFilter.Add(this.Handle);

			return menu;
		}
		#region Overloaded
		public override void UpdateFrom(object from)
		{
			base.UpdateFrom(from);

			// Throws InvalidCastException if the source is not an NOptionButton.
			NOptionButton button = (NOptionButton)from;

			//update drop-down
			if (button.m_ContextMenu == null) 
				return;

			// Disposes the current commands from last to first, clears the collection, and then
			// adds a clone of each source command.
			for (int i = this.Commands.Count-1; i >= 0; i --) 
				this.Commands[i].Dispose();

			this.Commands.Clear();

			foreach(NCommand command in button.Commands)
  				this.Commands.Add(command.Clone() as NCommand);
		}
		protected override void OnClick(EventArgs e)
		{
			// Clears the drop-down visual flag at the start of every click; ShowOptions sets it
			// again if the menu opens.
			m_Info.m_bDropDownVisible = false;

			Rectangle rect	= this.ArrowRect;
			Point mouse		= this.PointToClient(Control.MousePosition);
			bool bIsOnArrow	= rect.Contains(mouse);

			// A click on the arrow always raises ArrowClick, and then falls through to ShowOptions
			// rather than base.OnClick.
			if (bIsOnArrow) 
				  this.OnArrowClick();
				
			// Only an off-arrow click, with the arrow shown and ArrowClickOptions on, is treated
			// as a normal click. With ArrowClickOptions off or no arrow, every click opens the
			// options.
			if (m_bShowArrow && m_bArrowClickOptions && !bIsOnArrow)
			{
				base.OnClick(e);
				return;
			}

			this.ShowOptions();
		}
		protected override NButtonBaseInfo CreateButtonInfo()
		{
			// NOptionButtonInfo narrows the paint rectangle so the base drawing leaves room for
			// the arrow.
			return new NOptionButtonInfo(this);
		}
		protected override void OnMouseLeave(EventArgs e)
		{
			// While the menu is open, the base leave handling is skipped, so the pressed state set
			// by ShowOptions is not changed.
			if (m_bDroppedDown)
			{
				return;
			}
			base.OnMouseLeave(e);
		}
		protected override void OnMouseUp(MouseEventArgs e)
		{
			// Likewise skips base mouse-up handling while the menu is open.
			if (m_bDroppedDown)
			{
				return;
			}
			base.OnMouseUp(e);
		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && m_ContextMenu != null) m_ContextMenu.Dispose();

			base.Dispose(disposing);
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			// Draws the arrow after the base button, so it appears on top of the button.
			base.OnPaint(e);

			if (m_bShowArrow) DrawArrow(e.Graphics);
		}
		#endregion
		#endregion

		#region Private Event Handlers
		private void OnContextMenuCommandClick(object sender, CommandEventArgs e)
		{
			// Gives subclasses one virtual hook, OnCommandClick, for menu command clicks.
			this.OnCommandClick(e);
		}
		#endregion
	}
}
