using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using Nevron.Utility;
using Nevron.UI;
using Nevron.UI.WinForm.Design;


namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a replacement for the StatusBar.
	/// </summary>
	[ToolboxBitmap(typeof(NStatusBar),"Resources.ToolboxBitmaps.NStatusBar.bmp")]
	[LicenseProvider(typeof(ControlLicenseProviderEx))]
	public class NStatusBar : StatusBar, INRendererProvider, INPaletteProvider, INImageListProvider
	{	
		#region Constructors and the Intiailizer
		/// <summary>
		/// NStatusBar constructor.
		/// </summary>
		public NStatusBar()
		{
			// Validates the license before any state is built, so an invalid license fails
			// construction early.
			LicenseManager.IsValid(this.GetType());
		
			// The panel collection must exist before ShowPanels and layout code touch Panels.
			this.m_arrPanels			= new NStatusBarPanelCollection(this);
				
			// User painting with double buffering and painting only in WM_PAINT lets OnPaint and
			// OnPaintBackground take over all drawing from the native status bar without flicker.
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			
			this.ShowPanels = true;

			// create default renderer
			this.m_Renderer = this.CreateRendererCore();
			
			// set the background color
			this.UpdateBackColor();

			this.m_bLoaded				= false;
			this.m_Separators			= false;
			this.m_GripperStyle			= GripperStyle.Automatic;
		}
		#endregion

		/// <summary>
		/// Applies the specified palette to the status bar and its child controls.
		/// </summary>
		/// <param name="palette">The palette to apply.</param>
		public virtual void ApplyPalette(NPalette palette)
		{
			if (palette != null)
			{
				// A null palette skips the copy but still refreshes the back colour, child
				// controls and painting from the current palette.
				this.m_Renderer.m_Palette.Copy(palette);
			}

			this.UpdateBackColor();

			// Child controls are updated after the palette copy so they take the new colours.
			NUIManager.UpdateChildControls(this, this.m_Renderer.m_Palette);

			this.Invalidate(true);
		}
		#region INRendererProvider implementation

		/// <summary>
		/// Gets or sets the renderer used by the NStatusBar.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual NUIRenderer Renderer
		{
			get
			{
				return this.m_Renderer;
			}
			set
			{
				// cast internal
				if (!(value is NStatusBarRenderer))
				{
					throw new ArgumentException("You may assign only a valid NStatusRenderer to a NStatusBar."); 
				}

				// set the new palette and attach the previous palette to the both
				value.m_Palette.Copy(this.m_Renderer.m_Palette);
				value.m_Palette.m_PaletteInheritance = this.m_Renderer.m_Palette.m_PaletteInheritance;
				
				// set the new renderer
				this.m_Renderer = (NStatusBarRenderer)value ;
				this.m_Renderer.m_Parent = this ;
		
				// refresh the control
				this.Refresh();
			}
		}

		#endregion

        #region INPaletteProvider Implementation

        /// <summary>
		/// Gets or sets the NPalette used to render the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NRunTimeBrowsable(true)]
		[Category("Nevron.PaletteProvider"), Description("Gets or sets the NPalette used to render the control.")]
		public NPalette Palette
		{
			get
			{
				return this.m_Renderer.m_Palette;
			}
			set
			{
				// Null is rejected because the getter, painting and BackColor all dereference the
				// palette.
				if (value == null)
				{
					throw new ArgumentException("You may not assign null as Palette.");
				}
				// attach the previous palette to the new one, so the inheritance works fine
				value.m_PaletteInheritance = this.m_Renderer.m_Palette.m_PaletteInheritance;
				
				// set the new palette
				this.m_Renderer.m_Palette = value;
		
				// refresh the control
				this.Refresh();
			}
		}

		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette change.
		/// </summary>
		[Category("Nevron.PaletteProvider"), DefaultValue(PaletteInheritance.All)]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return this.Palette.m_PaletteInheritance;
			}
			set
			{
				this.Palette.m_PaletteInheritance = value;
			}
		}
		
		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool			ShouldSerializePalette()
		{
			return this.m_Renderer.m_Palette.ShouldSerialize();
		}

        #endregion

		/// <summary>
		/// Factory method that creates a NStatusBarRenderer.
		/// </summary>
		protected virtual NStatusBarRenderer CreateRendererCore()
		{
			return new NStatusBarRenderer(this);
		}

		#region Properties (presentation realted)

		/// <summary>
		/// Gets or sets the ImageList that contains the images to be displayed by panels.
		/// </summary>
		[DefaultValue(null), Category("Nevron.StatusBar"), Description("Gets or sets the ImageList that contains the images to be displayed by panels.")]
		public ImageList					ImageList
		{
			get
			{
				return this.m_ImageList ;
			}
			set
			{
				if(this.m_ImageList == value)
					return;

				this.m_ImageList = value ;

				this.Refresh();
			}
		}

		/// <summary>
		/// Gets the collection of NStatusBarPanel objects for the NStatusBar control.
		/// </summary>
		[Description("Gets the collection of NStatusBarPanel objects for the NStatusBar control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Nevron.StatusBar")]
		public new NStatusBarPanelCollection	Panels
		{
			get
			{
				return this.m_arrPanels;
			}
		}

		/// <summary>
		/// Gets or sets the appearance of the sizing grip.
		/// </summary>
		[DefaultValue(GripperStyle.Automatic), Category("Nevron.StatusBar"), Description("Gets or sets the appearance of the sizing grip.")]
		public GripperStyle					GripperStyle
		{
			get
			{
				return this.m_GripperStyle;
			}
			set
			{
				if (this.m_GripperStyle == value)
					return;

				this.m_GripperStyle = value;

				// Only the grip area is repainted, since the grip style affects nothing else.
				this.Invalidate(this.GetGripperRect());
			}
		}

		/// <summary>
		/// Gets or sets a value whether there will be a separator between two panels.
		/// </summary>
		[DefaultValue(false), Category("Nevron.StatusBar"), Description("Gets or sets a value whether there will be a separator between two panels.")]
		public bool							Separators
		{
			get
			{
				return this.m_Separators;
			}
			set
			{
				if (this.m_Separators == value)
					return;

				this.m_Separators = value;

				// Separators narrow each panel's client rectangle in SetBounds, so the bounds are
				// rebuilt before repainting.
				this.UpdatePanels();
				this.Invalidate();
			}
		}

		/// <summary>
		/// Gets the background color of the status bar.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public override Color				BackColor
		{
			get
			{
				// The colour comes from the palette in UpdateBackColor; the setter ignores
				// assignments so the palette stays the only source.
				return this.m_BackColor;
			}
			set
			{
			}
		}

		/// <summary>
		/// Gets or sets the docking of the status bar; only top or bottom docking is allowed.
		/// </summary>
		public override DockStyle			Dock
		{
			get
			{
				return base.Dock;
			}
			set
			{
				// Left and right docking are rejected because the layout assumes a horizontal
				// strip of panels.
				if (value == DockStyle.Left || value == DockStyle.Right)
				{
					throw new ArgumentException("A NStatusBar control might be docked top or bottom only.");
				}

				base.Dock = value;
			}
		}
		
		#endregion

		#region Methods (panel related) + internal properties & events

		/// <summary>
		/// Updates the panels, their control and their bounds.
		/// </summary>
		protected virtual void UpdatePanels()
		{
			int nPanelCount		= this.Panels.Count;
			
			NStatusBarPanel panel;
			
			Rectangle rPanel;
			Rectangle rClient	= this.ClientRectangle;
 
			int x				= 0;
			int nWidth			; 
			int nAvailWidth		;

			bool bGripperVisible= this.IsGripperVisible();
			int nClientWidth	= rClient.Width;
			int nLast			= nPanelCount - 1;
			while (nLast >= 0 && (this.m_arrPanels[nLast] == null || !this.m_arrPanels[nLast].m_bVisible))
				nLast--;
			
			// Lays out panels in collection order and then repositions each hosted control, which
			// reads the client rectangle stored by SetBounds.
			for(int i = 0; i < nPanelCount; i++)
			{
				panel			= this.m_arrPanels[i] ;

				// Null entries and hidden panels are skipped; the last visible panel gets the
				// gripper allowance.
				if ( (panel == null) || !panel.m_bVisible)
				{
					continue;
				}
				
				nWidth			= panel.Width ;

				// Every panel other than the last may run to the right edge; its Width is only an
				// upper bound and is cut down to the space left.
				nAvailWidth		= nClientWidth - x ;
				
				if ( i == nLast)
				{
					// The last visible panel is clamped so it stops short of the right
					// edge: 16 pixels are left for the gripper when it shows, otherwise 1 pixel.
					// Example: client width 300, x at 200, gripper visible gives at most 84.
					nAvailWidth = (bGripperVisible) ? nClientWidth - x - 16 : nClientWidth - x - 1;
				}
				
				// Math.Min can go negative when earlier panels already fill the client area, so
				// later panels can get a negative width.
				nWidth = Math.Min(nWidth, nAvailWidth);

				rPanel		= new Rectangle(x, 0, nWidth, this.Height);
				
				// set the new bounds
				panel.SetBounds(rPanel);
				
				// Panels are packed left to right with a 1 pixel gap between neighbours; hidden
				// and null panels take no space.
				x			+= nWidth + 1;
				
				// update panel's control
				if (panel.m_Control != null)
				{
					panel.UpdateControl();
				}
			}
		}
		
		/// <summary>
		/// Gets a value indicating whether the gripper is visible.
		/// </summary>
		/// <returns>A value indicating whether the gripper is visible.</returns>
		protected virtual bool		IsGripperVisible()
		{
			bool	bSizingGrip	= this.SizingGrip ;
			
			if (!bSizingGrip)
			{
				return false;
			}
			
			// SizingGrip return true for MDI childs, so who needs them
			Form frm		= this.FindForm() ;
			
			// With no form yet, the grip counts as visible so the layout reserves room for it.
			if (frm == null)
			{
				return true;
			}

			return frm.WindowState == FormWindowState.Normal;
		}

		/// <summary>
		/// Updates the status bar back color.
		/// </summary>
		protected virtual void UpdateBackColor()
		{
			if (m_Renderer == null)
			{
				return;
			}

			// The classic theme uses the system control colour; otherwise a lighter shade of the
			// palette control colour is used.
			if (m_Renderer.m_Palette.IsWindowsClassicThemeEnabled)
			{
				m_BackColor = SystemColors.Control;
			}
			else
			{
				Color clrControlColor = m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
				m_BackColor = ControlPaint.Light(clrControlColor);
			}
		}		

		#endregion
		
		#region OnSomething

		/// <summary>
		/// Handles the OnNCHitTest message.
		/// </summary>
		/// <param name="m">The windows message.</param>
		protected virtual void			OnWm_NCHITTEST(ref Message m)
		{
			// always allow pieces of the status bar to be active
			if (!this.IsGripperVisible())
			{
				m.Result = (IntPtr)NUser32.HTCLIENT;
				return ;
			}
			
			// The screen point arrives packed in LParam and is converted to client coordinates
			// before testing against the grip rectangle.
			int x			= NUser32.LoWord(m.LParam);
			int y			= NUser32.HiWord(m.LParam);
			Point p			= this.PointToClient(new Point(x, y));

			Rectangle r		= this.GetGripperRect();
			
			if (r.Contains(p))
			{
				// Reporting HTBOTTOMRIGHT over the grip lets Windows resize the owning window by
				// dragging it.
				m.Result	= (IntPtr)NUser32.HTBOTTOMRIGHT;
				return;
			}
			
			m.Result = (IntPtr)NUser32.HTCLIENT;
		}
		
		/// <summary>
		/// Gets the Gripper rectangle.
		/// </summary>
		/// <returns>The Gripper rectangle.</returns>
		protected virtual Rectangle		GetGripperRect()
		{
			Rectangle r = this.ClientRectangle;

			// The grip is the rightmost 12 pixels over the full height; UpdatePanels reserves 16
			// so the last panel does not overlap it.
			return new Rectangle(r.Width - 12, 0, 12, r.Height);
		}

		/// <summary>
		/// Invoked by the WndProc method when the NStatusBar is shown for the first time.
		/// </summary>
		protected virtual void OnLoad()
		{
			// mark the status bar as loaded
			m_bLoaded		= true;
			
			this.UpdatePanels();			
		}

		/// <summary>
		/// Invoked when a panel has been added.
		/// </summary>
		/// <param name="panel">The panel that has been added.</param>
		protected internal virtual void OnPanelAdded(NStatusBarPanel panel)
		{
			// Text is measured before layout so the panel has a current text size when its bounds
			// are set.
			this.MeasurePanel(panel);

			this.UpdatePanels();
			
			this.Invalidate(true);
		}

		/// <summary>
		/// Measures a panel.
		/// </summary>
		/// <param name="panel">The panel to measure.</param>
		protected internal virtual void MeasurePanel(NStatusBarPanel panel)
		{
			// The Graphics created here is disposed after measuring.
			Graphics g		= this.CreateGraphics();
			
			panel.Measure(g);
			
			g.Dispose();
		}

		internal void			OnPanelFontChanged()
		{
			int nPanelCount		= this.Panels.Count;
		
			Graphics g			= this.CreateGraphics();
			
			// Each panel is measured again because text size depends on the font of the bar.
			for (int i = 0; i < nPanelCount; i++)
			{
				this.MeasurePanel(Panels[i]);
			}
			
			g.Dispose();
		}
		
		#endregion

		#region Overrides
		
		/// <summary>
		/// Release the resources used by this control.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// mark the control as disposed
			this.m_bDisposed = true;
			
			// The renderer is disposed only on an explicit dispose, not from finalization.
			if (disposing && this.m_Renderer != null)
			{
				this.m_Renderer.Dispose();
			}
			
			base.Dispose(disposing);
		}

		/// <summary>
		/// Gets the default size of the control.
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				// A default height of 22 stays above the 20 pixel minimum enforced by
				// SetBoundsCore.
				return new Size(100, 22);
			}
		}
		
		/// <summary>
		/// Overrides StatusBar.OnLayout method.
		/// </summary>
		/// <param name="levent">An object containing the System.EventArgs data for the layout event.</param>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			
			// Panel bounds are recomputed on every layout pass, so resizing and visibility changes
			// reflow the panels.
			UpdatePanels();
		}

		/// <summary>
		/// Overrides StatusBar.OnPaint method.
		/// </summary>
		/// <param name="e">An object containing the System.EventArgs data for the paint event.</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			int nPanelCount				= this.m_arrPanels.Count ;
			
			Graphics g					= e.Graphics ;

			NStatusBarPanel panel		;

			Rectangle clipRectangle		= e.ClipRectangle;

			for (int i = 0; i < nPanelCount; i++)
			{
				panel					= this.m_arrPanels[i] ;

				if (! panel.m_bVisible)
				{
					continue;
				}

				Rectangle rPanel		= panel.m_Bounds ;
				
				// Panels outside the invalid region are not drawn.
				if (!rPanel.IntersectsWith(clipRectangle))
				{
					continue;
				}
				
				m_Renderer.DrawPanel(g, panel); 
			}
			
			// draw the gripper
			if ( this.IsGripperVisible() )
				m_Renderer.DrawGripper(g);
		}

		/// <summary>
		/// Overrides StatusBar.OnPaintBackground method.
		/// </summary>
		/// <param name="e">An object containing the System.EventArgs data for the event.</param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// draw the parent background
			this.m_Renderer.DrawParentBackground(e.Graphics);
		}

		/// <summary>
		/// Overrides Control.OnControlAdded method.
		/// </summary>
		/// <param name="e">A System.Windows.Forms.ControlEventArgs that contains the event data.</param>
		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded(e);
			
			// A control added to the bar, such as a hosted panel control, takes the bar's palette.
			NUIManager.ApplyPalette(e.Control, m_Renderer.m_Palette, false);
		}

		/// <summary>
		/// Overrides Control.OnParentChanged method.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);
			
			// Sending the bar to the back of the z-order makes it dock before the other controls,
			// so it keeps the outer edge.
			this.SendToBack();
		}

		/// <summary>
		/// Overrides Control.SetBoundsCore method.
		/// </summary>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// Width and height are never below 20 pixels, whatever the caller asks for.
			width = Math.Max(20, width);
			height = Math.Max(20, height);

			base.SetBoundsCore(x, y, width, height, specified);
		}
		
		/// <summary>
		/// Overrides Control.OnFontChanged method.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged(e);

			this.OnPanelFontChanged();
		}

		/// <summary>
		/// Overrides Control.OnParentFontChanged method.
		/// </summary>
		/// <param name="e">A System.EventArgs that contains the event data.</param>
		protected override void OnParentFontChanged(EventArgs e)
		{
			base.OnParentFontChanged(e);

			this.OnPanelFontChanged();
		}
		
		/// <summary>
		/// Filters Windows messages directed to this NStatusBar.
		/// </summary>
		/// <param name="m"></param>
		protected override void WndProc (ref Message m)
		{
			int message			= m.Msg;

			// WM_NCHITTEST is answered here and never reaches the base StatusBar, so the base grip
			// handling does not apply.
			if( message == NativeWindowMessage.WM_NCHITTEST)
			{
				this.OnWm_NCHITTEST(ref m);
				return;
			}
			
			base.WndProc(ref m);
			
			// OnLoad runs once, after the base has processed the first WM_SHOWWINDOW whose WParam
			// is 1, that is, when the window is being shown rather than hidden.
			if (m_bLoaded || message != WM_SHOWWINDOW)
			{
				return;
			}
			
			if ( ((int)m.WParam) == 1)
			{
				this.OnLoad();
			}
		}

		#endregion

		#region Implementation
		
		private const int				WM_SHOWWINDOW		= 0x0018;

		internal NStatusBarRenderer		m_Renderer;
		internal ImageList				m_ImageList			;
		internal bool					m_bDisposed			;
		internal NStatusBarPanelCollection m_arrPanels		;
		internal bool					m_bLoaded			;
		internal bool					m_Separators		;
		internal GripperStyle			m_GripperStyle		;
		internal bool					m_bUseParentFormBorderDecoration;
		protected internal Color		m_BackColor			;

		#endregion
	}

	/// <summary>
	/// Represents a replacement of the normal StatusBarPanel.
	/// </summary>
	[ToolboxItem(false)]
	public class NStatusBarPanel : StatusBarPanel, INImageListProvider, INPaddable
	{
		#region Constructors and Initializer

		/// <summary>
		/// NStatusBarPanel parameterless constructor
		/// </summary>
		public NStatusBarPanel()
		{
			this.m_Control				= null;
			// -1 means no image from the image list.
			this.m_iImageIndex			= -1;
	
			this.m_Bounds				= Rectangle.Empty;
			this.m_Rect					= Rectangle.Empty;

			this.m_bVisible				= true;

			this.m_BackColor			= Color.Empty;
			this.m_ForeColor			= Color.Empty;
			this.m_BorderStyle			= BorderStyle3D.Flat;
			
			this.m_TextSize				= Size.Empty;
			
			// The padding keeps a back reference to this panel so its changes can call
			// OnPaddingChanged.
			this.m_Padding				= new NPadding(this); 
		}

		/// <summary>
		/// NStatusBarPanel constructor that takes a string specifing the text of the panel.
		/// </summary>
		/// <param name="text">The text of the panel.</param>
		public NStatusBarPanel(string text):this()
		{
			this.Text					= text ;
		}

		/// <summary>
		/// NStatusBarPanel constructor that takes a string and integer with image index.
		/// </summary>
		/// <param name="text">The text of the panel.</param>
		/// <param name="imageIndex">The index of the image to show on the left of the panel.</param>
		public NStatusBarPanel(string text, int imageIndex):this()
		{
			this.Text					= text ;
			this.m_iImageIndex			= imageIndex ;
		}
		#endregion
		
		#region Padding

		/// <summary>
		/// Gets or sets the padding information to be applied on hosted control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Nevron.StatusBarPanel"), Description("Gets or sets the padding information to be applied on hosted control.")]
		public NPadding			Padding
		{
			get
			{
				return this.m_Padding ;
			}
			set
			{
				if (value == null)
				{
					throw new System.ArgumentNullException("Padding");
				}

				this.m_Padding = value ;
				// The new padding is re-parented so its change notifications reach this panel.
				this.m_Padding.m_Parent = this;
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool			ShouldSerializePadding()
		{
			return NUISystem.ShouldSerializeObject(this.m_Padding);
		}

		/// <summary>
		/// Invoked when padding has been changed.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Advanced)]
		public virtual void OnPaddingChanged()
		{
			//update the control if any
			this.UpdateControl();
		}

		#endregion

		#region INImageListProvider Implementation

		/// <summary>
		/// Gets the ImageList of the NStatusBar parent of the NStatusBarPanel.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ImageList		ImageList
		{
			get
			{
				return (this.Parent == null) ? null : this.Parent.m_ImageList;
			}
			set
			{
			}
		}
		#endregion

		#region Methods

		/// <summary>
		/// Gets the image at the image index in the parent image list
		/// </summary>
		/// <returns>The Image.</returns>
		protected internal virtual Image	GetImage()
		{
			if (this.Parent == null)
			{
				return null;
			}

			// An Icon takes precedence over the image list; a new bitmap is created on each call.
			if (this.Icon != null)
			{
				return this.Icon.ToBitmap();
			}

			ImageList iml			= this.Parent.ImageList;

			if ( (iml == null) || (iml.Images == null) )
			{
				return null;
			}
					
			// Indexes outside the image list give no image instead of throwing.
			if ( (this.m_iImageIndex < 0) || (this.m_iImageIndex > iml.Images.Count - 1))
			{
				return null;
			}
				
			return iml.Images[this.m_iImageIndex];
		}
		
		/// <summary>
		/// Updates the internal control (which is hosted directly form NStatusBarPanel).
		/// </summary>
		protected internal virtual void		UpdateControl()
		{
			if (this.m_Control == null || this.Parent == null)
			{
				return;
			}
			else if (this.m_Control.Parent != this.Parent)
			{
				// The hosted control is moved onto the status bar the first time it is laid out.
				this.m_Control.Parent = this.Parent;
			}
			
			// padding correction
			Rectangle r				= this.m_Rect;
			ApplyPadding(ref r);
	
			// sizing
			this.m_Control.Size		= r.Size;
			
			Size controlexSize		= m_Control.Size ;

			// positioning
			this.m_Control.Location	= new Point(r.Left + (r.Width - controlexSize.Width) / 2, 
				r.Top + (r.Height - controlexSize.Height) / 2);

			// automatic size adjustment
			if(this.m_Control.Width > this.Width + 2)
			{
				this.MinWidth		= this.m_Control.Width + 2 ;
			}
		}

		/// <summary>
		/// Setbounds that will be called internaly in the UpadteBounds method of the NStatusBar
		/// </summary>
		/// <param name="r">The bounds rectangle</param>
		protected internal virtual void		SetBounds(Rectangle r)
		{
			// m_Bounds keeps the full slot for painting and hit checks, while m_Rect gets the
			// inner client area.
			this.m_Bounds			= r ;
				
			// adjust for margin
			if( (this.m_Parent != null) && (this.m_Parent.m_Separators))
			{
				// With separators, 2 pixels are taken from the right for the separator line.
				r.Width				-= 2;
			}
			
			// One pixel is removed on each side. Example: slot 100 by 22 becomes 98 by 20, or 96
			// by 20 with separators.
			r.Inflate(-1, -1);

			// store the client area
			if (this.m_Control != null)
			{
				// Panels hosting a control keep the full inner area with no border allowance,
				// since no border width is computed for them.
				this.m_Rect			= r;
				return;
			}
			
			// reduce the height to account for the border drawn by the Renderer
			r.Height				-= 1;

			// store the client area
			this.m_Rect				= r;

			// The border width depends on the style: 1 pixel for single-line styles, 2 for
			// RaisedFrame, 0 otherwise.
			switch (this.m_BorderStyle)
			{
				case BorderStyle3D.Raised:
				case BorderStyle3D.Sunken:
				case BorderStyle3D.Etched:
				case BorderStyle3D.Bump:
					this.m_nBorderWidth = 1;
					break;
				case BorderStyle3D.RaisedFrame:
					this.m_nBorderWidth = 2;
					break;
				default:
					this.m_nBorderWidth = 0;
					break;
			}
		}
		
		/// <summary>
		/// Measure the panel in a graphics object.
		/// </summary>
		protected internal virtual void Measure(Graphics g)
		{	
			// measure the text too
			NStatusBar sb			= this.Parent ;

			if (sb == null)
			{
				return;
			}
			
			// Text is measured with the bar's font and the renderer's string format so the
			// measurement matches how it is painted.
			this.m_TextSize			= NUIRenderer.MeasureText(g, this.Text, sb.Font, sb.m_Renderer.m_StringFormat ); 
		}
	
		/// <summary>
		/// Apply the padding to a rectangle.
		/// </summary>
		/// <param name="r">The rectangle to apply the padding to.</param>
		protected virtual void		ApplyPadding(ref Rectangle r)
		{
			// Padding shrinks the rectangle on all four sides; large padding can make width or
			// height negative.
			r.X						+= this.Padding.Left;
			r.Width					-= (this.Padding.Left + this.Padding.Right);

			r.Y						+= this.Padding.Top;
			r.Height				-= (this.Padding.Top + this.Padding.Bottom);
		}

		#endregion

		#region Properties (common) (+internals)

		/// <summary>
		/// The boundsing rectangle of the panel.
		/// </summary>
		[Browsable(false)]
		public Rectangle		Bounds
		{
			get
			{
				return this.m_Bounds;
			}
		}
		
		/// <summary>
		/// Gets or sets a value whether the panel is visible.
		/// </summary>
		[DefaultValue(true), Category("Nevron.StatusBarPanel"), Description("Gets or sets a value whether the panel is visible.")]
		public bool				Visible
		{
			get
			{
				return this.m_bVisible ;
			}
			set
			{
				if(this.m_bVisible == value)
					return;
			
				this.m_bVisible = value ;
	
				// A visibility change triggers a full layout because the other panels shift to
				// fill or give up the space.
				if(this.m_Parent != null)
					this.m_Parent.PerformLayout();
			}
		}
		
		/// <summary>
		/// Gets or sets the border style for the NStatusBarPanel.
		/// </summary>
		[Category("Nevron.StatusBarPanel"), DefaultValue(-1), Description("Gets or sets the border style for the NStatusBarPanel.")]
		public int				ImageIndex
		{
			get
			{
				return this.m_iImageIndex ;
			}
			set
			{
				this.m_iImageIndex = value ;
				
				if(this.Parent != null)
					this.Parent.Invalidate(this.m_Bounds);
			}
		}

		/// <summary>
		/// Gets or sets the text of the panel.
		/// </summary>
		[Category("Nevron.StatusBarPanel"), DefaultValue(""), Description("Gets or sets the text of the panel.")]
		public string		Text
		{
			get
			{
				return base.Text;
			}
			set
			{
				// Any exception from setting the text or measuring is swallowed, so the text may
				// stay unmeasured.
				try
				{
					base.Text			= value;
				
					// We need to measure in order retrieve new bounds		
					if (this.Parent != null)
						this.Parent.MeasurePanel(this);
				}
				catch
				{/*Catch the AmbientPropertyContainersCollection error*/}
			}
		}
		
		/// <summary>
		/// Gets the NStatusBar that hosts this panel.
		/// </summary>
		[Browsable(false)]
		public NStatusBar		Parent
		{
			get
			{
				return base.Parent as NStatusBar;
			}
		}

		/// <summary>
		/// Gets or sets the border style for the NStatusBarPanel.
		/// </summary>
		[DefaultValue(BorderStyle3D.Flat), Category("Nevron.StatusBarPanel"), Description("Gets or sets the border style for the NStatusBarPanel.")]
		public BorderStyle3D BorderStyle
		{
			get 
			{
				return this.m_BorderStyle;
			}
			set 
			{
				if (this.m_BorderStyle == value)
				{
					return;
				}
				
				this.m_BorderStyle = value;

				if(this.Parent != null)
					this.Parent.Invalidate(this.m_Bounds);
			}
		}
		
		/// <summary>
		/// Gets or sets the control hosted by the NStatusBarPanel.
		/// </summary>
		[DefaultValue(null), Category("Nevron.StatusBarPanel"), Description("Gets or sets the control hosted by the NStatusBarPanel.")]
		public Control			Control
		{
			get
			{
				return this.m_Control;
			}
			set
			{
				// Setting a control only stores it; it is parented and sized on the next layout
				// pass.
				this.m_Control = value;

				if(this.Parent != null)
					this.Parent.PerformLayout();
			}
		}

		/// <summary>
		/// Gets the index of this panel.
		/// </summary>
		[Browsable(false)]
		public int				Index
		{
			get
			{
				if (this.Parent == null)
					return -1;

				return this.Parent.Panels.IndexOf(this);
			}
		}
		
		/// <summary>
		/// Gets or sets the Color used to fill the panel's background.
		/// </summary>
		[Category("Nevron.StatusBarPanel"), Description("Gets or sets the Color used to fill the panel's background.")]
		public Color		BackColor
		{
			get
			{
				// An empty colour means the panel follows the palette's light control colour; only
				// an explicit colour is serialized.
				if ( (this.m_BackColor == Color.Empty) && (this.Parent != null) )
				{
					return this.Parent.m_Renderer.m_Palette.m_ColorTable.m_Control.Light;
				}
				
				return this.m_BackColor;
			}
			
			set
			{
				if(this.m_BackColor == value)
					return;
				
				this.m_BackColor = value;
				
				if (this.Parent != null)
					this.Parent.Invalidate(this.m_Bounds);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool			ShouldSerializeBackColor()
		{
			return m_BackColor != Color.Empty;
		}

		/// <summary>
		/// Gets or sets the Color used to draw panel's text.
		/// </summary>
		[Category("Nevron.StatusBarPanel"), Description("Gets or sets the Color used to draw panel's text.")]
		public Color		ForeColor
		{
			get
			{
				// An empty colour means the panel follows the palette's control text colour.
				if ( (m_ForeColor == Color.Empty) && (this.Parent != null) )
				{
					return this.Parent.m_Renderer.m_Palette.m_ColorTable.m_ControlText.Color;
				}
				
				return this.m_ForeColor;
			}
			
			set
			{
				if(this.m_ForeColor == value)
					return;
				
				this.m_ForeColor = value;

				if (this.Parent != null)
					this.Parent.Invalidate(this.m_Bounds);
			}
		}

		[Nevron.Utility.NObfuscatorVisible(false)]
		private bool			ShouldSerializeForeColor()
		{
			return this.m_ForeColor != Color.Empty;
		}

		#endregion

		#region Implementation

		internal Control		m_Control;
		internal Rectangle		m_Bounds;
		internal Rectangle		m_Rect;
		internal Size			m_TextSize;
		
		internal bool			m_bVisible;		
		
		internal int			m_iImageIndex;
		internal Color			m_BackColor;		
		
		internal Color			m_ForeColor;		
		internal BorderStyle3D	m_BorderStyle;
		
		internal NPadding		m_Padding;
		internal int			m_nContentIndent;

		[NonSerialized()]
		internal NStatusBar		m_Parent;
		[NonSerialized()]
		internal int			m_nBorderWidth;

		#endregion
	}

	/// <summary>
	/// Represents a custom implementation of the normal StatusBarPanelCollection.
	/// </summary>
	public class NStatusBarPanelCollection : StatusBar.StatusBarPanelCollection
	{
		#region Constructors

		/// <summary>
		/// Constructor that takes an NStatusBar.
		/// </summary>
		/// <param name="sb"></param>
		public NStatusBarPanelCollection(NStatusBar sb):base(sb)
		{
			this.m_StatusBar			= sb ;
		}
		#endregion
		
		#region overridden methods

		/// <summary>
		/// Adds the specified NStatusBarPanel to the collection.
		/// </summary>
		/// <param name="panel">An NStatusBarPanel that represents the panel to add to the collection.</param>
		/// <returns>The position in the collection to which the panel is added.</returns>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public override int Add(StatusBarPanel panel) 
		{
			// Only NStatusBarPanel is accepted because layout and painting read its fields.
			if (! (panel is NStatusBarPanel) )
			{
				throw new ArgumentException("You may add only NStatusBarPanel panels to a NStatusBar!");
			}
		
			// Adding goes through Insert, which sets the panel's parent and lays the bar out.
			int ret					= this.Count;
			this.Insert(ret, panel);
		
			return ret;
		}
		
		/// <summary>
		/// Creates a new StatusBarPanel with the specified text and adds it to the collection.
		/// </summary>
		/// <param name="text">The text for the new panel.</param>
		/// <returns>The StatusBarPanel that was created and added.</returns>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public override StatusBarPanel Add(string text)
		{
			NStatusBarPanel	panel	= new NStatusBarPanel() ;
			panel.Text				= text;
			
			this.Add(panel);
			
			return panel;
		}
		
		/// <summary>
		/// Adds the specified page array to the collection.
		/// </summary>
		/// <param name="panels">A StatusBarPanel array that represents the page to add to the collection.</param>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public override void AddRange(StatusBarPanel[] panels)
		{
			// Panels of other types are skipped silently here instead of throwing.
			foreach( StatusBarPanel panel in panels)
			{
				if (panel is NStatusBarPanel)
				{
					this.Add(panel);
				}
			}
		}

		/// <summary>
		/// Inserts an existing StatusBarPanel into the collection at the specified location.
		/// </summary>
		/// <param name="index">The location to insert the panel into the collection.</param>
		/// <param name="panel">A StatusBarPanel that represents the panel to insert.</param>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public override void Insert(int index, StatusBarPanel panel)
		{
			if (!(panel is NStatusBarPanel))
			{
				throw new ArgumentException("You may add only NStatusBarPanel panels to a NStatusBar!");
			}

			base.Insert(index, panel);
			
			NStatusBarPanel nPanel	= (NStatusBarPanel)panel;
			
			// The parent is set after the base insert, before OnPanelAdded measures and lays out
			// the panel.
			nPanel.m_Parent			= this.m_StatusBar ;
			
			if (this.m_StatusBar != null)
				this.m_StatusBar.OnPanelAdded(nPanel);
		}
		
		/// <summary>
		/// Removes all panels and hosted controls from the collection.
		/// </summary>
		public override void Clear()
		{
			base.Clear();
			
			// Clearing the panels also removes every child control of the bar, not just the hosted
			// controls.
			if(this.m_StatusBar != null)
				this.m_StatusBar.Controls.Clear();
		}

		/// <summary>
		/// Removes a specific StatusBarPanel from the collection.
		/// </summary>
		/// <param name="panel">A StatusBarPanel that represents the page to remove from the collection.</param>
		public override void Remove(StatusBarPanel panel)
		{
			if( !(panel is NStatusBarPanel) )
			{
				throw new ArgumentException("You may add only NStatusBarPanels to a NStatusBar.");
			}
			
			NStatusBarPanel nsbPanel	= panel as NStatusBarPanel ;

			// The hosted control is removed from the bar before the panel leaves, so it does not
			// stay on screen without a panel.
			if(nsbPanel.m_Control != null)
				this.m_StatusBar.Controls.Remove(nsbPanel.m_Control);

			nsbPanel.m_Parent			= null;

			base.Remove(panel);
		}

		/// <summary>
		/// Removes the NStatusBarPanel at the specified index location.
		/// </summary>
		/// <param name="index">The index of the panel to remove from the collection.</param>
		public override void RemoveAt(int index)
		{
			// remove the internal control first
			try
			{
				// Any exception while reading the panel or removing its control is swallowed so
				// the panel itself is still removed.
				Control tempControl		= this[index].m_Control;
				
				if(tempControl != null)
					this.m_StatusBar.Controls.Remove(tempControl);
			}
			catch{/*Catch the AmbientPropertyContainersCollection error*/}
			
			// delegate to the root
			base.RemoveAt(index);
		}
		#endregion

		#region NStatusBarPanelCollection implementation

		/// <summary>
		/// Adds the specified NStatusBarPanel to the collection.
		/// </summary>
		/// <param name="panel">An NStatusBarPanel that represents the panel to add to the collection.</param>
		/// <returns>The position in the collection to which the panel is added.</returns>
		public int Add(NStatusBarPanel panel) 
		{
			return this.Add((StatusBarPanel)panel);
		}
		
		/// <summary>
		/// Adds the specified page array to the collection.
		/// </summary>
		/// <param name="panels">A NStatusBarPanel array that represents the panels to add to the collection.</param>
		public void AddRange(NStatusBarPanel[] panels)
		{
			for(int i = 0 ; i < panels.Length ; i++)
			{
				Add(panels[i]);
			}
		}

		/// <summary>
		/// Inserts an existing NStatusBarPanel into the collection at the specified location.
		/// </summary>
		/// <param name="index">The location to insert the panel into the collection.</param>
		/// <param name="panel">A NStatusBarPanel that represents the panel to insert.</param>
		public void Insert(int index, NStatusBarPanel panel)
		{
			// delegate to the StatusBarPanel overload, which also sets the parent and lays out the panel
			this.Insert(index, (StatusBarPanel)panel);
		}

		/// <summary>
		/// Gets or sets the NStatusBarPanel at the specified index location.
		/// </summary>
		public new NStatusBarPanel this[int index]
		{
			get
			{
				// shoud be able to cast, unless someone changed that base([]) property
				return base[index] as NStatusBarPanel ;
			}
			set
			{
				// the constraint is already present in the overrides 
				base[index] = value;
			}
		}

		#endregion

		#region Iternal fields 
		internal NStatusBar				m_StatusBar;	
		#endregion
	}
}
