using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Option button whose drop-down hosts any control. Enter or Escape closes it and set
	/// DialogResult.
	/// </summary>
	[ToolboxBitmap(typeof(NControlDropDownButton), "Resources.ToolboxBitmaps.NControlDropDownButton.bmp")]
	[DesignerAttribute(typeof(NControlDesigner))]
	[DefaultProperty("DropDownControl")]
	[DefaultEvent("CloseDropDown")]
	[LicenseProvider(typeof(NLicenseProvider))]
	public class NControlDropDownButton : NOptionButton
	{
		#region Constructor
		public NControlDropDownButton() : base()
		{
			// The menu is created eagerly here because the overridden Commands throws and cannot
			// create it lazily.
			m_ContextMenu = this.CreateMenuCore();
			m_ContextMenu.m_KeyboardHook.KeyDown += new KeyEventHandler(this.OnContextMenuKeyDown);

			m_ContextMenu.m_Info.m_bShowBorderWhenInactive         = false;
			m_ContextMenu.m_Info.m_bNeedFocus          = false;
            
			m_DropDownCommand = new NControlHostCommand();
		
			// The hosted control gets the mouse input, and clicks do not toggle a checked state.
			m_DropDownCommand.AutoReleaseOnClose = true;
			m_DropDownCommand.m_Info.m_bCancelsMouseInput = false;
			m_DropDownCommand.m_Info.m_bAutoCheckOnClick = false;

			m_ContextMenu.Commands.Add(m_DropDownCommand);

			m_bAcceptReturn		= true;
			m_bAcceptEscape		= true;	

			//set the current state
			this.DialogResult	= DialogResult.No;
		}
		#endregion

		#region Private Members
		internal Control				m_DropDownControl;
		internal NControlHostCommand	m_DropDownCommand;
		internal bool					m_bAcceptReturn;
		internal bool					m_bAcceptEscape;
		#endregion

		#region Properties
		/// <summary>
		/// Gets the commands to be displayed by the drop-down menu.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override NCommandCollection Commands 
		{
			get{throw new ArgumentException("You have no access to the Commands collection of the predefined NControlDropDownButton.");}
		}
		/// <summary>
		/// Gets or sets the control to be displayed
		/// </summary>
		[Category("Nevron.DropDownControlButton")]
		[Description("Gets or sets the Control to be displayed in the drop-down portion of the button.")]
		[DefaultValue(null)]
		public Control DropDownControl
		{
			get{return m_DropDownControl;}
			set
			{
				//same control
				if (m_DropDownControl == value)
					return;

				//try to add a Top-Level form
				if (value is Form && ((Form)value).TopLevel) 
				{
					throw new ArgumentException("You may not drop-down a top-level Form.");
				}
				
				//try to add ourselves - RecursionOverflow
				if (value == this || value == this.Parent)
					return;

				//release the previous one
				this.ReleaseDropDownControl();

				m_DropDownControl = value;

				//if we are in the designer, do not do anything else
				if (this.DesignMode || m_DropDownControl == null) 
					return;

				//assign
				this.AssignDropDownControl();
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether by pressing the "Return" key the 
		/// button will close its drop-down part
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.DropDownControlButton")]
		[Description("Gets or sets a value indicating whether by pressing the \"Return\" key the button will close its drop-down part")]
		public bool AcceptReturn
		{
			get{return m_bAcceptReturn;}
			set{m_bAcceptReturn = value;}
		}
		/// <summary>
		/// Gets or sets a value indicating whether by pressing the "Escape" key the button
		/// will close its drop-down part
		/// </summary>
		[Category("Nevron.DropDownControlButton")]
		[Description("Gets or sets a value indicating whether by pressing the \"Escape\" key the button will close its drop-down part")]
		[DefaultValue(true)]
		public bool AcceptEscape
		{
			get{return m_bAcceptEscape;}
			set{m_bAcceptEscape = value;}
		}
		#endregion
		
		#region Methods
		#region Overloaded
		protected internal override bool CanDropDown()
		{
			// Without a hosted control there is nothing to drop down.
			if (m_DropDownControl == null) 
				  return false;

			//call base classe functionality
			return base.CanDropDown();
		}
		protected internal override void DropDown()
		{
			//reset the dialog result
			this.DialogResult	= DialogResult.No;

			//call base
			base.DropDown();
		}
		#endregion
		#region Protected Virtuals
		protected virtual void AssignDropDownControl()
		{
			if (m_DropDownControl == null) return;

			//assign
			m_DropDownCommand.SetControl(m_DropDownControl);

			m_DropDownCommand.Width = m_DropDownControl.Width;
			m_DropDownCommand.Height = m_DropDownControl.Height;

			// Moving the control into the menu raises ParentChanged. The handler is attached only
			// afterwards, so that first move is not handled twice.
			m_DropDownControl.Parent = m_ContextMenu.m_Menu;

			//subscribe for events
			m_DropDownControl.ParentChanged += new EventHandler(this.OnDropDownControlParentChanged);
			m_DropDownControl.SizeChanged += new EventHandler(this.OnDropDownControlSizeChanged);
		}
		protected virtual void ReleaseDropDownControl()
		{
			if (m_DropDownControl == null) return;

			//release
			m_DropDownCommand.ReleaseControl();

			//unsubscribe from events
			m_DropDownControl.ParentChanged -= new EventHandler(this.OnDropDownControlParentChanged);
			m_DropDownControl.SizeChanged -= new EventHandler(this.OnDropDownControlSizeChanged);

			// Detaches the control from the menu. Handlers are removed first, so
			// OnDropDownControlParentChanged does not pull it back in.
			m_DropDownControl.Parent = null;
			m_DropDownControl = null;
		}
		protected virtual void OnDropDownControlParentChanged(object sender, EventArgs e)
		{
			// Any re-parenting of the control elsewhere is undone while it is assigned.
			if (m_DropDownControl.Parent != m_ContextMenu.m_Menu)
				m_DropDownControl.Parent = m_ContextMenu.m_Menu;
		}
		protected virtual void OnDropDownControlSizeChanged(object sender, EventArgs e)
		{
			//if there is not drop-down control
			if (m_DropDownControl == null) 
  				  return;
		
			Size size = m_DropDownControl.Size;

			// Keeps the host command sized to the control.
			m_DropDownCommand.Width = size.Width;
			m_DropDownCommand.Height= size.Height;
		}
		protected virtual void OnContextMenuKeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Enter:
				{
					// When AcceptReturn is off, Enter is passed on unhandled and the result is not
					// changed.
					if (!m_bAcceptReturn) return;

					m_ContextMenu.ExitLoop();

					e.Handled		= true;
					this.DialogResult	= DialogResult.OK;
					break;
				}
				case Keys.Escape:
				{					
					// Escape is always consumed and always sets Cancel, even when AcceptEscape is
					// off and the menu stays open.
					if (m_bAcceptEscape) 
						m_ContextMenu.ExitLoop();
	
					e.Handled = true;
					this.DialogResult = DialogResult.Cancel;
					break;
				}
			}
		}
		#endregion
		#endregion
	}
}
