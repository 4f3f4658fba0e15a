using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls 
{
	/// <summary>
	/// Summary description for ContextMenu.
	/// </summary>
	[ToolboxBitmap(typeof(NContextMenu), "Resources.ToolboxBitmaps.NContextMenu.bmp")]
	[Designer(typeof(ContextMenuDesigner))]
	[LicenseProvider(typeof(XLicenseProvider))]
	public partial class NContextMenu : Component
	{
        /// <summary>
        /// The menu window hosted by the context menu.
        /// </summary>
        protected internal MenuWindow m_Menu; // Holds the actual menu
        //key for the CommandClick event
        private static object EventCommandClick;
        
        //constructor
        public NContextMenu()
		{
			// The license is checked before the menu window is created.
			LicenseManager.IsValid( this.GetType() );
			
			m_Menu = new MenuWindow();

			// Attach notifications
			m_Menu.CommandClick += new CommandEventHandler(this.OnCommandClick);
			// OnMenuClosed is empty by default. Subclasses override it to react when the menu
			// closes.
			m_Menu.Closed += new EventHandler(OnMenuClosed);
		}
        /// <summary>
        /// Intializes a context menu with the specified manager
        /// </summary>
        /// <param name="manager"></param>
        public NContextMenu(NCommandBarsManager manager)
            : this()
        {
            m_Menu.m_Manager = manager;
        }
        static NContextMenu()
        {
            EventCommandClick = new object();
        }

        #region Event Processing
        /// <summary>
        /// Fired when a command hosted by the NContextMenu is clicked
        /// </summary>
        [Category("Nevron.ContextMenu")]
        [Description("Fired when a command hosted by the NContextMenu is clicked.")]
        public event CommandEventHandler CommandClick
        {
            add
            {
                // Handlers are kept in the component's Events list under a single static key,
                // which all instances share.
                this.Events.AddHandler(EventCommandClick, value);
            }
            remove
            {
                this.Events.RemoveHandler(EventCommandClick, value);
            }
        }
        #endregion

        #region Interface Impementations
        #region Component
        /// <summary>
        /// Overriden Dispose method
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Dispose of the menu
            if (disposing && m_Menu != null)
                m_Menu.Dispose();

            base.Dispose(disposing);
        }
        #endregion
        #endregion

        #region Public Methods
        /// <summary>
        /// Pops up the context menu at the specified coordinates
        /// </summary>
        /// <param name="screenLocation"></param>
        public virtual void Show(Point screenLocation)
		{
			// The palette is looked up again on every Show. It is copied into the renderer's own
			// palette, so changes to the owner, manager or global palette since the last show are
			// picked up.
			m_Menu.m_Renderer.m_Palette.Copy(GetPalette());
            m_Menu.Show(screenLocation); 
		}
        /// <summary>
        /// Pops up the context menu at the specified coordinates and assigns a specified owner.
        /// </summary>
        /// <param name="owner"></param>
        /// <param name="screenLocation"></param>
        public virtual void Show(object owner, Point screenLocation)
        {
            // The owner is set before showing, so GetPalette can use it to pick the palette.
            m_Menu.m_Owner = owner;
            Show(screenLocation);
        }
        /// <summary>
        /// Gets a service from the ServiceSite object.
        /// </summary>
        /// <param name="t"></param>
        /// <returns></returns>
        internal object GetServiceInternal(Type t)
        {
            return GetService(t);
        }
        #endregion

        #region Event Routing
        /// <summary>
        /// Called when a command in the menu is clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void OnCommandClick(object sender, CommandEventArgs e)
        {
            CommandEventHandler cHandler;

            // fire command click event if any
            cHandler = this.Events[EventCommandClick] as CommandEventHandler;
            if (cHandler != null)
                cHandler(this, e);
        }
        /// <summary>
        /// Called when the menu closes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void OnMenuClosed(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Returns the NPalette used to paint the ContextMenu
        /// </summary>
        /// <returns></returns>
        protected virtual NPalette GetPalette()
        {
            // Order of palette sources: first the owner, if it provides a palette, then the
            // manager, then the global NUIManager palette.
            if (m_Menu.m_Owner is INPaletteProvider)
                return ((INPaletteProvider)m_Menu.m_Owner).Palette;

            if (m_Menu.m_Manager != null)
                return m_Menu.m_Manager.m_Palette;

            return NUIManager.m_Palette;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets the NCommandCollection for the NContextMenu.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Nevron.ContextMenu")]
        [Description("Gets the NCommandCollection for the NContextMenu.")]
        public NCommandCollection Commands
        {
            get
            {
                return m_Menu.m_Commands;
            }
        }
        /// <summary>
        /// Gets or sets the ImageList for the NContextMenu.
        /// </summary>
        [Category("Nevron.ContextMenu")]
        [Description("Gets or sets the ImageList for the NContextMenu.")]
        [DefaultValue(null)]
        public ImageList ImageList
        {
            get
            {
                return m_Menu.ImageList;
            }
            set
            {
                m_Menu.ImageList = value;
            }
        }
        /// <summary>
        /// Gets or sets the NPalette used to render the NContextMenu.
        /// </summary>
        [Description("Gets or sets the NPalette used to render the NContextMenu.")]
        [Category("Nevron.ContextMenu")]
        public NPalette Palette
        {
            get
            {
                return m_Menu.m_Renderer.m_Palette;
            }
            set
            {
                if (value == null)
                    throw new ArgumentException("You may not assign null as Palette.");

                // The current inheritance flags carry over to the new palette. This keeps
                // PaletteInheritance unchanged when Palette is replaced.
                value.m_InheritanceFlags          = m_Menu.m_Renderer.m_Palette.m_InheritanceFlags;
                m_Menu.m_Renderer.m_Palette = value;
            }
        }
        /// <summary>
        /// Gets or sets a value which Palette value will be applied on a higher level Palette change.
        /// </summary>
        [Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
        [DefaultValue(PaletteInheritance.All)]
        [Category("Nevron.ContextMenu")]
        public PaletteInheritance PaletteInheritance
        {
            get
            {
                return m_Menu.m_Renderer.m_Palette.m_InheritanceFlags;
            }
            set
            {
                m_Menu.m_Renderer.m_Palette.m_InheritanceFlags = value;
            }
        }
        /// <summary>
        /// Determines whether to serailize the palette or not
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette()
        {
            return this.m_Menu.m_Renderer.m_Palette.ShouldSerialize();
        }
        /// <summary>
        /// Gets a value indicating whether the context menu is in Design Mode
        /// </summary>
        internal bool IsDesignMode
        {
            get
            {
                return DesignMode;
            }
        }
        /// <summary>
        /// Gets or sets the customization options for the context menu.
        /// </summary>
        [Description("Gets or sets the customization options for the context menu.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Nevron.ContextMenu")]
        public NMenuOptions MenuOptions
        {
            get
            {
                return this.m_Menu.m_Options;
            }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("Menu Options");

                this.m_Menu.m_Options = value;
            }
        }
        #endregion
	}

    #region NGlobalMenuOptions Class

    [Editor(typeof(NGlobalMenuOptionsEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public class NGlobalMenuOptions
        : INPropertyPageProvider
    {
        #region Constructors
        public NGlobalMenuOptions()
        {
            Reset();
        }
        #endregion

        #region Overrides
        public override string ToString()
        {
            return "Global Menus Options";
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Copies the specified props
        /// </summary>
        /// <param name="props"></param>
        public void Copy(NGlobalMenuOptions props)
        {
            // Copy works by reflection over every instance field, public or not. A field added
            // later is copied by reference with no extra code. Fields declared only in subclasses
            // are read from props, so props must be of the same type as this or a subclass of it.
            BindingFlags flags = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
                
            System.Reflection.FieldInfo[] aFields = this.GetType().GetFields(flags);

            int iCount = aFields.Length;
            for (int i = 0; i < iCount; i++)
                aFields[i].SetValue(this, aFields[i].GetValue(props));
        }
        /// <summary>
        /// Reset to default values.
        /// </summary>
        public void Reset()
        {
            m_Animation = MenuAnimation.Fade;
            m_iShadowOffset = 4;
            m_bHasShadow = true;
            m_iAnimationLength = 150;
            m_iHoverDelay = 250;
            m_ShadowColor = Color.FromArgb(100, SystemColors.ControlDarkDark);

            m_Type = typeof(NMenuWindow);
        }
        /// <summary>
        /// Shows the global menu options editor
        /// </summary>
        /// <returns></returns>
        public DialogResult ShowEditor()
        {
            //create a clone and call show editor
            NGlobalMenuOptions props = new NGlobalMenuOptions();
            // The editor works on a copy. The changes are copied back only when the dialog returns
            // OK, so Cancel leaves this object unchanged.
            props.Copy(this);

			//create a form
			NGlobalMenuOptionsPage page = new NGlobalMenuOptionsPage(props);

			//create a dialog
			NDialogWindow dlg = new NDialogWindow(page);
			DialogResult result = dlg.ShowDialog();

			if (result == DialogResult.OK)
				Copy(props); 

			// Only this overload disposes the dialog. The palette overload returns without
			// disposing it.
			dlg.Dispose();
			return result;
		}
        /// <summary>
        /// Shows the global menu options editor
        /// </summary>
        /// <param name="pall"></param>
        /// <returns></returns>
        public DialogResult ShowEditor(NPalette pall)
        {
            //create a clone and call show editor
            NGlobalMenuOptions props = new NGlobalMenuOptions();
            props.Copy(this);

			//create a form
			NGlobalMenuOptionsPage page = new NGlobalMenuOptionsPage(props);

			//create a dialog
			NDialogWindow dlg = new NDialogWindow(page);
			// A null palette leaves the dialog with its default look.
			if (pall != null)
				NUIManager.ApplyPalette(dlg, pall);
			DialogResult result = dlg.ShowDialog();

			if (result == DialogResult.OK)
				Copy(props); 

			return result; 
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets a preference page for this NMenuProperties object
        /// </summary>
        [Browsable(false)]
        public NPropertyPage PropertyPage
        {
            get
            {
                return new NGlobalMenuOptionsPage(this);
            }
        }
		/// <summary>
		/// Gets or sets the animation type for menus.
        /// </summary>
		[Category("Nevron.MenuProperties")]
        [DefaultValue(MenuAnimation.Fade)]
		[Description("Gets or sets the animation type for menus.")]
        public MenuAnimation Animation
        {
            get
            {
                return m_Animation;
            }
            set
            {
                m_Animation = value;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether the menu window displays shadow.
        /// </summary>
        [Description("Gets or sets a value indicating whether the menu window displays shadow.")]
        [DefaultValue(true)]
        [Category("Nevron.MenuProperties")]
        public bool HasShadow
        {
            get
            {
                return m_bHasShadow;
            }
            set
            {
                m_bHasShadow = value;
            }
        }
        /// <summary>
        /// Gets or sets a value between 1 and 10 which specifies the offset for shadows(if any).
        /// </summary>
        [Description("Gets or sets a value between 1 and 10 which specifies the offset for shadows(if any).")]
        [DefaultValue(4)]
        [Category("Nevron.MenuProperties")]
        public int ShadowOffset
        {
            get
            {
                return m_iShadowOffset;
            }
            set
            {
                if (value < 1 || value > 10)
                    throw new ArgumentException("The specified value must be between 1 and 10");

                m_iShadowOffset = value;
            }
        }
        /// <summary>
        /// Gets or sets a value between 50 and 500 which specifies the time of menu animation (if any).
        /// </summary>
        [Description("Gets or sets a value between 50 and 500 which specifies the time of menu animation (if any).")]
        [DefaultValue(150)]
        [Category("Nevron.MenuProperties")]
        public int AnimationLength
        {
            get
            {
                return m_iAnimationLength;
            }
            set
            {
                if (value < 50 || value > 500)
                    throw new ArgumentException("The specified value must be between 50 and 500");

                m_iAnimationLength = value;
            }
        }
        /// <summary>
        /// Gets or sets a value between 100 and 1000 which specifies the delay before a command will display its child menu when hovered.
        /// </summary>
        [Description("Gets or sets a value between 100 and 1000 which specifies the delay before a command will display its child menu when hovered.")]
        [DefaultValue(250)]
        [Category("Nevron.MenuProperties")]
        public int DropDownDelay
        {
            get
            {
                return m_iHoverDelay;
            }
            set
            {
                if (value < 100 || value > 1000)
                    throw new ArgumentException("The specified value must be between 100 and 1000");

                m_iHoverDelay = value;
            }
        }
        /// <summary>
        /// Gets or sets the color used to fill shadow areas.
        /// </summary>
        [Description("Gets or sets the color used to fill shadow areas.")]
        [Category("Nevron.MenuProperties")]
        public Color ShadowColor
        {
            get
            {
                return m_ShadowColor;
            }
            set
            {
                // A color that compares equal to the current one, with the alpha included, is
                // ignored.
                if (NColorHelper.AreEqual(m_ShadowColor, value, true))
                    return;

                m_ShadowColor = value;
            }
        }
        /// <summary>
        /// Determines whether the ShadowColor property will be serialized
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeShadowColor()
        {
            // This must match the default set in Reset, or the value reset by the designer would
            // still be serialized.
            Color defaultValue = Color.FromArgb(100, SystemColors.ControlDarkDark);
            return !(NColorHelper.AreEqual(m_ShadowColor, defaultValue, true));
        }

        public Type DefaultMenuType
        {
            get
            {
                return m_Type;
            }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("Default Menu Type");

                m_Type = value;
            }
        }
        #endregion

        #region Fields
        //menu animation type
        internal MenuAnimation m_Animation;
		//draw shadow or not
        internal bool m_bHasShadow;
		//shadow offset of menus
        internal int m_iShadowOffset;
		//time in milliseconds used for animating menus
        internal int m_iAnimationLength;
		//delay between time the mouse hovers a command that drops a menu and time the menu will be displayed
        internal int m_iHoverDelay;
        //color used to fill the shadows
        internal Color m_ShadowColor;
        //default menu type, if you create a descendant you may wish to set the value of this field 
        internal Type m_Type;
        #endregion

        #region Second names
        internal Type m_tDefaultMenuType { get { return m_Type; } }
        internal int DropDownHoverDelay { get { return DropDownDelay; } }
        #endregion
    }
    #endregion

    /// <summary>
    /// Summary description for NToolbarRenderer.
    /// </summary>
    public class NToolbarRenderer : NCommandRenderer
    {
        #region Constructors
        /// <summary>
        /// Creates a renderer for the specified parent
        /// </summary>
        /// <param name="parent"></param>
        public NToolbarRenderer(NCommandParent parent)
            : base(parent)
        {
        }
        #endregion
        #region Counting Methods (GetXX methods)
        /// <summary>
        /// Returns the bounds of the text we will render for the command in the current parent
        /// </summary>
        /// <param name="comm"></param>
        /// <returns></returns>
        protected internal override Rectangle GetTextRect(NCommand comm)
        {
            // Return Empty if the style is image only
            if (comm.m_State.m_TextStyle == CommandStyle.Image)
                return Rectangle.Empty;

            // Here we just calculate so we do not cache
            Rectangle rImageRect = GetImageRect(comm);
            Rectangle rTextRect = new Rectangle();
            Rectangle rBounds   = comm.m_State.m_Bounds;
            bool      bHasArrow =  comm.HasDropArrow();
            int       iArrowWidth = bHasArrow ? m_Parent.m_iArrowWidth : 0;
            //first set the following elements to be equal
            if (rImageRect == Rectangle.Empty)
            {
                rImageRect.X = comm.m_State.m_Bounds.Left;
                rImageRect.Y = comm.m_State.m_Bounds.Top;
            }
            //Now we will use "Switch on Enumeration rather than "if"s
            Size TextSize = comm.m_State.m_TextSize;
            Rectangle bounds;
            int x = 0, y = 0, Width = 0, Height = 0;
            switch (m_Parent.m_CommandLayout)
            {
                case CommandLayout.HorizontalSingleRow:
                case CommandLayout.HorizontalWrapping:
                case CommandLayout.VerticalMaxWidth:
                    // Centers the text in the space between the image's right edge and the drop
                    // arrow. Example: image right 20, bounds right 80, text width 30, arrow 10
                    // gives x = 20 + (80 - 30 - 20 - 10) / 2 = 30.
                    x = rImageRect.Right + (rBounds.Right - TextSize.Width - rImageRect.Right - iArrowWidth) / 2;
                    y = comm.m_State.m_Bounds.Top;
                    Width = TextSize.Width;
                    Height = comm.m_State.m_Bounds.Height;
                    break;
                case CommandLayout.VerticalSingleColumn:
                case CommandLayout.VerticalWrapping:
                    bounds = comm.m_State.m_Bounds;
                    x = bounds.Left - 2;
                    //center vertically for no wrap cases
                    y = rImageRect.Bottom + (rBounds.Bottom - TextSize.Width - rImageRect.Bottom) / 2;
                    Width = comm.m_State.m_Bounds.Width;
                    if (bHasArrow)
                        Width -= m_Parent.m_iArrowWidth;
                    // The rotated text runs vertically, so its height is the measured text width.
                    Height = TextSize.Width;
                    break;
            }

            rTextRect.X = x;
            rTextRect.Y = y;
            rTextRect.Width = Width;
            rTextRect.Height = Height;

            return rTextRect;
        }
        /// <summary>
        /// Returns the bounds of the image of the command in the current parent
        /// </summary>
        /// <param name="comm"></param>
        /// <returns></returns>
        protected internal override Rectangle GetImageRect(NCommand comm)
        {
            Image img = comm.GetImage();
            // Here we just calculate so we do not cache
            if ((comm.m_State.m_TextStyle == CommandStyle.Text) || (img == null))
                return Rectangle.Empty;

            Size szImage = m_Parent.m_iImageSize;
            Size szButton = m_Parent.m_iCommandSize;

            // Fix a bug for small size images
            szButton.Width = System.Math.Max(szButton.Width, szImage.Width + 4);
            szButton.Height = System.Math.Max(szButton.Height, szImage.Height + 4);

            Rectangle rBounds = comm.m_State.m_Bounds;
            int dx = 0;
            int dy = 0;
            bool bHasArrow = comm.HasDropArrow();
            int iArrowWidth = bHasArrow ? m_Parent.m_iArrowWidth : 0;


            switch (m_Parent.m_CommandLayout)
            {
                case CommandLayout.HorizontalSingleRow:
                case CommandLayout.HorizontalWrapping:
                case CommandLayout.VerticalMaxWidth:
                    // In horizontal layouts the image stays in a button-sized cell at the left
                    // edge and is centered over the full bounds height.
                    dx = (szButton.Width - szImage.Width) / 2 + 1;
                    dy = (rBounds.Height - szImage.Height) / 2;
                    break;
                case CommandLayout.VerticalSingleColumn:
                case CommandLayout.VerticalWrapping:
                    // In vertical layouts the image is centered across the width, with the arrow
                    // width left out, and sits in a button-sized cell at the top.
                    dx = (rBounds.Width - szImage.Width - iArrowWidth) / 2;
                    dy = (szButton.Height - szImage.Height) / 2 + 1;
                    break;

            }

            // Calculate the rect
            int left = comm.m_State.m_Bounds.Left + dx;
            int top = comm.m_State.m_Bounds.Top + dy;
            Rectangle rImage = new Rectangle(new Point(left, top), szImage);

            return rImage;
        }
        /// <summary>
        /// Returns the bounds of the drop menu arrow (if any) for the command
        /// </summary>
        /// <param name="comm"></param>
        /// <returns></returns>
        protected internal override Rectangle GetArrowRect(NCommand comm)
        {
            Rectangle bounds = comm.m_State.m_Bounds;
            int width = m_Parent.m_iArrowWidth;
            // The arrow always takes the rightmost m_iArrowWidth pixels across the full height,
            // whatever the layout.
            int x = bounds.Right - width;
            int y = bounds.Top;
            return new Rectangle(x, y, width, bounds.Height);
        }
        #endregion

        #region My Draw Methods
        /// <summary>
        /// Draws the drop menu arrow for the specified command
        /// </summary>
        /// <param name="comm"></param>
        /// <param name="g"></param>
        public override void DrawArrow(NCommand comm, Graphics g)
        {
            // In order to draw the arrow correctly we need to remove this flag
            m_Format.FormatFlags &= ~StringFormatFlags.DirectionVertical;
            CommandState state = comm.m_State.m_State;
            Rectangle rArrow = GetArrowRect(comm);
            Rectangle rFill = rArrow;
            rFill.Inflate(-1, -1);

            bool bDrawButton = false;

            if (state == CommandState.Hovered)
            {
                if (m_Parent.m_Timer.Enabled)
                    FillPush(g, rFill, LinearGradientMode.Vertical);

                bDrawButton = true;

                // With the XP style and XP theme enabled, the split-button edge is never drawn
                // over the arrow.
                if (m_Palette.m_Style == Style3D.XP && m_Palette.m_bXPThemeEnabled)
                    bDrawButton = false;

            }
            else if (state == CommandState.Pushed)
            {
                bDrawButton = true;

                if (m_Palette.m_Style == Style3D.XP && m_Palette.m_bXPThemeEnabled)
                    bDrawButton = false;
            }

            if (m_Parent.m_CommandLayout == CommandLayout.VerticalMaxWidth)
            {
                int d;
                Rectangle rTriangle = rArrow;
                rTriangle.Inflate(-2, 0);
                float width = rTriangle.Width;
                float height = rTriangle.Height;
                // The triangle width is three fifths of the shrunk arrow width, and its height is
                // twice that, so it points right. Example: arrow width 14 shrinks to 10, size = 6,
                // dx = 2. An odd size is rounded down to even so the triangle stays symmetric.
                float size = 3f * width / 5f;
                int dx = (int)System.Math.Round((width - size) / 2);
                int dy = (int)System.Math.Round((height - 2f * size) / 2);
                rTriangle.X += dx;
                rTriangle.Y += dy;
                d = (int)System.Math.Round(size);
                if (d % 2 != 0) d--;
                rTriangle.Width = d;
                rTriangle.Height = 2 * d;
                NUIRenderer.DrawArrow(g, rTriangle, Direction.Right, m_Brush.Color, true);
            }
            else if (m_DefFont.Name != "Marlett")
                // Without the symbol font (as under Mono) the "6" would show as a digit.
                NUIRenderer.DrawArrow(g, new Rectangle(rArrow.Left + rArrow.Width / 2 - 3, rArrow.Top + rArrow.Height / 2 - 1, 6, 3), Direction.Bottom, m_Brush.Color, true);
            else
                g.DrawString("6", m_DefFont, m_Brush, rArrow, m_Format);

            // The separator line is only drawn for hovered or pushed commands. Commands that
            // always drop down have no separate button part, so no line is drawn for them.
            if (!bDrawButton || comm.m_Props.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
                return;

            if (m_Palette.m_Style == Style3D.XP || (m_Palette.m_eLight3D == Style3D.Light3D))
            {
                // The order of the light and dark lines is swapped when pushed, so the edge looks
                // sunken instead of raised.
                if (comm.m_State.m_State == CommandState.Pushed)
                {
                    m_Pen.Color = NColorHelper.LightLight(m_Palette.m_ColorTable.m_Control.Color);
                    g.DrawLine(m_Pen, rArrow.Left, rArrow.Top, rArrow.Left, rArrow.Bottom - 2);
                    m_Pen.Color = NColorHelper.Dark(m_Palette.m_ColorTable.m_Control.Color);
                    g.DrawLine(m_Pen, rArrow.Left + 1, rArrow.Top, rArrow.Left + 1, rArrow.Bottom - 2);
                }
                else
                {
                    m_Pen.Color = NColorHelper.Dark(m_Palette.m_ColorTable.m_Control.Color);
                    g.DrawLine(m_Pen, rArrow.Left, rArrow.Top, rArrow.Left, rArrow.Bottom - 2);
                    m_Pen.Color = m_Palette.m_ColorTable.m_Control.LightLight;
                    g.DrawLine(m_Pen, rArrow.Left + 1, rArrow.Top, rArrow.Left + 1, rArrow.Bottom - 2);
                }

            }
            else
                g.DrawLine(m_Pen, rArrow.Left, rArrow.Top + 1, rArrow.Left, rArrow.Bottom - 2);
        }
        #endregion

        #region Drawing Methods
        /// <summary>
        /// If XPSTyle command bars manager not enabled draws a gradient padding background, otherwise calls base
        /// </summary>
        /// <param name="g"></param>
        protected internal override void DrawParentBackground(Graphics g)
        {
            if (m_Palette.IsXPThemeEnabled)
            {
                base.DrawParentBackground(g);
                return;
            }

            bool bFloating = m_Parent.Parent is NFloatingWindow;
            bool bGradient = m_Parent.m_CommandLayout == CommandLayout.HorizontalWrapping && bFloating;

            // The per-row gradient is only used for floating, horizontally wrapping toolbars that
            // have rows. In every other case the base painting is used.
            if (!bGradient || m_Parent.m_Layout.m_LayoutRows.m_lRows.Count == 0)
            {
                base.DrawParentBackground(g);
                return;
            }

            Size szParent = m_Parent.Size;
            int nRowCount = m_Parent.m_Layout.m_LayoutRows.m_lRows.Count;
            for (int i = 0; i < nRowCount; i++)
            {
                Row row = m_Parent.m_Layout.m_LayoutRows.m_lRows[i] as Row;
                Rectangle rRow = new Rectangle(0, row.m_Location.Y, szParent.Width, row.m_Size.Height);
                // Row sizes are forced to at least 1, because a gradient brush cannot be built
                // from a rectangle with zero width or height.
                rRow.Width = System.Math.Max(rRow.Width, 1);
                rRow.Height = System.Math.Max(rRow.Height, 1);
                Rectangle rExt = rRow;
                // The brush rect is made 1 pixel bigger on each side, so the gradient ends fall
                // outside the filled row. This avoids a wrapped edge line.
                rExt.Inflate(1, 1);
                LinearGradientBrush brGradient = new LinearGradientBrush(rExt, m_Palette.m_ColorTable.m_LightLight.Color, m_Palette.m_ColorTable.m_Dark.Color, LinearGradientMode.Vertical);
                brGradient.Blend = m_Blend;

                g.FillRectangle(brGradient, rRow);
                brGradient.Dispose();
            }

            //Paint the Highlighte line
            int nSpace = 1;
            // When there is a caption, the highlight line moves below it. The line at y = 1 is
            // drawn either way.
            if (m_Parent.m_bCaption) nSpace += m_Parent.m_CaptionHeight;
            m_Pen.Color = m_Palette.m_ColorTable.m_LightLight.Color;
            g.DrawLine(m_Pen, 0, nSpace, m_Parent.Width, nSpace);
            g.DrawLine(m_Pen, 0, 1, m_Parent.Width, 1);

            //Paint the Dark Line
            m_Pen.Color = m_Palette.m_ColorTable.m_Dark.Color;
            g.DrawLine(m_Pen, 0, m_Parent.Height - 1, m_Parent.Width, m_Parent.Height - 1);
        }
        protected internal override void DrawParentBorder(Graphics g)
        {
            if (m_Palette.IsXPThemeEnabled)
                return;

            NToolbar bar = m_Parent as NToolbar;

            // Floating docking toolbars draw no border here. Docked toolbars fall through to the
            // base border.
            if (bar is NDockingToolbar && ((NDockingToolbar)bar).m_DockStyle == DockStyle.None)
                return;

            base.DrawParentBorder(g);
        }
        #endregion
    }

    internal class MenuRenderer : NToolbarRenderer
    {
        internal MenuRenderer(NCommandParent parent)
            : base(parent)
        {
            m_Format.Alignment = StringAlignment.Center;
        }
        /// <summary>
        /// Calls Base and sets LineAlignment to Center
        /// </summary>
        protected internal override void UpdateStringFormat()
        {
            base.UpdateStringFormat();
            // Both alignments are set again after the base call, so menu text always stays
            // centered both ways.
            this.m_Format.LineAlignment = StringAlignment.Center;
            this.m_Format.Alignment = StringAlignment.Center;
        }
        /// <summary>
        /// Caption and Gripper
        /// </summary>
        /// <param name="g"></param>
        protected internal override void DrawParentBackground(Graphics g)
        {
            NMenuBar menu = m_Parent as NMenuBar;
            Rectangle rBounds = menu.ClientRectangle;
            // Floating menu bars use the toolbar painting. Docked ones take their background from
            // the parent instead, then draw the caption and the gripper on top.
            if (menu.m_DockStyle == DockStyle.None)
            {
                base.DrawParentBackground(g);
                return;
            }

            NUIRenderer.DrawTransparentBackground(g, menu.Parent, menu, rBounds);

            // Draw our caption
            if (m_Parent.m_bCaption)
                DrawCaption(g);

            rBounds = GetGripperRect();

            if (m_Parent.m_bHasGripper)
                DrawGripper(g, rBounds);
        }

        protected internal override void DrawParentBorder(Graphics g)
        {
        }
    }

    #region NMenuOptions Class

    [Serializable]
    [Editor(typeof(NMenuOptionsEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public partial class NMenuOptions
        : INPropertyPageProvider
    {
        #region Constructors
        /// <summary>
        /// Constructs a shared NMenuOptions object
        /// </summary>
        /// <param name="props">The shared properties</param>
        internal NMenuOptions(NCommandProperties props)
            : this()
        {
            // The shared command properties are stored so that size-affecting setters can
            // recalculate their shared state.
            m_Props = props;
        }
        /// <summary>
        /// Copies the state from another NMenuOptions object
        /// </summary>
        /// <param name="options">The NMenuOptions that you want to copy from.</param>
        public void Copy(NMenuOptions options)
        {
            //copy non-obj fields
            NUISystem.CopyFields(options, this);

            //copy obj fiels
            SetPalette(options.m_Palette);
            m_ImageInfo.Copy(options.m_ImageInfo);
        }
        #endregion
        
        #region Public Methods
        public DialogResult ShowEditor()
        {
            return ShowEditor(NUIManager.m_Palette);
        }
        public DialogResult ShowEditor(NPalette palette)
        {
            //create a clone and call show editor
            NMenuOptions options = new NMenuOptions();
            options.Copy(this);

            //create the preference page
            NMenuOptionsPage menupage = new NMenuOptionsPage(options);

            // Create a dialog with our preference page in it.
			NDialogWindow wnd = new NDialogWindow(menupage);

            NUIManager.ApplyPalette(wnd, palette);
            DialogResult result = wnd.ShowDialog();

            // Copy back
            if (result == DialogResult.OK)
                Copy(options);

            return result;
        }
        #endregion

        #region Internal Methods

        internal void SetPalette(NPalette palette)
        {
            // A null palette disposes and clears the palette this object owns. A non-null one is
            // copied into a palette owned by this object and never stored by reference.
            if (palette == null)
            {
                if (m_Palette == null)
                    return;

                m_Palette.Dispose();
                m_Palette = null;
                return;
            }

            if (m_Palette == null)
                m_Palette = new NUIPalette();

            m_Palette.Copy(palette);
        }
        #endregion
        #region Overrides
        public override string ToString()
        {
            return "MenuOptions";
        }
        #endregion
        #region Properties
        /// <summary>
        /// Gets a preference page for this layout.
        /// </summary>
        public NPropertyPage PropertyPage
        {
            get
            {
                return null;
            }
        }
		/// <summary>
		/// Gets or sets a value indicating whether the menu window will display both image and checkmark.
		/// </summary>
		[Category("Nevron.MenuOptions")]
        [Description("Gets or sets a value indicating whether the menu window will display both image and checkmark.")]
        [DefaultValue(false)]
        public bool ImageAndCheck
        {
            get
            {
                return m_bImageAndCheck;
            }
            set
            {
                if (value == m_bImageAndCheck)
                    return;
                m_bImageAndCheck = value;
                // Layout options cause the base size of the shared state to be recalculated. This
                // only happens when the object is bound to command properties; unbound objects
                // just store the value.
                if (m_Props != null && m_Props.m_SharedState != null)
                    m_Props.m_SharedState.CalculateBaseSize(true, BaseSizeUpdateOptions.Total);
            }
        }
		/// <summary>
		/// Gets or sets a value indicating whether the menu window will have a column on its left side.
		/// </summary>
		[Category("Nevron.MenuOptions")]
        [Description("Gets or sets a value indicating whether the menu window will have a column on its left side.")]
        [DefaultValue(true)]
        public bool ColumnOnLeft
        {
            get
            {
                return m_bCOL;
            }
            set
            {
                if (value == m_bCOL)
                    return;
                m_bCOL = value;
                if (m_Props != null && m_Props.m_SharedState != null)
                    m_Props.m_SharedState.CalculateBaseSize(true, BaseSizeUpdateOptions.Total);
            }
        }
		/// <summary>
		/// Gets or sets a value indicating whether the menu window will preserve space for displaying images/checkmarks.
		/// </summary>
		[Category("Nevron.MenuOptions")]
        [Description("Gets or sets a value indicating whether the menu window will preserve space for displaying images/checkmarks.")]
        [DefaultValue(true)]
        public bool ImageSpace
        {
            get
            {
                return m_bImageSpace;
            }
            set
            {
                if (value == m_bImageSpace)
                    return;
                m_bImageSpace = value;
                if (m_Props != null && m_Props.m_SharedState != null)
                    m_Props.m_SharedState.CalculateBaseSize(true, BaseSizeUpdateOptions.Total);
            }
        }
        /// <summary>
        /// Gets or sets a value whether the menu will display shadow.
        /// </summary>
        [Category("Nevron.MenuOptions")]
        [Description("Gets or sets a value whether the menu will display shadow.")]
        [DefaultValue(true)]
        public bool Shadow
        {
            get
            {
                return m_bShadow;
            }
            set
            {
                if (value == m_bShadow)
                    return;
                // The shadow does not change the layout size, so no recalculation is done.
                m_bShadow = value;
            }
        }
        /// <summary>
        /// Gets or sets the NPalette that will be used to paint the menu.
        /// </summary>
        [Browsable(false)]
        public NPalette Palette
        {
            get
            {
                return m_Palette;
            }
            set
            {
                if (value == null)
                    throw new ArgumentException("You may not set null as a Palette.");
                m_Palette = value;
            }
        }
        /// <summary>
        /// Determines whether the Palette should be serialized
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializePalette()
        {
            if (m_Palette == null)
                return false;

            return m_Palette.ShouldSerialize();
        }
        /// <summary>
        /// Gets or sets the image info used to draw background.
        /// </summary>
        [Description("Gets or sets the image info used to draw background.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Category("Nevron.MenuOptions")]
        public NDrawImageInfo BackgroundImageInfo
        {
            get
            {
                return m_ImageInfo;
            }
            set
            {
                if (value == null)
                    throw new ArgumentException("You may not set null as a BackgroundImageInfo.");
                m_ImageInfo = value;
            }
        }
        /// <summary>
        /// Check if we should serialize
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeBackgroundImageInfo()
        {
            return NUISystem.ShouldSerializeObject(m_ImageInfo);
        }
        /// <summary>
        /// Gets or sets the image size for the menu window.
        /// </summary>
        [Category("Nevron.MenuOptions")]
        [Description("Gets or sets the image size for the menu window.")]
        public Size ImageSize
        {
            get
            {
                return m_ImageSize;
            }
            set
            {
                // Sizes below 4 in either dimension are rejected before the equality check.
                if (value.Width < 4 || value.Height < 4)
                    throw new System.ArgumentException("Minimum image size is Size(4, 4)!");

                if (m_ImageSize == value)
                    return;
                m_ImageSize = value;
                if (m_Props != null && m_Props.m_SharedState != null)
                    m_Props.m_SharedState.CalculateBaseSize(true, BaseSizeUpdateOptions.Total);
            }
        }
        /// <summary>
        /// Determines whether the ImageSize should be serialized
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeImageSize()
        {
            // This must match the default image size, or the default would be serialized.
            return m_ImageSize != new Size(16, 16);
        }
        /// <summary>
        /// Gets or sets the command size for the menu window.
        /// </summary>
        [Category("Nevron.MenuOptions")]
        [Description("Gets or sets the command size for the menu window.")]
        public Size CommandSize
        {
            get
            {
                return m_CommandSize;
            }
            set
            {
                if (value.Width < 4 || value.Height < 4)
                    throw new System.ArgumentException("Minimum command size is Size(4, 4)!");

                if (m_CommandSize == value)
                    return;
                m_CommandSize = value;
                if (m_Props != null && m_Props.m_SharedState != null)
                    m_Props.m_SharedState.CalculateBaseSize(true, BaseSizeUpdateOptions.Total);
            }
        }
        /// <summary>
        /// Determines whether the CommandSize should be serialized
        /// </summary>
        [NObfuscatorVisible(false)]
        private bool ShouldSerializeCommandSize()
        {
            // This must match the default command size, or the default would be serialized.
            return m_CommandSize != new Size(20, 20);
        }
        #endregion

        #region Fields
        //display image and check?
        internal bool m_bImageAndCheck;
        //display column on the left side?
        internal bool m_bCOL;
        //preserve space for images?
        internal bool m_bImageSpace;
        //display shadow ?
        internal bool m_bShadow;
        //image size
        internal Size m_ImageSize;
        //command size
        internal Size m_CommandSize;
        //associated NPalette object
        [NNonCloneableField]
        internal NPalette m_Palette;
        //-----------------------------------------
        //Backgorund Image Info
        //-----------------------------------------
        [NNonCloneableField]
        internal NDrawImageInfo m_ImageInfo;

        //members to be updatet if anything changes
        [System.NonSerialized]
        internal NCommandProperties m_Props;
        #endregion
    }
		#endregion
}
