using System;

using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	// Represents tab page used in a NTabControl class 
    // ---------------------------------------------------------------------------
    [ToolboxItem(false)]
    [DesignerAttribute(typeof(NTabPageDesigner))]
    public class NTabPage : Panel, INRendererProvider, INPaletteProvider, INImageListProvider, INUpdateable
	{
        // The tooltip text
        [NCloneableField]
		internal string m_sToolTipText;

        // Index of the image
        [NCloneableField]
		internal int m_iImageIndex;
		
        // Collection the tab page belongs to
        internal NTabPageCollection m_Collection;

        // Associated tab
	    internal NTab m_Tab;

        // Constructor that inits this tab page with default values
        // ---------------------------------------------------------------------------
        public NTabPage()
        {
            // Initialize members: Init persistent, contained members with
            //                     ctor. Init non-persistent, non-contained
            //                     members with -1, 0, null, true or false.
            this.Dock = DockStyle.Fill;
            this.ResizeRedraw = true;
            this.Visible = false;
            this.Text = "NTabPage";
            this.m_sToolTipText = "";
            this.m_iImageIndex = -1;
            this.m_Collection = null;
        }
        
        // Constructor that inits this object with default values and a parent tab control
        // ---------------------------------------------------------------------------
        public NTabPage(NTab tab) : this()
        {
            this.m_Tab = tab;
        }

        // Updates this control from another control
        // ---------------------------------------------------------------------------
	    public void UpdateFrom(Object from)
	    {
		    // Copies marked cloneable fields (tooltip and image index) and then control values
		    // from another tab page; any other type is rejected.
		    if (!(from is NTabPage))
			    throw new ArgumentException("The object to update from should be a NTabPage!");

            // Copy all fields
            NUISystem.CopyCloneableFields(from, this);

            NTabPage page = from as NTabPage;
            NUISystem.CopyControlValues(page, this);
	    }

        // INPaletteProvider implementation
        // ---------------------------------------------------------------------------
        public virtual void ApplyPalette(NPalette palette)
        {
            if (palette == null)
                return;

            NUIManager.UpdateChildControls(this, palette);
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public NUIRenderer Renderer
        {
            // Renderer comes only from a parent NTabControl; a page outside one has no renderer or
            // palette. Neither can be set from the page.
            get
            {
                if ((!(this.Parent is NTabControl)))
                    return null;
                return ((NTabControl) this.Parent).m_Renderer;
            }
            set
            {
                throw new ArgumentException("You are not allowed to set the renderer of a tab control through a child tabpage!");
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public NPalette Palette
        {
            get
            {
                NUIRenderer renderer = this.Renderer;
                if (renderer == null)
                    return null;
                return this.Renderer.m_Palette;
            }
            set
            {
                throw new ArgumentException("You are not allowed to set the Palette through a NTabPage object.");
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public PaletteInheritance PaletteInheritance
        {
            get
            {
                // A page always inherits the whole palette from its tab control; setting is
                // ignored.
                return PaletteInheritance.All;
            }
            set
            {
            }
        }


        // INimageListProvider Members
        // ---------------------------------------------------------------------------
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public ImageList ImageList
        {
	        get
	        {
		        if (this.Parent == null)
			        return null;

		        // Image list belongs to the parent tab control; the cast throws if the parent is
		        // another control type.
		        return ((NTabControl)this.Parent).m_TabBar.m_TabStrip.m_ImageList;
	        }
	        set
	        {
		        MessageBox.Show("You may not set the imagelist through the tabpage. Use its parent instead.");
	        }
        }

        // System.Windows.Forms.Control Members - painting
        // ---------------------------------------------------------------------------
        protected override void OnPaintBackground(PaintEventArgs e)
        {
        
	        NTabControl tabControl = (this.Parent as NTabControl);
	
	        if (tabControl == null)
	        {
		        base.OnPaintBackground(e);
		        return;
	        }

	        // Check for xp theme because we may have a transparent border
	        if (tabControl.m_Renderer.m_Palette.IsXPThemeEnabled && tabControl.DrawThemeBackground == true)
	        {
		        // Copy parent background
		        NUIRenderer.DrawThemeParentBackground(this.Handle, e.Graphics, this.ClientRectangle);
	        }
	        else
		        base.OnPaintBackground(e);
        }

        // System.Windows.Forms.Control Members
        // ---------------------------------------------------------------------------
        protected override void OnControlAdded(ControlEventArgs e)
        {
	        base.OnControlAdded(e);
	
	        // Newly added children take the page's palette right away; skipped until the page has
	        // a parent, since the palette comes from it.
	        if (this.Parent == null)
		        return;

	        Control control = e.Control;
	        NUIManager.ApplyPalette(control, this.Palette, false);
	        control.Refresh();
        }
      
        // Saves changes to the owner's collection
	    internal void UpdateTab()
	    {
		    if (this.m_Tab == null)
			    return;

		    // Set members
		    this.m_Tab.m_nImageIndex = this.m_iImageIndex;
		    this.m_Tab.m_sText = this.Text;
            this.m_Tab.m_sTooltip = this.m_sToolTipText;
	    }



	    // Occultation of properties
	
	    // Text :
	
	    // Occultate Text and update the collection on change
	    // ---------------------------------------------------------------------------
         [Browsable(true)]
         [EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
	    {
		    get
		    {
			    return base.Text;
		    }
		    set
		    {
			    // Store before UpdateTab so the tab receives the new caption; the parent then
			    // reinitialises because the caption can change tab sizes.
			    base.Text = value;
			
			    // Update
			    this.UpdateTab();

                // set height so that the font size is taken into account
                if ( this.Parent != null )
			        ((NTabControl)this.Parent).Init();
            }
	    }

	    // ToolTipText

	    // Occultate ToolTipText and update the collection on change
	    // ---------------------------------------------------------------------------
	    [Description("Gets or sets the tooltip text value for the tab page.")]
        [DefaultValue("")]
        [Category("Nevron.TabPage")]
	    public string ToolTipText
	    {
		    get
		    {
			    return this.m_sToolTipText;
		    }
		    set
		    {
			    // Check for changes
			    if (value == this.m_sToolTipText)
				    return;

			    // Store new value and update collection
			    this.m_sToolTipText = value;
			    this.UpdateTab();
		    }
	    }

	    // Dock

	    // Does not allow the user to change the dock - if possible you can implement adjustable tabs!
	    // ---------------------------------------------------------------------------
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
	    public new DockStyle Dock
	    {
		    get
		    {
			    return base.Dock;
		    }
		    set
		    {
			    // Do only fill
			    if (value != DockStyle.Fill)
				    return;
			
			    // Store dock style
			    base.Dock = value;
		    }
	    }

	    // ImageIndex

	    // Occultate ImageIndex and update the collection on change
	    // ---------------------------------------------------------------------------
	    [Editor(typeof(NTabPageImageIndexEditor), typeof(UITypeEditor))]
        [Category("Nevron.TabPage")]
	    [Description("Gets or sets the image index for the tabpage.")]
	    [DefaultValue(-1)]
	    public int ImageIndex
	    {
		    get
		    {
			    return m_iImageIndex;
		    }
		    set
		    {
			    // Don't update if same
			    if (value == this.m_iImageIndex)
				    return;

			    // Store new value and update collection
			    this.m_iImageIndex = value;
			    this.UpdateTab();

                // Update all tab controls
                if (this.Parent == null)
                    return;

                ((NTabControl) this.Parent).m_TabBar.m_TabStrip.Init();
            }
	    }

        // Make background color invisible to the user
        // ---------------------------------------------------------------------------
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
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

        /// <summary>
        /// Colours follow the palette, so they are never written by the designer.
        /// </summary>
        [Nevron.Utility.NObfuscatorVisible(false)]
        private bool ShouldSerializeBackColor()
        {
            return false;
        }
        // Make fore color invisible to the user
        // ---------------------------------------------------------------------------
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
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

        [Nevron.Utility.NObfuscatorVisible(false)]
        private bool ShouldSerializeForeColor()
        {
            return false;
        }
	}

}
