using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel.Design;
using System.Windows.Forms;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a tab control.
	/// </summary>
	[System.ComponentModel.LicenseProvider(typeof(NLicenseProvider))]
	[Designer(typeof(NTabControlDesigner))]
	[DefaultProperty("TabPages")]
	[DefaultEvent("SelectedTabChanged")]
	[System.Drawing.ToolboxBitmap(typeof(NTabControl), "Resources.ToolboxBitmaps.NTabControl.bmp")]
    public class NTabControl : 
        System.Windows.Forms.UserControl, INRendererProvider, INPaletteProvider, INImageListProvider, INUpdateable
	{
		#region Construction
		/// <summary>
		/// Default constructor
		/// </summary>
		public NTabControl()
		{
			LicenseManager.IsValid(this.GetType());

			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

			// The renderer must exist before Init and UpdateTabBarBackcolor run, because both read
			// its palette.
			m_Renderer = this.CreateRendererCore();

			//initialize members
			m_nBorder = 1;
			m_DrawThemeBackground = false;

			//initialize the tabbar
			m_TabBar = new NTabBar(this);
			// Subscribed before Init so that a selection made while the strip initialises still
			// reaches OnSelectedTabSelected.
			m_TabBar.m_TabStrip.SelectedTabChanged += new EventHandler(OnSelectedTabSelected);

			Init();

			//create the tab page collection
			m_TabPages = new NTabPageCollection(this);

			//update the tab bar back color
			UpdateTabBarBackcolor();
		}
		#endregion

		#region Events
		/// <summary>
		/// This key identifies the handler list in the Events list, so the event costs no field
		/// until someone subscribes.
		/// </summary>
		private static readonly object EventSelectedTabChanged = new object();
		#endregion

		#region Event Accessors
		/// <summary>
		/// Fires when a tab is selected
		/// </summary>
		public event EventHandler SelectedTabChanged
		{
			add { Events.AddHandler(EventSelectedTabChanged, value); }
			remove { Events.RemoveHandler(EventSelectedTabChanged, value); }
		}
		#endregion

		#region Overrides
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged (e);
			
			//if the control is visible notify the tab bar so that it
			//can update its content
			if(this.Visible)
			{
				// The strip is re-initialised when the control becomes visible so its content
				// matches the current pages.
				m_TabBar.m_TabStrip.Init();
			}
		}
        
		protected override void InitLayout()
		{
			base.InitLayout ();
			// Layout is reinitialised once the control is sited, when parent fonts and sizes
			// become available.
			Init();
		}
        
		protected override void OnEnabledChanged(EventArgs e)
		{
			m_TabBar.UpdateScroller();
			base.OnEnabledChanged(e);
		}

		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged (e);
			UpdateTabBarBackcolor();
		}

		protected override void OnParentBackColorChanged(EventArgs e)
		{
			base.OnParentBackColorChanged (e);
			UpdateTabBarBackcolor();	
		}
        
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);
			// Font changes alter the tab size, so padding and bar bounds are recomputed.
			Init();
		}
        
		protected override void OnParentFontChanged(EventArgs e)
		{
			base.OnParentFontChanged (e);
			Init();
		}

		protected override void Dispose(bool disposing)
		{
			// Set before anything is disposed so that OnSelectedTabSelected ignores selection
			// changes raised while child tabs are torn down.
			m_bDisposed = true;

			if(disposing)
			{
				if(m_Renderer != null)
				{
					m_Renderer.Dispose();
				}
			}
			base.Dispose (disposing);
		}
        
		protected override void OnControlAdded(ControlEventArgs e)
		{
			//discard internally added controls
			if (e.Control is NTabBar)
			{
				return;
			}

			// Only pages may be added by callers; any other control type throws.
			if(!(e.Control is NTabPage))
				throw new ArgumentException("You may add only NTabPage controls to a NTabControl!");

			NTabPage page = e.Control as NTabPage;

			// Remove first so that adding a page that is already in the collection never leaves
			// two tabs for it; the pair also triggers Init twice.
			RemovePage(page);
			AddPage(page);

			base.OnControlAdded (e);
		}

		protected override void OnControlRemoved(ControlEventArgs e)
		{
			// Controls other than pages are ignored on removal.
			if(!(e.Control is NTabPage))
				return;

			NTabPage page = e.Control as NTabPage;
			RemovePage(page);

			base.OnControlRemoved (e);
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad (e);

			//apply the palette
			ApplyPalette(null);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			//set the draw parent border flag
			m_bDrawParentBorder = true;

			//DrawParentBorder
			m_Renderer.DrawParentBorder(e.Graphics);
		}
     
		/// <summary>
		/// Specifies whether the theme background should be drawn
		/// </summary>
		private bool m_DrawThemeBackground;
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// Falls back to the standard background unless the flag is on and the palette reports
			// an XP theme.
			if(!m_DrawThemeBackground || !m_Renderer.m_Palette.IsXPThemeEnabled)
			{
				base.OnPaintBackground(e);
				return;
			}
			
			Rectangle rect = GetClientRectangle();
			// Grown by one pixel on each side so the themed pane covers the border line too.
			rect.Inflate(1, 1);

			Graphics g = e.Graphics;

			// The theme part is drawn for tabs on top, so other alignments render it into a bitmap
			// and rotate it into place.
			if(m_TabBar.m_TabStrip.TabAlign == TabAlign.Top)
			{
				NUIRenderer.DrawThemeBackground(IntPtr.Zero, "TAB", g, 10, 1, rect);
			}
			else
			{
				//create a bitmap with the background that we want to draw
				Rectangle tempRect = new Rectangle(0, 0, 1, 1);
				Rectangle drawRect = new Rectangle(0, 0, 1, 1);

				Matrix backTransform = new Matrix();
				Matrix transform = g.Transform;

				switch(m_TabBar.m_TabStrip.TabAlign)
				{
					case TabAlign.Left:
						// Width and height are swapped because the bitmap is later rotated by 90
						// degrees; a 300x200 area needs a 200x300 bitmap.
						tempRect = new Rectangle(0, 0, rect.Height , rect.Width);
						drawRect = tempRect;
						// Moving the origin to the bottom-left corner and rotating by -90 degrees
						// maps the bitmap's top edge onto the left side.
						backTransform.Translate(rect.Left , rect.Bottom);
						backTransform.Rotate(-90);
						break;
					case TabAlign.Right:
						tempRect = new Rectangle(0, 1, rect.Height , rect.Width);
						drawRect = new Rectangle(0, 1, rect.Height , rect.Width);
						// Moving the origin to the top-right corner and rotating by 90 degrees
						// maps the bitmap's top edge onto the right side.
						backTransform.Translate(rect.Right , rect.Top);
						backTransform.Rotate(90);
						break;
					case TabAlign.Bottom:
						tempRect = new Rectangle(0, 0, rect.Width , rect.Height);
						drawRect = new Rectangle(0, 1, rect.Width , rect.Height);
						// A 180 degree turn about the bottom-right corner flips the image so its
						// top edge lies at the bottom.
						backTransform.Translate(rect.Right , rect.Bottom);
						backTransform.Rotate(-180);
						break;
				}

				Bitmap temp = new Bitmap(tempRect.Width, tempRect.Height);
				Graphics tempGr = System.Drawing.Graphics.FromImage( temp );
				
				// Cleared with the control colour so any part the theme leaves transparent matches
				// the control.
				tempGr.Clear(this.BackColor);
				
				NUIRenderer.DrawThemeBackground(IntPtr.Zero, "TAB", tempGr, 10, 1, tempRect);

				//draw the theme background
				g.Transform = backTransform;
				g.DrawImage(temp, drawRect);
				
				//reset the graphics transform
				g.Transform = transform;

				//dispose the temporary graphics and bitmap
				tempGr.Dispose();
				temp.Dispose();
			}
		}
        
		/// <summary>
		/// Enforces a minimum size of the tab line height plus 20 in both directions; with a
		/// HeightPerLine of 20 the control never gets smaller than 40x40.
		/// </summary>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
            //check the size againt the tab height
            int tabHeight = m_TabBar.m_TabStrip.HeightPerLine;

			//width
			width = Math.Max(tabHeight+ 20, width);

			//height
			height = Math.Max(tabHeight + 20, height);

			base.SetBoundsCore (x, y, width, height, specified);

			//set the tab bounds
			SetTabBounds();
		}
		#endregion

		#region Properties OverRiden
        
		/// <summary>
		/// Gets or sets the control's renderer.
		/// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				// Only NTabControlRenderer instances are accepted, because m_Renderer is typed to
				// that class.
				if(!(value is NTabControlRenderer) )
					throw new ArgumentException("You should assign a valid NTabControlRenderer to a NTabControl");

				// The new renderer takes over the current palette values and inheritance policy,
				// so swapping renderers keeps the look.
				value.m_Palette.Copy(m_Renderer.m_Palette);
                value.m_Palette.m_InheritancePolicy = m_Renderer.m_Palette.m_InheritancePolicy;

				m_Renderer = value as NTabControlRenderer;

				//set the parent of the renderer
				m_Renderer.m_Parent = this;
                
				Refresh();
			}
		}				
		#endregion

		#region Properties
        
		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette 
		/// change.
		/// </summary>
		[DefaultValue(PaletteInheritance.All)]
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return Palette.m_InheritancePolicy;
			}
			set
			{
				Palette.m_InheritancePolicy = value;
			}
		}
        
        
		/// <summary>
		/// Gets or sets the NPalette used to render the control.
		/// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[NRunTimeBrowsable(true)]
		[Category("Nevron.PaletteProvider")]
		[Description("Gets or sets the NPalette used to render the control.")]
		public NPalette Palette
		{
			get
			{
				return m_Renderer.m_Palette;
			}
			set
			{
				if(value == null)
					throw new ArgumentException("You may not assign a null as a Palette!");

                // The assigned palette keeps this control's inheritance policy rather than its
                // own.
                value.m_InheritancePolicy = m_Renderer.m_Palette.m_InheritancePolicy;
				m_Renderer.m_Palette = value;
				Refresh();
			}
		}
        
        /// <summary>
        /// Determines whether the palette should be serialized
        /// </summary>
        /// <returns></returns>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette()
        {
            return m_Renderer.m_Palette.ShouldSerialize();
        }

		/// <summary>
		/// Applies the specified palette
		/// </summary>
		/// <param name="palette">the NPalette to apply</param>
		public virtual void ApplyPalette(NPalette palette)
		{
			// A null palette applies nothing new; it only re-initialises and re-applies the
			// current colours.
			if(palette != null)
			{
				m_Renderer.m_Palette.Copy(palette);
			}

			Init();

			//update the child controls
			NUIManager.UpdateChildControls(this, m_Renderer.m_Palette);

			//set the backcolor
			this.BackColor = m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
			this.ForeColor = m_Renderer.m_Palette.m_ColorTable.m_ControlText.Color;
            
			//update the tabbar
			UpdateTabBarBackcolor();

			//update the drawing
			this.Invalidate(true);
		}

		public void UpdateFrom(object from)
		{
			if(!(from is NTabControl))
				throw new ArgumentException("The object to update from should be a NTabControl!");

			// Cloneable fields and control values are copied first; tab bar settings are then
			// copied one by one.
			NUISystem.CopyCloneableFields(from, this);

			NTabControl control = from as NTabControl;
			
			NUISystem.CopyControlValues(control, this);
			
			m_TabBar.m_TabStrip.TextOrientation = control.TextOrientation;
			m_TabBar.m_bHasArrows = control.HasArrows;
			m_TabBar.m_bHasClose = control.HasClose;
			m_TabBar.m_TabStrip.TabCurveWidth = control.TabCurveWidth;
			m_TabBar.m_TabStrip.ShowToolTips = control.ShowToolTips;
			m_TabBar.m_TabStrip.m_bTabReorder = control.AllowTabReorder;
			m_TabBar.m_TabStrip.m_bHotTrack = control.HotTrack;
			m_TabBar.m_TabStrip.m_bShowFocusRect = control.ShowFocusRect;

			// Pages are updated pairwise by index, and the loop stops at the first failure, for
			// example when the source has fewer pages.
			for(int i = 0; i < m_TabPages.Count; i++)
			{
				try
				{
					m_TabPages[i].UpdateFrom(control.m_TabPages[i]);
				}
				catch
				{
					break;
				}
			}

			m_Renderer.m_Palette.Copy(control.Palette);
            
			ImageList = control.ImageList;
			// The selection is copied after the pages and the image list, so the index refers to
			// tabs that are already updated.
			SelectedIndex = control.SelectedIndex;

			Init();
		}

		/// <summary>
		/// Gets the DesignMode of the control
		/// </summary>
		[Browsable(false)]
		public new bool DesignMode
		{
			get
			{
				return base.DesignMode;
			}
		}
		#endregion

		#region Event dispatching
		/// <summary>
		/// Dispatches the SelectedTabChanged event to the delegates
		/// </summary>
		protected virtual void OnSelectedTabChanged()
		{
            NTab tab = m_TabBar.m_TabStrip.m_SelectedTab;
			if(tab == null)
				return;

			//suspend layout 
			if(m_bDrawParentBorder)
				NControlHelper.BeginUpdate(this);

			//hide the rest of the pages
			NTabPage selPage = tab.m_Param as NTabPage;
			if(selPage != null)
			{
				// Every other page is hidden before the selected one is shown, so only one page is
				// visible at a time.
				m_TabPages.HideAll(selPage);
				selPage.Visible = true;
			}

			//set the tabbar correct tab
			m_TabBar.EnsureVisible(tab);

			//resume updating of the control
			if(m_bDrawParentBorder)
				NControlHelper.EndUpdate(this, true);

			//dispatch the selected tab changed
			if(DesignMode)
				ComponentChanged();
            
			// The delegate is read once into a local before it is called.
			EventHandler eh = (EventHandler)Events[EventSelectedTabChanged];
			if(eh != null)
				eh(this, EventArgs.Empty);
		}
		#endregion

		#region Implementation
		protected virtual NTabControlRenderer CreateRendererCore()
		{
			return new NTabControlRenderer(this);
		}

		/// <summary>
		/// Used internally to update the m_nBorder width corresponding to the parent
		/// and the m_Palette
		/// </summary>
		protected internal virtual void Init()
		{
			if(m_bDrawParentBorder)
				NControlHelper.BeginUpdate(this);

			//init the border
			bool bWinXPInactive = m_Renderer.m_Palette.m_AppearanceType == AppearanceType.WinXPDefault && !m_Renderer.m_Palette.m_bSimulateWhenDisabled;

			// The border is 2 for the WinXPDefault appearance when disabled simulation is off, and
			// 1 otherwise.
			int border = bWinXPInactive ? 2 : 1;
			m_nBorder = border;
			
			//update the tab bar - recalc the size
			m_TabBar.m_TabStrip.Init();

			//get the tab size
			Size tabSize = m_TabBar.m_TabStrip.Size;

			//init the parent's dock padding member
			DockPadding.All = m_nBorder + 4;

			////init the parent's dock padding, depending on the tab alignment
			switch (m_TabBar.m_TabStrip.TabAlign)
			{
				case TabAlign.Top:
					DockPadding.Top += tabSize.Height;
					m_TabBar.Height = tabSize.Height;
					break;
				case TabAlign.Bottom:
					DockPadding.Bottom += tabSize.Height;
					m_TabBar.Height = tabSize.Height;
					break;
				case TabAlign.Left:
					DockPadding.Left += tabSize.Width;
					m_TabBar.Width = tabSize.Width;
					break;
				case TabAlign.Right:
					DockPadding.Right += tabSize.Width;
					m_TabBar.Width = tabSize.Width;
					break;
			}
            
			//init the tabbar's location
			m_TabBar.m_TabStrip.Location = new Point(0,0);
			
			//set the tab bounds
			SetTabBounds();

			if(m_bDrawParentBorder)
				NControlHelper.EndUpdate(this, true);
		}

		/// <summary>
		/// Used internally to update the back color of the tab bar 
		/// according to the back color of the tab control
		/// and its tab style
		/// </summary>
		internal void UpdateTabBarBackcolor()
		{
			// With no parent there is no colour to take, so nothing changes until OnParentChanged
			// runs again.
			if(Parent == null)
				return;

			//update the back color
			Color tabColor = Parent.BackColor;
			
			#region TabStyle
			// Non multi-document styles blend into the parent; multi-document tabs use the
			// palette's light control colour, lightened twice.
			if (m_TabBar.m_TabStrip.TabStyle != TabStyle.MultiDocument)
			{
				m_TabBar.BackColor = tabColor;
				m_TabBar.m_TabStrip.BackColor = tabColor;
				m_TabBar.m_Panel.BackColor = tabColor;
				
				return;
			}
			else
			{
				NPalette palette = m_Renderer.m_Palette;
				tabColor = palette.m_ColorTable.m_Control.Light;
				tabColor = ControlPaint.Light(tabColor);
				tabColor = ControlPaint.Light(tabColor);

				m_TabBar.BackColor = tabColor;
				m_TabBar.m_TabStrip.BackColor = tabColor;
				m_TabBar.m_Panel.BackColor = tabColor;
			}
			#endregion			
		}

		/// <summary>
		/// Notifies the designer that the component is about to change
		/// </summary>
		internal void ComponentChanging()
		{
			// Used only for designer notifications; the change service is expected to be present.
			IComponentChangeService cs = (IComponentChangeService) GetService(typeof(IComponentChangeService));

			cs.OnComponentChanging(this, null);
		}

		/// <summary>
		/// Causes the designer to update the .Designer.cs file
		/// </summary>
		internal void ComponentChanged()
		{
			IComponentChangeService cs = (IComponentChangeService) GetService(typeof(IComponentChangeService));
            
			cs.OnComponentChanged(this, null, null, null);
		}
        
		/// <summary>
		/// Used internally to get the client rectangle related to the parents border
		/// </summary>
		internal Rectangle GetClientRectangle()
		{
			//init
			Rectangle rect = ClientRectangle;
			NPalette palette = m_Renderer.m_Palette;
            
			// Multi-document tabs have no page border offset; the rectangle is only shrunk by one
			// so the right and bottom edges stay inside the client area.
			if(m_TabBar.m_TabStrip.TabStyle == TabStyle.MultiDocument)
			{
				rect.Width -= 1;
				rect.Height -= 1;

				return rect;
			}

			//set the border
			bool bWinXPDefault = palette.m_AppearanceType == AppearanceType.WinXPDefault && palette.m_bSimulateWhenDisabled;
			bool bWinXPInactive = palette.m_AppearanceType == AppearanceType.WinXPDefault && !palette.m_bSimulateWhenDisabled;
			int border = bWinXPDefault ? m_nBorder : m_nBorder;

			switch(m_TabBar.m_TabStrip.TabAlign)
			{
				case TabAlign.Top:
					// The area starts one border width above the tab bar's bottom, so the pane
					// border overlaps the bar's edge.
					rect = new Rectangle(0, m_TabBar.Bottom - border, Width - 1, Height - m_TabBar.Height);
					if(bWinXPInactive)
						rect.Height += 1;
					break;
				case TabAlign.Bottom:
					rect = new Rectangle(0, 0, Width - 1, Height - m_TabBar.Height + 1);
					break;
				case TabAlign.Left:
					rect = new Rectangle(m_TabBar.Width - border, 0, Width - m_TabBar.Width + border - 1, Height - 1);
					break;
				case TabAlign.Right:
					rect = new Rectangle(0, 0, Width - m_TabBar.Width, Height - 1);
					if(bWinXPInactive)
						rect.Width += 1;
					break;
						
			}

            
			//validate the rect
			rect.X = Math.Max(0, rect.X);
			rect.Y = Math.Max(0, rect.Y);
			rect.Width = Math.Min(rect.Width, Width - 1);
			rect.Height = Math.Min(rect.Height, Height - 1);

			return rect;
		}

		/// <summary>
		/// Used internally to remove a page from the collection
		/// </summary>
		/// <param name="page">the page to remove</param>
		internal void RemovePage(NTabPage page)
		{
			m_TabPages.RemoveInner(page);

			//get the tab of that page
			NTab tab = page.m_Tab;
			
			// A page that never received a tab has nothing more to clean up.
			if(tab == null)
				return;
			
			m_TabBar.m_TabStrip.m_Tabs.Remove(tab);

			//dispose of that tab control
			//clear the page of the tab
			page.m_Tab = null;
			tab.Dispose();

			//init
			Init();
		}

		/// <summary>
		/// Used internally to add a page to the collection
		/// </summary>
		/// <param name="page">the page to add</param>
		internal void AddPage(NTabPage page)
		{
			//add to the list
			m_TabPages.MoveToEnd(page);

			NTab tab = new NTab(page);
			
			// The page is linked to its tab before InitHeaderTemplate, which works on the page's
			// tab.
			page.m_Tab = tab;
			page.UpdateTab();
			m_TabBar.m_TabStrip.m_Tabs.Add(tab);

			//init
			Init();
		}
        
		/// <summary>
		/// Sets the tab bar bounds
		/// </summary>
		internal void SetTabBounds()
		{
			//if the m_TabPages collection is null return
			if(m_TabPages == null || m_TabPages.Count == 0)
			{
				if(m_TabBar != null)
				{
					m_TabBar.Size = Size.Empty;
					m_TabBar.Hide();
				}

				return;
			}

            //make the tab bar visible
            m_TabBar.Show();

			//validate
			UpdateTabBarBackcolor();
			
			//pointers
			NPalette palette = m_Renderer.m_Palette;

			//set the border
			bool bWinXPInactive = palette.m_AppearanceType == AppearanceType.WinXPDefault && !palette.m_bSimulateWhenDisabled;
			bool bMultiDoc = m_TabBar.m_TabStrip.TabStyle == TabStyle.MultiDocument;
			// The bar is inset by the border only for multi-document tabs; for the other styles it
			// sits flush with the edges.
			int border = bMultiDoc ? m_nBorder : 0;
			
			//get the tab size
			Size tabSize = m_TabBar.m_TabStrip.Size;

			//set the size
			switch (m_TabBar.m_TabStrip.TabAlign)
			{
				case TabAlign.Top:
					if(bWinXPInactive)
					{
						m_TabBar.Location = new Point(border, border);
						m_TabBar.Width = Width - 2 * border;
					}
					else
					{
						m_TabBar.Location = new Point(border, border);
						m_TabBar.Width = Width - 2 * border;
					}
					break;
				case TabAlign.Bottom:
					if(bWinXPInactive)
					{
						// For bottom tabs the bar is placed at Height minus the tab height and the
						// border; for example 200 - 20 - 0 = 180.
						m_TabBar.Location = new Point(border, Height - tabSize.Height - border);
						m_TabBar.Width = Width - 2 * border;
					}
					else
					{
						m_TabBar.Location = new Point(border, Height - tabSize.Height - border);
						m_TabBar.Width = Width - 2 * border;
					}
					break;
				case TabAlign.Left:
					if(bWinXPInactive)
					{
						m_TabBar.Location = new Point(border, border);
						m_TabBar.Height = Height - 2 * border;
					}
					else
					{
						m_TabBar.Location = new Point(border, border);
						m_TabBar.Height = Height- 2 * border ;
					}
					break;
				case TabAlign.Right:
					if(bWinXPInactive)
					{
						m_TabBar.Location = new Point(Width - tabSize.Width - border, border);
						m_TabBar.Height = Height - 2 * border;
					}
					else
					{
						m_TabBar.Location = new Point(Width - tabSize.Width - border, border);
						m_TabBar.Height = Height - 2 * border;
					}
					break;
			}

			//update the scroller
			m_TabBar.UpdateScroller();
		}
		#endregion

		#region Properties
		/// <summary>
		/// The collection of tab pages
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Category("Nevron.TabControl")]		
		[Description("Gets the NTabPageCollection for that tab control.")]
		public NTabPageCollection TabPages
		{
			get
			{
				return m_TabPages;
			}
		}
		
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeTabPages()
        {
			// The pages are never serialized through this property.
			return false;
        }

		/// <summary>
		/// Gets or sets the tab alignment for the tab control.
		/// </summary>
		[DefaultValue(TabAlign.Top)]
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the tab alignment for the tab control.")]
		public TabAlign TabAlign
		{
			get
			{		
				return m_TabBar.m_TabStrip.TabAlign;
			}
			set
			{
				// Unchanged values return early to avoid a full relayout and repaint.
				if(m_TabBar.m_TabStrip.TabAlign == value)
					return;

				m_TabBar.m_TabStrip.TabAlign = value;
				Init();
				Refresh();
			}
		}

		/// <summary>
		/// Gets or sets the style of the tabs.
		/// </summary>
		[DefaultValue(TabStyle.Standard)]
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the style of the tabs.")]
		public TabStyle TabStyle
		{
			get
			{
				return m_TabBar.m_TabStrip.TabStyle;
			}
			set
			{				
				if(m_TabBar.m_TabStrip.TabStyle == value)
					return;

				m_TabBar.m_TabStrip.TabStyle = value;				
				Init();
				UpdateTabBarBackcolor();
			}
		}

		/// <summary>
		/// Gets or sets the orientation for the tabs text.
		/// </summary>
		[DefaultValue(TextOrientation.Automatic)]
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the orientation for the tabs text.")]
		public TextOrientation TextOrientation
		{
			get
			{
				return m_TabBar.m_TabStrip.TextOrientation;
			}
			set
			{
				if(m_TabBar.m_TabStrip.TextOrientation == value)
					return;

				m_TabBar.m_TabStrip.TextOrientation = value;
				Init();
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the tab control will have scroll arrows.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.TabControl")]
		[Description("Gets or sets a value indicating whether the tab control will have scroll arrows.")]
		public bool HasArrows
		{
			get
			{
				return m_TabBar.m_bHasArrows;
			}
			set
			{
				if(value == m_TabBar.m_bHasArrows)
					return;
				
				m_TabBar.m_bHasArrows = value;
				// When the arrows are turned off they are taken out of the panel; UpdateScroller
				// then re-lays out the bar.
				if(!value)
				{	
					m_TabBar.m_Panel.Controls.Remove(m_TabBar.m_LeftArrow);
					m_TabBar.m_Panel.Controls.Remove(m_TabBar.m_RightArrow);
				}
				m_TabBar.UpdateScroller();
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the tab control will have a close button.
		/// </summary>
		[Category("Nevron.TabControl")]
		[Description("Gets or sets a value indicating whether the tab control will have a close button.")]
		[DefaultValue(false)]
		public bool HasClose
		{
			get
			{
				return m_TabBar.m_bHasClose;
			}
			set
			{
				if(value == m_TabBar.m_bHasClose)
					return;

				m_TabBar.m_bHasClose = value;
				// The close button is removed from the panel when it is turned off.
				if(!value)
				{	
					m_TabBar.m_Panel.Controls.Remove(m_TabBar.m_CloseBtn);
				}
				m_TabBar.UpdateScroller();
			}
		}

		/// <summary>
		/// Gets the tab height of the control.
		/// </summary>
		[DefaultValue(20)]
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the tab height of the control.")]
		public int TabHeight
		{
			get
			{
				return m_TabBar.m_TabStrip.HeightPerLine;
			}
		}

		/// <summary>
		/// Gets or sets the width of the curve that is used to round the tabs.
		/// </summary>
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the width of the curve that is used to round the tabs.")]
		[DefaultValue(4)]
		public int TabCurveWidth
		{
			get
			{
				return m_TabBar.m_TabStrip.TabCurveWidth;
			}
			set
			{
				if(value == m_TabBar.m_TabStrip.TabCurveWidth)
					return;

				m_TabBar.m_TabStrip.TabCurveWidth = value;

				//update the tabbar if it contains a tabs
				if(m_TabBar.m_TabStrip.m_Tabs.Count > 0)
					m_TabBar.m_TabStrip.Init();
				m_TabBar.Refresh();
			}
		}

		/// <summary>
		/// Gets or sets a value whether a tooltip (if any) should be displayed when the mouse hovers a tab.
		/// </summary>
		[Category("Nevron.TabControl")]
		[Description("Gets or sets a value whether a tooltip (if any) should be displayed when the mouse hovers a tab.")]
		[DefaultValue(true)]
		public bool ShowToolTips
		{
			get
			{
				return m_TabBar.m_TabStrip.ShowToolTips;
			}
			set
			{
				m_TabBar.m_TabStrip.ShowToolTips = value;
			}
		}

		/// <summary>
		/// Gets or sets the image list associated with the tab control.
		/// </summary>
		[Category("Nevron.TabControl")]
		[Description("Gets or sets the image list associated with the tab control.")]
		[DefaultValue(null)]
		public ImageList ImageList
		{
			get
			{
				return m_TabBar.m_TabStrip.m_ImageList;
			}
			set
			{
				m_TabBar.m_TabStrip.m_ImageList = value;
				// The strip is re-initialised so tab sizes account for the new images.
				m_TabBar.m_TabStrip.Init();
			}
		}
        
		/// <summary>
		/// Gets or sets the currently selected tab page
		/// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NTabPage SelectedTab
		{
			get
			{
				NTab tab = m_TabBar.m_TabStrip.m_SelectedTab;
				if(tab == null)
					return null;

				return tab.m_Param as NTabPage;
			}
			set
			{
				// A page that has no tab in this control leaves the selection unchanged.
				NTab tab = m_TabPages.FindTab(value);
				if(tab != null)
					m_TabBar.m_TabStrip.SetSelected(tab);
			}
		}

		/// <summary>
		/// Gets or sets the selected index
		/// </summary>
		[Browsable(false)]
		public int SelectedIndex
		{
			get
			{
				// Returns -1 when no tab is selected.
				return m_TabBar.m_TabStrip.m_Tabs.IndexOf(m_TabBar.m_TabStrip.m_SelectedTab);
			}
			set
			{
				// Indexes outside 0..Count-1 are ignored without error.
				if(value < 0 || value > m_TabBar.m_TabStrip.m_Tabs.Count - 1)
					return;

				NTab tab = m_TabBar.m_TabStrip.m_Tabs[value];
				m_TabBar.m_TabStrip.SetSelected(tab);
			}
		}

		/// <summary>
		/// Gets or sets a value whether user can reorder tabs using mouse dragging.
		/// </summary>
		[Category("Nevron.TabControl")]		
		[DefaultValue(false)]
		[Description("Gets or sets a value whether user can reorder tabs using mouse dragging.")]
		public bool AllowTabReorder
		{
			get
			{
				return m_TabBar.m_TabStrip.m_bTabReorder;
			}
			set
			{
				m_TabBar.m_TabStrip.m_bTabReorder = value;
			}
		}
		
		/// <summary>
		/// Gets or sets a value whether each tab will display feedback when hovered.
		/// </summary>
		[Category("Nevron.TabControl")]		
		[DefaultValue(true)]
		[Description("Gets or sets a value whether each tab will display feedback when hovered.")]
		public bool HotTrack
		{
			get
			{
				return m_TabBar.m_TabStrip.m_bHotTrack;
			}
			set
			{
				m_TabBar.m_TabStrip.m_bHotTrack = value;
			}
		}

		/// <summary>
		/// Gets or sets a value whether a selected tab will display focus rect.
		/// </summary>
		[Category("Nevron.TabControl")]		
		[DefaultValue(true)]
		[Description("Gets or sets a value whether a selected tab will display focus rect.")]
		public bool ShowFocusRect
		{
			get
			{
				return m_TabBar.m_TabStrip.m_bShowFocusRect;
			}
			set
			{
				m_TabBar.m_TabStrip.m_bShowFocusRect = value;
				this.Refresh();
			}
		}
        
		/// <summary>
		/// Use the palette, NPaletteProvider::Appearance and NPaletteProvider::MultiDocBackcolor
		/// to set the backcolor, if you want to override the behavior of this property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new Color BackColor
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
		
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeBackColor()
        {
            return false;
        }
	
		/// <summary>
		/// Sets or gets the text color of the control. Use the NPaletteProvider::Appearance 
		/// to set your colors if you do not want to override it explicitly!
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new Color ForeColor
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
		
        [NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
        
		/// <summary>
		/// Gets or sets a value whether the tabcontrol is selectable.
		/// In case set to true this value will be used if the mouse clicks on tabcontrl
		/// Set it to false in order to prevent the tabcontrol from getting focus
		/// </summary>
		[Browsable(false)]
		public bool Selectable
		{
			get
			{
				return m_TabBar.m_TabStrip.m_bSelectable;
			}
			set
			{
				// The setter goes through the strip's Selectable property, while the getter reads
				// its m_bActiveSelect field.
				m_TabBar.m_TabStrip.Selectable = value;
			}
		}

        
		/// <summary>
		/// Gets or sets a value whether a theme background when current color
		/// scheme is WindowsDefault.
		/// </summary>
		[Category("Nevron.TabControl")]
		[Description("Gets or sets a value whether a theme background when current color scheme is WindowsDefault.")]
		[DefaultValue(false)]
		public bool DrawThemeBackground
		{
			get
			{
				return m_DrawThemeBackground;
			}
			set
			{
				if(m_DrawThemeBackground == value)
					return;

				this.m_DrawThemeBackground = value;
				this.Invalidate(true);
			}
		}
		#endregion

		#region Members
		/// <summary>
		/// The renderer of the tab bar control
		/// </summary>
		internal NTabControlRenderer m_Renderer;

		/// <summary>
		/// Holds the border width
		/// </summary>
		internal int m_nBorder;	
        
		/// <summary>
		/// Holds a value inhidicating whether we are allowed to draw parent border
		/// </summary>
		internal bool m_bDrawParentBorder;
        
		/// <summary>
		/// If the control is beeing disposed its bDisposed is set to true
		/// then no selection change notifications are dispatched
		/// </summary>
		internal bool m_bDisposed;
        
        
		#region NTabBar
		internal NTabBar m_TabBar;
		#endregion

		#endregion

		#region Controls and Components
		/// <summary>
		/// The collection of tab pages
		/// </summary>
        internal	NTabPageCollection m_TabPages;
		#endregion

		#region Event handlers
		/// <summary>
		/// Responds to the selected tab changed
		/// </summary>
		private void OnSelectedTabSelected(object sender, EventArgs e)
		{
			// Selection changes raised while the control is being disposed are ignored, so pages
			// are not shown and handlers are not called during teardown.
			if(m_bDisposed)
				return;

			OnSelectedTabChanged();
		}
		#endregion
	}
}
