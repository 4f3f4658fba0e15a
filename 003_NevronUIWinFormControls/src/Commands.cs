using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandProperties
	/// <summary>
	/// Represents all properties of a command
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class NCommandProperties : 
		ICloneable,
		INImageListProvider,
		IDisposable,
		INPaletteProvider
	{
		#region Constructors

		/// <summary>
		/// Creates a new NCommandProperties instance.
		/// </summary>
		public NCommandProperties()
		{
			// Initialize fields
			m_sText = ""; 
			m_sTooltipText = null; 
			// -1 means no image from the image list.
			m_iImageIndex = -1;
			m_iSelectedImageIndex = -1; 
			m_iPressedImageIndex = -1; 
			m_iID = -1;
			m_Style = CommandStyle.Default;
			m_ShowArrowStyle = ShowArrowStyle.Default;
			m_CommandDropDownBehaviour = DropDownBehaviour.Default;
			
			m_Tag = null;
			m_CommandImageList = null;
			m_bMenuCenteredText = false;
			m_bFadeImage = false;
			m_bImageShadow = false;
			m_bBeginGroup = false;
			m_bCloseMenuOnClick = true;
			m_bDesignable = true;
			m_bSelectable = true;
			m_bVisible = true;
			m_bCommandImageListShouldBeSerialized = false;
			m_bCommandImageListShouldBeSerializedPrivate = false;

			// Keys.None with no modifiers is the empty shortcut, which ShouldSerializeShortcut
			// leaves out.
			m_Shortcut = new NShortcut(Keys.None, Keys.None);
			m_MenuOptions = new NMenuOptions(this);
			m_CommandEventPermissions = new NCommandEventPermissions();
			m_bDisposed = false;
			m_EventHandlers = new EventHandlerList();
			m_CommandMenuType = null;
		}

		/// <summary>
		/// Creates a new NCommandProperties instance initialized with a parent command.
		/// </summary>
		internal NCommandProperties(NCommand comm) : this()
		{	
			m_Parent = comm;		
		}

		#endregion

		#region Finalz, Dispose

		/// <summary>
		/// NCommandProperties destructor
		/// </summary>
		~NCommandProperties()
		{
			Dispose(false);
		}

		/// <summary>
		/// Creates a new NCommandProperties identical to this instance, but it does no t reference the original object.
		/// </summary>
		/// <returns>A new identical NCommandProperties object.</returns>
		public object Clone()
		{
			NCommandProperties props = new NCommandProperties();

			// The clone has no parent command, so its changes are not vetoed by an owner and do
			// not redraw anything.
			props.Copy(this);

			return props;
		}

		/// <summary>
		/// Releases all memory used by the object
		/// </summary>	
		public void Dispose()
		{
			Dispose(true);

			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Releases all memory used by the object
		/// </summary>	
		protected void Dispose(bool disposing)
		{
			if(m_bDisposed)
			{
				return;
			}

			// Set before any cleanup so a second Dispose call, or the finalizer after an explicit
			// Dispose, returns at once.
			m_bDisposed = true;

			// Managed objects are touched only on an explicit Dispose; from the finalizer they may
			// already be collected.
			if(disposing)
			{
				if(m_EventHandlers != null)
				{
					m_EventHandlers.Dispose();
				}

				// Overrides of PerformDispose run only on an explicit Dispose, never from the
				// finalizer.
				this.PerformDispose();
			}
		}

        /// <summary>
        /// Dispose handler overrider.
        /// </summary>
        protected virtual void PerformDispose()
        {
        }

		#endregion

		#region INPaletteProvider Members

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NPalette Palette
		{
			get
			{
				// The palette comes from the parent command; without one it is null, and the
				// setter ignores assigned values.
				if(m_Parent != null)
				{
					return this.m_Parent.Palette;
				}

				return null;
			}
			set
			{
			}
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public PaletteInheritance PaletteInheritance
		{
			get
			{				
				return PaletteInheritance.All;
			}
			set
			{
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ApplyPalette(NPalette palette)
		{

		}
		#endregion

		#region Events

		/// <summary>
		/// Event: PropertyChanged
		/// </summary>
		[Browsable(false)]
		public event CommandPropertyChangedEventHandler PropertyChanged
		{
			add
			{
				m_EventHandlers.AddHandler(s_EventPropertyChanged, value);
			}
			remove
			{
				m_EventHandlers.RemoveHandler(s_EventPropertyChanged, value);
			}
		}

		/// <summary>
		/// Event: PropertyChanging
		/// </summary>
		[Browsable(false)]
		public event CommandPropertyChangingEventHandler PropertyChanging
		{
			add
			{
				m_EventHandlers.AddHandler(s_EventPropertyChanging, value);
			}
			remove
			{
				m_EventHandlers.RemoveHandler(s_EventPropertyChanging, value);
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Copies the properties from another NCommandProperties
		/// </summary>
		/// <param name="props">The NCommandProperties to copy from.</param>
		public void Copy(NCommandProperties props)
		{
			//Copiy all fields
			NUISystem.CopyFields(props,this);

			// copy non-cloneable stuff (ImageList and Tag)
			this.m_CommandImageList = props.ImageList;
			this.m_Tag = props.m_Tag;
			
			// copy object members
			m_MenuOptions.Copy(props.m_MenuOptions);
			m_CommandEventPermissions.Copy(props.m_CommandEventPermissions);
			// Writes into the existing shortcut instead of replacing it, so references other code
			// holds to this shortcut see the new keys.
			m_Shortcut.m_Key = props.m_Shortcut.m_Key;
			m_Shortcut.m_Modifiers = props.m_Shortcut.m_Modifiers;
		}

		/// <summary>
		/// Returns a string presentation for this instance
		/// </summary>
		public override string ToString()
		{
			return "Command Properties";
		}

        #endregion

		#region Events firing logic

		
		/// <summary>
		/// Called just before the PropertyChanged event is fired
		/// </summary>
		/// <param name="e">A CommandPropertyChangingEventArgs that contains the event data.</param>
		protected internal virtual bool OnPropertyChanging(CommandPropertyChangingEventArgs e)
		{
			CommandPropertyChangingEventHandler eventHandler = m_EventHandlers[s_EventPropertyChanging] as CommandPropertyChangingEventHandler;
			if (eventHandler != null) 
			{
				eventHandler(this, e);

				// A handler that cancels stops the check here; the owner is not consulted.
				if(e.Cancel)
				{
					return true;
				}
			}	
		
			//	allow the parent to intervene
			if(m_Parent == null || m_Parent.m_Parent == null)
			{
				return false;
			}

			// A parent command's owner can veto the change; the return value means "cancel", so
			// the owner's acceptance is negated.
			return !m_Parent.m_Parent.CanAcceptPropertyChange(e.PropertyName, e.NewValue);
		}

		/// <summary>
		/// Called just after the PropertyChanged event is fired 
		/// </summary>
		/// <param name="e">A CommandPropertyChangedEventArgs object that contains information about the event</param>
		protected internal virtual void OnPropertyChanged(CommandPropertyChangedEventArgs e)
		{			
			if(m_Parent != null)
			{
				if(e.PropertyName == "Visible")
				{
					// Keeps the layout state's visibility flag in step with the property before
					// the items are invalidated and redrawn.
					m_Parent.m_State.m_Visible = this.m_bVisible;
				}
				
				// Invalidation runs before user handlers, so handlers already see the command
				// marked for a full redraw.
				m_Parent.InvalidateCommand(true, InvalidationType.Total);
			}

			CommandPropertyChangedEventHandler eventHandler = m_EventHandlers[s_EventPropertyChanged] as CommandPropertyChangedEventHandler;
			if (eventHandler != null) 
			{
				eventHandler(this, e);
			}
		}

		#endregion

		#region Properties

		#region Text
		/// <summary>
        /// Gets or sets the text associated with the command. 
        /// </summary>
		[DefaultValue("")]
        [DescriptionAttribute("Gets or sets the text associated with the command.")]
		[Category(sCommandPropsCategory)]
		[NRunTimeBrowsable(true)]
		public string Text
		{
			get
			{
				return m_sText;
			}
			set
			{
				// Assigning the current value returns early, so neither event fires.
				if(m_sText == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Text", value, m_Parent));

				// A cancelled change leaves the old value and raises no PropertyChanged.
				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					string sOldValue = m_sText;
					m_sText = value;

					// fire PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Text", sOldValue, m_Parent));
				}
			}
		}
		#endregion

		#region TooltipText
		/// <summary>
		/// Gets or sets the tooltip text to be displayed when the command is selected. 
		/// </summary>
        [DefaultValue(null)]
        [DescriptionAttribute("Gets or sets the tooltip text to be displayed when the command is selected.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
		public string TooltipText
		{
			get
			{
				return m_sTooltipText;
			}
			set
			{
				if(m_sTooltipText == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("TooltipText", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					string sOldValue = m_sTooltipText;
					m_sTooltipText = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("TooltipText", 
						sOldValue,
						this.m_Parent));
				}
			}
		}
		#endregion

		#region ImageIndex
		/// <summary>
		/// Gets or sets the image index from the assigned image list
		/// </summary>	
		[DefaultValue(-1)]
        [DescriptionAttribute("Gets or sets the image index from the assigned image list.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
        [Editor(typeof(NCommandImageIndexEditor), typeof(UITypeEditor))]
		public int ImageIndex
		{
			get
			{
				return m_iImageIndex;
			}
			set
			{
				if(m_iImageIndex == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("ImageIndex", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					int iOldValue = m_iImageIndex;
					m_iImageIndex = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("ImageIndex", iOldValue, m_Parent));
				}
			}
		}
		#endregion

		#region SelectedImageIndex
		/// <summary>
		/// Gets or sets the image index to use when the command is hovered(selected)
		/// </summary>
		[DefaultValue(-1)]
        [DescriptionAttribute("Gets or sets the image index to use when the command is hovered(selected).")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
        [Editor(typeof(NCommandImageIndexEditor), typeof(UITypeEditor))]
		public int SelectedImageIndex
		{
			get
			{
				return m_iSelectedImageIndex;
			}
			set
			{
				if(m_iSelectedImageIndex == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("SelectedImageIndex", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					int iOldValue = m_iSelectedImageIndex;
					m_iSelectedImageIndex = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("SelectedImageIndex",
						iOldValue,
						m_Parent));
				}
			}
		}
		#endregion
			
		#region PressedImageIndex
        /// <summary>
        /// Gets or sets the image index to use when the command is pressed(pushed).
        /// </summary>
        [DefaultValue(-1)]
        [DescriptionAttribute("Gets or sets the image index to use when the command is pressed(pushed).")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
        [Editor(typeof(NCommandImageIndexEditor), typeof(UITypeEditor))]
        public int PressedImageIndex
		{
			get
			{
				return m_iPressedImageIndex;
			}
			set
			{
				if(m_iPressedImageIndex == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("PressedImageIndex", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					int iOldValue = m_iPressedImageIndex;
					m_iPressedImageIndex = value;
					
					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("PressedImageIndex", 
						iOldValue,
						m_Parent));
				}
			}
		}
		#endregion
				
		#region ID
		/// <summary>
		/// Gets or sets the unique identifier of the command.
		/// </summary>
		[DefaultValue(-1)]     
        [DescriptionAttribute("Gets or sets the unique identifier of the command.")]
        [Category(sCommandPropsCategory)]
		[NDesignOnlyBrowsable(true)]
		public int ID
		{
			get
			{
				return m_iID;
			}
			set
			{
				if(m_iID == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("ID", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					int iOldValue = m_iID;
					m_iID = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("ID", iOldValue, m_Parent));
				}
			}
		}
		#endregion

		#region Tag
		/// <summary>
        /// Gets or sets NCommand-specific information about a control.  
        /// </summary>		
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object Tag
		{
			get
			{
				return m_Tag;
			}
			set
			{
				// Tags are compared by reference, so an equal but different object still raises
				// both events.
				if(m_Tag == value)
				{
					return;
				}
				
				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Tag", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					object oldValue = m_Tag;
					m_Tag = value;

					// fire PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Tag", oldValue, m_Parent));
				}
			}
		}
		#endregion
		
		#region FadeImage
		/// <summary>
        /// Gets or sets a value whether the command image(if any) will be faded when drawn in default state. 
        /// </summary>
		[DefaultValue(false)]    
        [DescriptionAttribute("Gets or sets a value whether the command image(if any) will be faded when drawn in default state.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
		public bool FadeImage
		{
			get
			{
				return m_bFadeImage;
			}
			set
			{
				if(value == m_bFadeImage)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("FadeImage", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bFadeImage;
					m_bFadeImage = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("FadeImage", bOldValue, m_Parent));
				}
			}
		}
		#endregion

		#region ImageShadow
		/// <summary>
        /// Gets or sets a value whether the command image(if any) will have shadow when hovered. 
        /// </summary>
		[DefaultValue(false)]
        [DescriptionAttribute("Gets or sets a value whether the command image(if any) will have shadow when hovered.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)] 
		public bool ImageShadow
		{
			get
			{
				return m_bImageShadow;
			}
			set
			{
				if(value == m_bImageShadow)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("ImageShadow", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bImageShadow;
					m_bImageShadow = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("ImageShadow", bOldValue, m_Parent));
				}
			}
		}
		#endregion
	
		#region BeginGroup
		/// <summary>
        /// Gets or sets a value whether the command will begin a group. 
        /// </summary>
		[DefaultValue(false)]
        [DescriptionAttribute("Gets or sets a value whether the command will begin a group.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
		public bool BeginGroup
		{
			get
			{
				return m_bBeginGroup;
			}
			set
			{
				if(value == m_bBeginGroup)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("BeginGroup", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bBeginGroup;
					m_bBeginGroup = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("BeginGroup",
						bOldValue,
						m_Parent));
				}
			}
		}
		#endregion

		#region MenuCenteredText
		/// <summary>
        /// Gets or sets a value whether the text will be centered if the command is 
        /// parented by a NMenuWindow. 
        /// </summary>
		[DefaultValue(false)]
        [DescriptionAttribute("Gets or sets a value whether the text will be centered if the command is parented by a NMenuWindow.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]  
		public bool MenuCenteredText
		{
			get
			{
				return m_bMenuCenteredText;
			}
			set
			{
				if(value == m_bMenuCenteredText)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("MenuCenteredText", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bMenuCenteredText;
					m_bMenuCenteredText = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("MenuCenteredText",
						bOldValue,
						m_Parent));
				}
			}
		}
		#endregion

		#region ShowArrowStyle
		/// <summary>
        /// Gets or sets a value whether the command will indicate with arrow 
        /// that it contains children commands. 
        /// </summary>
		[DefaultValue(ShowArrowStyle.Default)]
        [DescriptionAttribute("Gets or sets a value whether the command will indicate with arrow that it contains children commands.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]  
		public ShowArrowStyle ShowArrowStyle
		{
			get
			{
				return m_ShowArrowStyle;
			}
			set
			{
				if(value == m_ShowArrowStyle)
				{
					return;
				}
				
				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("ShowArrowStyle", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					ShowArrowStyle oldValue = m_ShowArrowStyle;
					m_ShowArrowStyle = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("ShowArrowStyle", 
						oldValue,
						m_Parent));
				}
			}
		}
		#endregion

		#region CommandDropDownBehaviour
		/// <summary>
        /// Gets or sets the drop-down behavior of the command. 
        /// </summary>
		[DefaultValue(DropDownBehaviour.Default)]
        [DescriptionAttribute("Gets or sets the drop-down behavior of the command.")]
        [Category(sCommandPropsCategory)]
		[NRunTimeBrowsable(true)]
		public DropDownBehaviour DropDownBehaviour
		{
			get
			{
				return m_CommandDropDownBehaviour;
			}
			set
			{
				if(value == m_CommandDropDownBehaviour)
				{
					return;
				}
				
				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("DropDownBehaviour", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					DropDownBehaviour oldValue = m_CommandDropDownBehaviour;
					m_CommandDropDownBehaviour = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("DropDownBehaviour", 
						oldValue,
						m_Parent));
				}
			}
		}
		#endregion
		
		#region CloseMenuOnClick
		/// <summary>
        /// Gets or sets a value indicating whether the command will
        /// close its parent menu(if the parent is a menu window) when clicked.
        /// </summary>
		[DefaultValue(true)]
        [DescriptionAttribute("Gets or sets a value indicating whether the command will close its parent menu (if the parent is a menu window) when clicked.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)] 
		public bool CloseMenuOnClick
		{
			get
			{
				return m_bCloseMenuOnClick;
			}
			set
			{
				if(m_bCloseMenuOnClick == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("CloseMenuOnClick", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bCloseMenuOnClick;
					m_bCloseMenuOnClick = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("CloseMenuOnClick",
						bOldValue,
						m_Parent));
				}
			}
		}
		#endregion

		#region ImageList
		/// <summary>
		/// Gets or sets the ImageList for the command and its children commands.
		/// </summary>
        [DescriptionAttribute("Gets or sets the ImageList for the command and its children commands.")]
        [TypeConverter(typeof(ReferenceConverter))]
        [Category("Nevron.Command")]
		[NDesignOnlyBrowsable(true)]
		public ImageList ImageList
		{
			get
			{
				return m_CommandImageList;
			}
			set
			{
				if(m_CommandImageList == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("ImageList", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// Setting a non-null list marks it for serialization; setting null clears the
					// mark, which ShouldSerializeImageList also checks.
					this.m_bCommandImageListShouldBeSerialized = value != null;
                    
					// change the property
					ImageList oldValue = m_CommandImageList;
					m_CommandImageList = value;
					
					if(m_Parent != null)
					{
						//propagate
						this.m_Parent.SetImageList(value);			
					}

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("ImageList", 
						oldValue,
						m_Parent));
				}
			}
		}

        [NObfuscatorVisible(false)]
        private bool ShouldSerializeImageList()
        {
            // A null list is never serialized, whatever the flag says.
            if (m_CommandImageList == null)
                return false;

            return this.m_bCommandImageListShouldBeSerialized;
        }
		#endregion

		#region Shortcut
		/// <summary>
		/// Gets or sets the keyboard shortcut associated with the command
		/// generared with the Command. Example MenuItem shortcuts.
		/// </summary>
        [Category(sCommandPropsCategory)]
        [DescriptionAttribute("Gets or sets the keyboard shortcut associated with the command.")]
		public NShortcut Shortcut
		{
			get
			{
				return m_Shortcut;
			}
			set
			{
				// Equals is called on the current shortcut, so a null value reaches the changing
				// event rather than failing here.
				if(m_Shortcut.Equals(value))
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Shortcut", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					NShortcut oldValue = new NShortcut(m_Shortcut.m_Key, m_Shortcut.m_Modifiers);
					// The passed object is stored as is; later changes to it by the caller affect
					// this command without raising events.
					m_Shortcut = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Shortcut", oldValue, m_Parent));
				}
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeShortcut()
		{
			// Only a non-empty shortcut is written by the designer.
			return !m_Shortcut.IsEmpty();
		}

		#endregion
		
		#region Style
		/// <summary>
        /// Gets or sets the style of the command. 
        /// </summary>
		[DefaultValue(CommandStyle.Default)]
		[DescriptionAttribute("Gets or sets the style of the command.")]
		[Category(sCommandPropsCategory)]
		[NRunTimeBrowsable(true)]
		public CommandStyle Style
		{
			get
			{
				return m_Style;
			}
			set
			{
				if(m_Style == value)
				{
					return;
				}
				
				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Style", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					CommandStyle oldValue = m_Style;
					m_Style = value;

					if(m_Parent != null)
					{
						if(value != CommandStyle.Default)
						{
							// Any explicit style is copied straight into the layout state.
							m_Parent.m_State.m_Style = value;
						}
						else
						{
							if(m_Parent.m_Parent != null)
							{
								// Default style takes the owner's child command style; with no
								// owner the layout style keeps its previous value.
								m_Parent.m_State.m_Style = m_Parent.m_Parent.m_ChildCommandStyle;
							}
						}
					}

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Style", oldValue, m_Parent));
				}
			}
		}
		#endregion
		
		#region Designable
		/// <summary>
        /// Gets or sets a value whether this command might be changed at run-time. This property is ignored at design-time. 
        /// </summary>
		[DefaultValue(true)]
        [DescriptionAttribute("Gets or sets a value whether this command might be changed at run-time.")]
        [Category(sCommandPropsCategory)]
        [NRunTimeBrowsable(true)]
		public bool Designable
		{
			get
			{
				return m_bDesignable;
			}
			set
			{
				if(value == m_bDesignable)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Designable", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bDesignable;
					m_bDesignable = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Designable",
						bOldValue,
						m_Parent));
				}
			}
		}
		#endregion
				
		#region Selectable

		/// <summary>
        /// Gets or sets a value whether the command is selectable. 
        /// </summary>
		[DefaultValue(true)]
		[DescriptionAttribute("Gets or sets a value whether the command is selectable.")]
		[Category(sCommandPropsCategory)]
		[NRunTimeBrowsable(true)]
		public bool Selectable
		{
			get
			{
				return m_bSelectable;
			}
			set
			{
				if(value == m_bSelectable)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Selectable", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bSelectable;
					m_bSelectable = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Selectable", bOldValue, m_Parent));
				}
			}
		}
		#endregion
		
		#region Visible
		/// <summary>
        /// Gets or sets a value indicationg whether the command will be visible. 
        /// </summary>
		[DefaultValue(true)]
        [DescriptionAttribute("Gets or sets a value indicationg whether the command will be visible.")]
        [Category(sCommandPropsCategory)]    
		public bool Visible
		{
			get
			{
				return m_bVisible;
			}
			set
			{
				if(m_bVisible == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Visible", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					bool bOldValue = m_bVisible;
					m_bVisible = value;

					// fir PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Visible",
						bOldValue,
						m_Parent));
				}
			}
		}
		#endregion
		
		#region MenuOptions
		/// <summary>
        /// Gets or sets the menu options used to specify the command's child menu appearance.  
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [DescriptionAttribute("Gets or sets the menu options used to specify the command's child menu appearance.")]
        [Category(sCommandPropsCategory)]
		public NMenuOptions MenuOptions
		{
			get
			{
				return m_MenuOptions;
			}
			set
			{
				if(value == null)
				{
					// MenuOptions must never be null, because Copy and the serializer use it
					// without a null check.
					throw new System.ArgumentException("You may not set null as MenuOptions.");
				}

				// Assigning MenuOptions raises no PropertyChanging or PropertyChanged event and
				// triggers no redraw.
				m_MenuOptions = value;
			}
		}
		
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeMenuOptions()
		{
			// Menu options are written only when the helper reports them as needing serialization.
			return NUISystem.ShouldSerializeObject(m_MenuOptions);
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Type MenuWindowType
		{
			get
			{
				return m_CommandMenuType;
			}
			set
			{
				// MenuWindowType is set without change events.
				m_CommandMenuType = value;
			}
		}
		#endregion
            
		#region Image

		/// <summary>
        /// Gets or sets the Image object to be displayed by the command. 
        /// It has higher priority than the ImageList and ImageIndex settings. 
        /// </summary>
        [DescriptionAttribute("Gets or sets the Image object to be displayed by the command. It has higher priority than the ImageList and ImageIndex settings.")]
		[Category(sCommandPropsCategory)]
		public Image Image
		{
			get
			{
				return m_CommandImage;
			}
			set
			{
				// Images are compared by reference; a new but identical image still raises both
				// events.
				if(m_CommandImage == value)
				{
					return;
				}

				// fire the PropertyChanging event
				bool bCancel = OnPropertyChanging(
					new CommandPropertyChangingEventArgs("Image", value, m_Parent));

				if(bCancel)
				{
					return;
				}
				else
				{
					// change the property
					Image oldValue = m_CommandImage;
					m_CommandImage = value;
					
					// fire PropertyChanged
					OnPropertyChanged(
						new CommandPropertyChangedEventArgs("Image", 
						oldValue,
						m_Parent));
				}
			}
		}
		#endregion
		
		#endregion

		#region Fields
		private const string sCommandPropsCategory = "Nevron.CommandProperties";

		internal string m_sText;
		internal string m_sTooltipText;
		internal int m_iImageIndex = -1;
		internal int m_iSelectedImageIndex = -1;
		internal int m_iPressedImageIndex = -1;
		internal int m_iID = -1;
		[NonSerialized] internal bool m_bCommandImageListShouldBeSerialized;
		internal bool m_bFadeImage = false;
		internal bool m_bMenuCenteredText = false;
		internal bool m_bImageShadow = false;
		internal bool m_bBeginGroup = false;
		internal bool m_bVisible = true;
		internal Type m_CommandMenuType;
		internal bool m_bCommandImageListShouldBeSerializedPrivate;
		/// <summary>
		/// The parent link is not serialized, so a deserialized instance has no parent until one is
		/// assigned.
		/// </summary>
		[NonSerialized] internal NCommand m_Parent;
		[NNonCloneableField] internal NMenuOptions m_MenuOptions;
		[NNonCloneableField] internal NCommandEventPermissions m_CommandEventPermissions;
		internal System.Drawing.Image m_CommandImage = null;
		[NonSerialized] internal ImageList m_CommandImageList = null;
		[NonSerialized] internal object m_Tag;
		internal CommandStyle m_Style = CommandStyle.Default;
		internal ShowArrowStyle m_ShowArrowStyle = ShowArrowStyle.Default;	
		internal DropDownBehaviour m_CommandDropDownBehaviour = DropDownBehaviour.Default;
		[NNonCloneableField] internal NShortcut m_Shortcut;
		[NonSerialized] internal bool m_bDisposed = false;
		/// <summary>
		/// Not serialized, so after deserialization this is null and adding an event handler would
		/// fail until it is recreated.
		/// </summary>
		[NonSerialized] internal EventHandlerList m_EventHandlers = null;
		internal bool m_bCloseMenuOnClick = true;
		internal bool m_bDesignable = true;
		internal bool m_bSelectable = true;
		
		static private readonly object s_EventPropertyChanging = new object();
		static private readonly object s_EventPropertyChanged = new object();
		#endregion

		#region Second names and flags of other parts
		internal NCommand m_Owner
		{
			get { return m_Parent; }
			set { m_Parent = value; }
		}
		internal ImageList m_ImageList
		{
			get { return m_CommandImageList; }
			set { m_CommandImageList = value; }
		}
		internal ImageList m_ctxImageList
		{
			get { return m_CommandImageList; }
			set { m_CommandImageList = value; }
		}
		internal DropDownBehaviour m_DropDownBehaviour
		{
			get { return m_CommandDropDownBehaviour; }
			set { m_CommandDropDownBehaviour = value; }
		}
		internal System.Drawing.Image m_Image { get { return m_CommandImage; } }
		internal int m_ImageIndex { get { return m_iImageIndex; } }
		internal int m_nImageIndex
		{
			get { return m_iImageIndex; }
			set { m_iImageIndex = value; }
		}
		internal int m_HoverImageIndex { get { return m_iSelectedImageIndex; } }
		internal int m_PushedImageIndex { get { return m_iPressedImageIndex; } }
		internal string m_sTooltip { get { return m_sTooltipText; } }
		internal Type m_MenuType { get { return m_CommandMenuType; } }
		internal NMenuOptions m_NMenuProperties { get { return m_MenuOptions; } }
		internal int m_idCmd
		{
			get { return m_iID; }
			set { m_iID = value; }
		}
		internal int m_ID { get { return m_iID; } }
		internal NCommandEventPermissions m_ControllableEvents { get { return m_CommandEventPermissions; } }
		internal bool m_Separator { get { return m_bBeginGroup; } }
		internal ShowArrowStyle m_btnDropDown
		{
			get { return m_ShowArrowStyle; }
			set { m_ShowArrowStyle = value; }
		}
		internal object m_Source { get { return m_ParamCommand; } }
		internal object m_From
		{
			get { return m_ParamCommand; }
			set { m_ParamCommand = value; }
		}
		internal bool m_bHasParamCommand { get { return m_ParamCommand != null; } }
		/// <summary>
		/// The open menu of the command, which measures itself again when the menu options
		/// change; null while the menu is closed.
		/// </summary>
		internal NMenuWindow m_SharedState { get { return m_Parent == null ? null : m_Parent.m_Menu; } }
		internal bool m_bEnabled { get { return m_Parent == null || m_Parent.m_bEnabled; } }
		internal bool m_bHasImages { get { return m_bCommandImageListShouldBeSerialized; } }
		internal bool m_bIndividualImage { get { return m_bCommandImageListShouldBeSerialized; } }
		internal bool m_Disabled { get { return m_bFadeImage; } }
		internal bool m_Shadow { get { return m_bImageShadow; } }
		/// <summary>The command a pendant or list copy stands for.</summary>
		[NonSerialized] internal object m_ParamCommand;
		/// <summary>Whether a menu command draws its caption band outside its bounds.</summary>
		internal bool m_bShowMenuCaption;
		/// <summary>Whether the hosted control may take the focus.</summary>
		internal bool m_bFocusable = true;
		/// <summary>Whether the command is highlighted under the mouse.</summary>
		internal bool m_bHighlighting = true;
		/// <summary>Whether the hosted list executes on a single click.</summary>
		internal bool m_bImmediateAction;
		/// <summary>Whether the hosted control stops mouse input reaching the menu.</summary>
		internal bool m_bCancelsMouseInput = true;
		/// <summary>Whether a click checks the command.</summary>
		internal bool m_bAutoCheckOnClick = true;
		/// <summary>Whether the command is an entry that shows a check box.</summary>
		internal bool l111IIIll;
		#endregion
				
	}
	#endregion
	
	#region NCommandState
	/// <summary>
	/// Represents all the UI state of the command(Style, Bounds, Visible, etc)
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
	public class NCommandState
	{
		#region Constructors
		
		/// <summary>
		/// Creates a new NCommandState instance initialized with the Parent comand.
		/// </summary>		
		internal NCommandState(NCommand parent)
		{
			m_Parent = parent;
			m_State = CommandState.Default;
			// Layout style starts as Image, not Default; Style setter overwrites it once a style
			// is assigned.
			m_Style = CommandStyle.Image;
			m_Visible = true;
			m_Bounds = Rectangle.Empty;
			m_sz = Size.Empty;
			m_szText = Size.Empty;
			m_Capture = false;
			m_WordWrap = true;
			m_ImageSpaceAroundImage = false;
			m_VerticalTextOffset = 1;
		}

		#endregion

		#region Properties

		/// <summary>
        /// Gets the bounding rectangle for this command. 
        /// </summary>
		public Rectangle Bounds 
		{
			get
			{					
				return m_Bounds;
			}
		}
		
		/// <summary>
        /// Gets the current state of the command.  
        /// </summary>
		public CommandState State 
		{
			get
			{
				return m_State;
			}
		}
	
		/// <summary>
        /// Gets a value indicating whether the command will be visible at render time. 
        /// </summary>
		public bool Visible
		{
			get
			{
				// The property flag wins: a command hidden through its properties is never
				// visible, whatever the layout state says.
				if(!m_Parent.m_Properties.m_bVisible)
				{
					return false;
				}

				return m_Visible;
			}
		}
		
		/// <summary>
        /// Gets the size of the text that will be drawn for the command.
        /// </summary>
		public Size TextSize
		{
			get
			{
				return m_szText;
			}
		}
					
		/// <summary>
        /// Gets a value indicating whether the command is currently capturing the mouse. 
        /// </summary>
		public bool Capture
		{
			get
			{
				return m_Capture;
			}
		}
		
		/// <summary>
        /// Gets a value indicating whether the command has been wrapped by predecessors. 
        /// </summary>
		public bool Wrapped
		{
			get
			{
				return m_Wrapped;
			}
		}

		#endregion

		#region Fields
		internal CommandState m_State;
		internal CommandStyle m_Style;
		internal bool m_Visible = true;
		internal Rectangle m_Bounds = Rectangle.Empty;  
		internal Size m_sz = Size.Empty;
		internal Size m_szText = Size.Empty;
		internal bool m_Capture = false;
		internal bool m_Wrapped;
		internal bool m_WordWrap = true;
		internal bool m_ImageSpaceAroundImage = false;
		internal bool m_IdenticalWidthRow;
		internal int m_VerticalTextOffset = 1;
		internal int m_HorizontalTextOffset = 0;
		[NonSerialized] internal NCommand m_Parent;
		#endregion

		#region Second names and flags of other parts
		internal bool m_bVisible
		{
			get { return m_Visible; }
			set { m_Visible = value; }
		}
		internal Size m_TextSize { get { return m_szText; } }
		internal CommandStyle m_TextStyle { get { return m_Style; } }
		internal CommandStyle m_CommandStyle
		{
			get { return m_Style; }
			set { m_Style = value; }
		}
		/// <summary>Whether the command is laid out on its parent now.</summary>
		internal bool m_bDisplayed;
		/// <summary>Whether a pendant copy shows when its source is visible.</summary>
		internal bool m_bVisPendForVis;
		/// <summary>Width of the image part, set by measuring.</summary>
		internal int m_ImageWidth;
		/// <summary>Width of the text part, set by measuring.</summary>
		internal int m_TextWidth;
		/// <summary>Whether the hosted control shows the command's caption.</summary>
		internal bool m_bControlHasCaption;
		/// <summary>Whether the mouse pressed the command.</summary>
		internal bool m_bPushedByMouse;
		/// <summary>Whether the layout engine leaves the command out.</summary>
		internal bool m_NoLayout;
		/// <summary>Whether the command is a copy in a pendant menu.</summary>
		internal bool m_bIsPendant;
		/// <summary>Whether the command is shown on its bar.</summary>
		internal bool m_bShowOnBar = true;
		/// <summary>Whether the command overflowed into the pendant.</summary>
		internal bool m_bOverflowed;
		/// <summary>Whether the command takes width on its bar.</summary>
		internal bool m_bTakesSpace = true;
		/// <summary>Index of the copy in the Hidden submenu of the pendant.</summary>
		internal int m_iHiddenIndex;
		#endregion
	}
	#endregion

	#region NCommandUIState
	/// <summary>
	/// Represents the user interface state of a command(such as Enabled, Selected)
	/// </summary>
	public struct NCommandUIState
	{
		#region Constructors
		
		/// <summary>
		/// Creates a NCommandUIState initialized with the raliting command.
		/// </summary>		
		public NCommandUIState(NCommand comm)
		{
			Enabled = true; 
			Checked = false; 
			Handled = false;
			Changed = false;
			ImageIndex = -1;

			Command = comm;
			
			// Context is captured once here; later changes to the command's context are not
			// reflected in this state.
			Context = (Command == null) ? null : Command.m_Context;
		}
		#endregion

		#region Methods

		/// <summary>
		/// Resets the state to its unhandled, unapplied form.
		/// </summary>		
		public void Reset()
		{
			Enabled = true;
			Checked = false;
			Handled = false;
			Changed = false;
			ImageIndex = -1;
			// Reset also detaches the command and context, so a reset state cannot be applied
			// until Command is assigned again.
			Command = null;
			Context = null;
		}

		/// <summary>
		/// Copies the properties values from another NCommandUIState
		/// </summary>		
		public void Copy(NCommandUIState state)
		{
			this.Command = state.Command;
			this.Context = state.Context;
			this.Checked = state.Checked;		
			this.Enabled = state.Enabled;
			this.ImageIndex = state.ImageIndex;
			this.Handled = state.Handled;
			this.Changed = state.Changed;
		}

		/// <summary>
		/// Returns if the Command user interface state has been changed
		/// </summary>		
		internal bool HaveChanges()
		{
			// A state built with a null command, or after Reset, has nothing to compare against
			// and reports no changes.
			if(Command == null)
			{
				return false;
			}

			if(
				Checked != Command.m_bChecked || 
				Enabled != Command.m_bEnabled ||
				(ImageIndex != -1 && Command.m_Properties.m_iImageIndex != ImageIndex))
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Applies this state to the Command it was initialized with
		/// </summary>		
		public void Apply()
		{
			if(Command == null)
			{
				return;
			}

			// Both conditions must hold: an unhandled state is ignored even if it differs, and a
			// handled state that matches the command leaves Changed false.
			if(!Handled || !HaveChanges())
			{
				return;
			}

			// Changed is set only when the state was handled and actually differs from the
			// command; callers can read it after Apply to know whether anything was written.
			Changed = true;

			Command.m_bChecked = Checked;
			Command.m_bEnabled = Enabled;

			if(ImageIndex != -1)
			{
				// Writes the field directly, so no PropertyChanging or PropertyChanged event is
				// raised for this image change; -1 means "leave the command's ImageIndex
				// unchanged".
				Command.m_Properties.m_iImageIndex = ImageIndex;
			}
		}
		#endregion

		#region Fields
		public NCommand Command;
		public NCommandContext Context;
		public bool Checked;
		public int ImageIndex;
		public bool Enabled;
		public bool Handled;
		public bool Changed;
		/// <summary>
		/// Empty is the default struct value, so its Enabled is false and ImageIndex is 0, unlike a
		/// state built by the constructor (true and -1).
		/// </summary>
		static public NCommandUIState Empty;
		#endregion
	}
	#endregion
}
