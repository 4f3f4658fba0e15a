using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Drawing.Imaging;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a 100% managed progressbar.
	/// </summary>

	[LicenseProvider(typeof(NUILicenseProvider))]
	[ToolboxBitmap(typeof(NProgressBar), "Resources.ToolboxBitmaps.NProgressBar.bmp")]
	[Designer(typeof(NProgressBarDesigner))]
	public partial class NProgressBar : Control, INRendererProvider, INPaletteProvider, INControlBorderProvider
	{
		/// <summary>
		/// Constructs the NProgressBar object
		/// </summary>
		public NProgressBar()
		{
			LicenseManager.IsValid(this.GetType());

			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);

			// Properties must exist before the first layout queries DefaultSize, and the renderer
			// must exist before ApplyPalette reads its palette.
			m_Properties = this.CreatePropertiesCore();
			m_Properties.PropertyChanged += new PropertyChangedEventHandler(this.OnPropertiesPropertyChanged);
			m_Renderer = this.CreateRendererCore();
			// Every palette change goes back through ApplyPalette(null), so the derived bar colour
			// and the border follow the palette.
			m_Renderer.m_Palette.PaletteChanged += new PaletteChangeEventHandler(this.OnPalettePaletteChanged);
			m_Border = new NControlBorder(this);
			m_ProgressBarRenderInfo = new NProgressBarRenderInfo();

			// Passing null copies nothing and only derives the default bar colour and updates the
			// border from the renderer's own palette.
			this.ApplyPalette(null);
		}

		/// <summary>
		/// Releases the unmanaged resources
		/// </summary>
		/// <param name="disposing">true if called from the Dispose() method and false if called by the destructor.</param>
		protected override void Dispose( bool disposing )
		{
			m_bDisposed = true;
			
			if(disposing)
			{
				if(m_Renderer != null)
				{
					m_Renderer.Dispose();
				}
				
				if(m_Properties != null)
				{
					m_Properties.Dispose();
				}

			}
			base.Dispose( disposing );
		}
	
		
		
		#region Appearance
		/// <summary>
		/// Gets the default size of the control
		/// </summary>
		override protected Size DefaultSize
		{
			get
			{
				// When Orientation has a value outside the two named cases, the result is
				// Size.Empty.
				Size size = Size.Empty;
				if(m_Properties != null)
				{
					switch(m_Properties.m_Orientation)
					{
						case Orientation.Horizontal:
							size = new Size(160, 24);
							break;
						case Orientation.Vertical:
							size = new Size(24, 160);
							break;
					}
				}
				else
				{
					// DefaultSize can be read before the constructor has created m_Properties, so
					// a horizontal size is assumed here.
					return new Size(160, 24);
				}

				return size;
			}
		}

		/// <summary>
		/// Sets the core bounds
		/// </summary>
		override protected void SetBoundsCore( int x, int y, int width, int height, BoundsSpecified specified )
		{
			// Obey the minimum size of the control
			Size size = this.MinimumSize;
			width = Math.Max(width, size.Width);
			height = Math.Max(height, size.Height);
			
			base.SetBoundsCore( x, y, width, height, specified );
		}

		/// <summary>
		/// OnPaint is overriden . The control draws itself
		/// </summary>
		override protected void OnPaint(PaintEventArgs e)
		{
			m_Renderer.DrawProgress(e.Graphics, m_ProgressBarRenderInfo);
		}
		
		/// <summary>
		/// Custom paint background
		/// </summary>
		/// <param name="e">A PaintEventArgs that contains the event data</param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// The render info is refreshed here rather than in OnPaint. This relies on the
			// background pass always running before OnPaint with these control styles.
			this.UpdateRenderInfo();
			
			Graphics g = e.Graphics;
			
			m_Renderer.DrawBackground(g, m_ProgressBarRenderInfo);
			m_Renderer.DrawBorder(g, m_ProgressBarRenderInfo);
		}

		/// <summary>
		/// Gets or sets the minimum size of the progressbar
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual Size MinimumSize
		{
			get
			{
				return new Size(12, 12);
			}
			// The setter ignores the value assigned, so the minimum size is always 12x12.
			set
			{}
		}
		#endregion
		
		#region Methods

		virtual protected NProgressBarRenderer CreateRendererCore()
		{
			return new NProgressBarRenderer();
		}
		virtual protected NProgressBarProperties CreatePropertiesCore()
		{
			return new NProgressBarProperties();
		}
		
		virtual protected void UpdateProgress()
		{
			this.Refresh();
		}
		
		virtual protected void OnPropertiesPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// Orientation is the only property that resizes the control: width and height are
			// swapped, so a 160x24 bar becomes 24x160.
			if(e.PropertyName == "Orientation")
			{
				// The Size assignment passes through SetBoundsCore, so each swapped dimension is
				// still raised to at least 12.
				this.Size = new Size(this.Height, this.Width);
			}

			this.UpdateProgress();
		}
		#endregion

		#region Interface

		/// <summary>
		/// Performs one step of the NProgressBar
		/// </summary>
		public virtual void PerformStep()
		{
			// Step is not validated, so it may be zero, which repaints without moving, or
			// negative, which steps the bar backwards.
			this.Increment(m_Properties.m_Step);
		}

		/// <summary>
		/// Increments the value of the NProgressBar
		/// </summary>
		/// <param name="value">value</param>
		public virtual void Increment(int value)
		{
			// Add the value of the NProgressBar
			m_Properties.m_Value += value;
			
			if(m_Properties.m_Value < m_Properties.m_Minimum)
			{
				m_Properties.m_Value = m_Properties.m_Minimum;
			}
			if(m_Properties.m_Value > m_Properties.m_Maximum)
			{
				m_Properties.m_Value = m_Properties.m_Maximum;
			}

			// Update the NProgressBar
			this.UpdateProgress();
		}

			
		/// <summary>
		/// Gets or sets the NUIRenderer
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		virtual public NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				NProgressBarRenderer renderer = value as NProgressBarRenderer;
				if(renderer == null)
				{
					throw new ArgumentException("You may assign only a valid NProgressBarRenderer to a NProgressBar.");
				}
				// The new renderer takes over the current palette contents and inheritance, so the
				// control's look is kept. The PaletteChanged handler that the constructor attached
				// to the old palette is not moved to the new one.
				value.m_Palette.Copy(m_Renderer.m_Palette);
				value.m_Palette.m_PaletteInheritance = m_Renderer.m_Palette.m_PaletteInheritance;
				m_Renderer = renderer;
				this.Refresh();
			}
		}

		/// <summary>
		/// Gets the palette
		/// </summary>
		[DescriptionAttribute("Gets or sets the NPalette used to render the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[CategoryAttribute("Nevron.PaletteProvider")]
		public NPalette Palette
		{
			get
			{
				return m_Renderer.m_Palette;
			}
			set
			{
				if(value == null)
				{
					throw new ArgumentException("You may not assign null as Palette.");
				}
				
				if(m_Renderer.m_Palette != null)
				{
					// The replacement palette keeps the inheritance setting already in force
					// rather than bringing its own.
					value.m_PaletteInheritance = m_Renderer.m_Palette.m_PaletteInheritance;
				}
				
				m_Renderer.m_Palette = value;
				this.Refresh();
			}
		}

		/// <summary>
		/// ShouldSerializePalette()
		/// </summary>
		/// <returns>true/false</returns>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize();
		}
		

		
		/// <summary>
		/// Gets or sets the palette inheritance
		/// </summary>
		[DefaultValue(PaletteInheritance.All)]
		[DescriptionAttribute("Gets or sets a value which Palette value will be applied on a higher level Palette change.")]
		[CategoryAttribute("Nevron.PaletteProvider")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return m_Renderer.m_Palette.m_PaletteInheritance;
			}
			set
			{
				m_Renderer.m_Palette.m_PaletteInheritance = value;
			}
		}
		
		
		/// <summary>
		/// Applies a palette to the renderer
		/// </summary>
		/// <param name="palette">palette</param>
		public void ApplyPalette(NPalette palette)
		{
			if(palette != null)
			{
				m_Renderer.m_Palette.Copy(palette);
			}
		
			// The bar's default colour is the midpoint of Control and ControlLight. For example,
			// with RGB(240,240,240) and RGB(255,255,255) each channel becomes about 247.
			Color color1 = m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
			Color color2 = m_Renderer.m_Palette.m_ColorTable.m_ControlLight.Color;
			Color color = NColorHelper.InterpolateColors(color1, color2, 0.5f);
			
			// Only DefaultColor is set, so a bar colour assigned explicitly in the palette takes
			// priority over this blend.
			m_Renderer.m_Palette.m_ColorTable.m_ProgressBarBar.DefaultColor = color;

			m_Border.Update();
			this.Refresh();
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the NControlBorder object that manages the border around the control
		/// </summary>
		[Category("Nevron.ProgressBar")]
		[Description("Gets the NControlBorder object that manages the border around the control.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NControlBorder Border
		{
  			get
			{
				return m_Border;
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBorder()
		{
			return NUISystem.ShouldSerializeObject(m_Border);
		}
		[Browsable(false)]
		public BorderStyle3D DefaultBorderStyle
		{
			get
			{
				// With the default palette role, highlight mode drops the border entirely and
				// otherwise uses Sunken. Other roles choose the border style from Style3D.
				if(m_Renderer.m_Palette.m_PaletteRole == PaletteRole.Default)
				{
					if(!m_Renderer.m_Palette.m_bProgressBarHighlightEnabled)
					{
						return BorderStyle3D.Sunken;
					}
					else
					{
						return BorderStyle3D.None;
					}
				}
				else
				{
					switch(m_Renderer.m_Palette.m_Style3D)
					{
						case Style3D.Light3D:
							return BorderStyle3D.SunkenOuter;
						default:
							return BorderStyle3D.Flat;
					}
				}
			}
		}
		[Browsable(false)]
		public Color DefaultBaseBorderColor
		{
			get
			{
				BorderStyle3D borderStyle3D = m_Border.m_BorderStyle3D;
				// UseDefault is resolved here so that the colour matches the border style actually
				// drawn.
				if(borderStyle3D == BorderStyle3D.UseDefault)
				{
					borderStyle3D = this.DefaultBorderStyle;
				}

				switch(borderStyle3D)
				{
					case BorderStyle3D.Flat:
						return m_Renderer.m_Palette.m_ColorTable.m_ShadowInner.Color;
					default:
						return m_Renderer.m_Palette.m_ColorTable.m_Control.Color;
				}
			}
		}
				
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool IsBorderHot
		{
			get
			{
				return false;
			}
		}
		[Browsable(false)]
		public int BorderWidth
		{
			get
			{
				if(m_Border == null)
				{
					return 0;
				}
				return m_Border.BorderWidth;
			}
		}
	
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void UpdateBorder()
		{
			this.Refresh();
		}
		
				
		private void OnPalettePaletteChanged(NPalette Palette, PaletteChangeEventArgs e)
		{
			this.ApplyPalette(null);
		}

		/// <summary>
		/// Specifies the BackColor. The property is not browsable
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		new public Color BackColor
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
		/// Specifies the ForeColor. The property is not browsable
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		new public Color ForeColor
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
		/// Gets/sets the Properties
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[CategoryAttribute("Nevron.ProgressBar")]
		[DescriptionAttribute("Gets or sets the common NProgressBar properties.")]
		public NProgressBarProperties Properties
		{
			get
			{
				return m_Properties;
			}
			set
			{
				if(value == m_Properties)
				{
					return;
				}
				if(value == null)
				{
					throw new ArgumentException("You may not set null as NProgressBarProperties.");
				}

				// The old properties object is disposed, which also releases its event list and
				// therefore its handlers.
				if(m_Properties != null)
				{
					m_Properties.Dispose();
				}
				
				m_Properties = value;
				// Subscribing is required for the control to react to changes. Property changes
				// made through the new object after this point will repaint the bar.
				m_Properties.PropertyChanged += new PropertyChangedEventHandler(this.OnPropertiesPropertyChanged);
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(m_Properties);
		}
		#endregion
		// Fields
		internal NProgressBarRenderer	m_Renderer;
		internal NProgressBarRenderInfo m_ProgressBarRenderInfo;
		internal NControlBorder			m_Border;		
		
		internal NProgressBarProperties m_Properties;
		internal bool					m_bDisposed;
	}

	/// <summary>
	/// Defines serializable common properties for NProgressBar
	/// </summary>
	
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NProgressBarProperties : IDisposable, ISerializable
	{
		#region Constructors
		/// <summary>
		/// Constructs an NProgressBarProperties object
		/// </summary>
		public NProgressBarProperties()
		{
			// The event list is created before any field is assigned so that handlers can
			// subscribe as soon as construction ends.
			m_PropertyChanged = new EventHandlerList();

			m_Orientation = Orientation.Horizontal;
			m_Style = ProgressBarStyle.Solid;
			m_bSegments = false;
			m_bShowText = false;
			m_sText= "";

			m_Minimum = 0;
			m_Maximum = 100;
			m_Value = 0;
			m_Step = 1;
			m_SegmentStep = 20;
		}
		
		/// <summary>
		/// Destructor
		/// </summary>
		~NProgressBarProperties()
		{
			this.Dispose(false);
		}
		#endregion

		#region Events
		// Events
		private static readonly object EVENT_PROPERTYCHANGED = new object();
		public event PropertyChangedEventHandler PropertyChanged
		{
			add
			{
				m_PropertyChanged.AddHandler(EVENT_PROPERTYCHANGED, value);
			}
			remove
			{
				m_PropertyChanged.RemoveHandler(EVENT_PROPERTYCHANGED, value);
			}
		}
		#endregion

		#region Interface

		/// <summary>
		/// Copies the fields of the given source to this object
		/// </summary>
		/// <param name="props">source</param>
		public void Copy(NProgressBarProperties props)
		{
			// Assigning fields directly bypasses the setter checks and raises no PropertyChanged
			// event.
			NUISystem.CopyFields(props, this);
		}

		public override string ToString()
		{
			return "ProgressBar Properties";
		}

		/// <summary>
		/// OnPropertyChanged event
		/// </summary>
		/// <param name="propName"></param>
		protected virtual void OnPropertyChanged(string propName)
		{
			PropertyChangedEventHandler Delegate = m_PropertyChanged[EVENT_PROPERTYCHANGED] as PropertyChangedEventHandler;
			if(Delegate == null)
			{
				return;
			}
			Delegate(this, new PropertyChangedEventArgs(propName));
		}
		#endregion
		
		#region IDisposable interface
		/// <summary>
		/// Releases the object's resources
		/// </summary>
		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Releases the object's resources
		/// </summary>
		/// <param name="disposing">true if called from the Dispose() method or false if called from the destructor.</param>
		protected virtual void Dispose(bool disposing)
		{
			// This guard makes Dispose idempotent, so being called again after Properties is
			// replaced, or by the finalizer, does nothing.
			if(m_bDisposed)
			{
				return;
			}
			if(disposing)
			{
				if(m_PropertyChanged != null)
				{
					m_PropertyChanged.Dispose();
				}
			}
			m_bDisposed = true;
		}
		#endregion
		
		#region ISerializable interface
		/// <summary>
		/// Gives the object a chance to serialize itself
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// These key names are the persisted format and must match the names used by the
			// deserialization constructor.
			info.AddValue("segments", m_bSegments);
			info.AddValue("maximum", m_Maximum);
			info.AddValue("minimum", m_Minimum);
			info.AddValue("segmentStep", m_SegmentStep);
			info.AddValue("step", m_Step);
			info.AddValue("value", m_Value);
			info.AddValue("orientation", (int)m_Orientation);
			info.AddValue("style", (int)m_Style);
			info.AddValue("text", m_sText);
			info.AddValue("showText", m_bShowText);
		}

		/// <summary>
		/// Constructs an NProgressBarProperties object from its serialized form
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		protected NProgressBarProperties(SerializationInfo info, StreamingContext context) : this()
		{
			// Serialization skips the event list as [NonSerialized], so it has to be recreated
			// here.
			m_PropertyChanged = new EventHandlerList();

			// Every read happens inside one try block. If a name is missing, the read stops there
			// and the fields not yet read keep the defaults of the parameterless constructor.
			try
			{
				m_bSegments = info.GetBoolean("segments");
				m_Maximum = info.GetInt32("maximum");
				m_Minimum = info.GetInt32("minimum");
				m_SegmentStep = info.GetInt32("segmentStep");
				m_Step = info.GetInt32("step");
				m_Value = info.GetInt32("value");
				m_Orientation = (Orientation)info.GetInt32("orientation");
				m_Style = (ProgressBarStyle)info.GetInt32("style");
				m_sText = info.GetString("text");
				m_bShowText = info.GetBoolean("showText");
			}
			catch{}
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the minimum value of the range
		/// </summary>
		[DescriptionAttribute("Gets or sets the minimum value of the range.")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(0)]
		public int Minimum
		{
			get
			{
				return m_Minimum;
			}
			set
			{
				// Negative minimums are rejected. Maximum has no such check, so a negative Maximum
				// instead pulls Minimum down below zero.
				if(value < 0)
				{
					throw new ArgumentException("The minimum is 0.");
				}
				if(m_Minimum == value)
				{
					return;
				}

				// Keeps Minimum <= Maximum by dragging Maximum up to the new minimum. For example,
				// raising Minimum to 150 with Maximum at 100 makes both 150.
				if(m_Maximum < value)
				{
					m_Maximum = value;
				}
				m_Minimum = value;

				// Check if you don't make the NProgressBar to overflow minimum
				if(m_Value < m_Minimum)
				{
					m_Value = m_Minimum;
				}

				this.OnPropertyChanged("Minimum");
			}
		}

		/// <summary>
		/// Gets or sets the maximum value of the range
		/// </summary>
		[DescriptionAttribute("Gets or sets the maximum value of the range.")]
		[DefaultValue(100)]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		public int Maximum
		{
			get
			{
				return m_Maximum;
			}
			set
			{
				if(m_Maximum == value)
				{
					return;
				}

				// This is the mirror of the Minimum setter: lowering Maximum below Minimum drags
				// Minimum down with it, and Value is then clamped to the new top.
				if(m_Minimum > value)
				{
					m_Minimum = value;
				}

				m_Maximum = value;
				// Check if you don't make the NProgressBar to overflow maximum
				if(m_Value > m_Maximum)
				{
					m_Value = m_Maximum;
				}

				this.OnPropertyChanged("Maximum");
			}
		}


		/// <summary>
		/// Gets or sets the current position of the NProgressBar
		/// </summary>
		[DescriptionAttribute("Gets or sets the current position of the NProgressBar.")]
		[DefaultValue(0)]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		public int Value
		{
			get
			{
				return m_Value;
			}
			set
			{
				// An equal value returns before the range check, so it never throws even if the
				// range has since changed around it.
				if(m_Value == value)
				{
					return;
				}
				// Value must lie within [Minimum, Maximum] inclusive; anything else throws instead
				// of clamping.
				if(value < m_Minimum || value > m_Maximum)
				{
					throw new ArgumentException("The specified value must be within the minimum and maximum range.");
				}

				m_Value = value;

				this.OnPropertyChanged("Value");
			}
		}

		/// <summary>
		/// Gets or sets the amount with which to increase the position of the NProgressBar due to a call PerformStep() method
		/// </summary>
		[DescriptionAttribute("Gets or sets the amount with which to increase the position of the NProgressBar due to a call PerformStep() method.")]
		[DefaultValue(1)]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		public int Step
		{
			get
			{
				return m_Step;
			}
			set
			{
				if(m_Step == value)
				{
					return;
				}

				m_Step = value;
				
				this.OnPropertyChanged("Step");
			}
		}

		/// <summary>
		/// Gets or sets the width of a single segment(works if NProgressBar.Style == ProgressBarStyle.Segments)
		/// </summary>
		[DescriptionAttribute("Gets or sets the width of a single segment(works if NProgressBar.Style == ProgressBarStyle.Segments).")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(20)]
		public int SegmentStep
		{
			get
			{
				return m_SegmentStep;
			}
			set
			{
				if(m_SegmentStep == value)
				{
					return;
				}
				if(value < 4)
				{
					throw new ArgumentException("Minimum segment step is 4.");
				}

				m_SegmentStep = value;

				// The event carries "Segmentstep" with a lower-case s, so handlers comparing
				// against "SegmentStep" will not match it.
				this.OnPropertyChanged("Segmentstep");
			}
		}

		/// <summary>
		/// Gets or sets the orientation of the NProgressBar
		/// </summary>
		[DescriptionAttribute("Gets or sets the orientation of the NProgressBar.")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(Orientation.Horizontal)]
		public Orientation Orientation
		{
			get
			{
				return m_Orientation;
			}
			set
			{
				if(m_Orientation == value)
				{
					return;
				}

				m_Orientation = value;
				
				this.OnPropertyChanged("Orientation");
			}
		}

		/// <summary>
		/// Gets or sets the style of the NProgressBar
		/// </summary>
		[DescriptionAttribute("Gets or sets the style of the NProgressBar.")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(ProgressBarStyle.Solid)]
		public ProgressBarStyle Style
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

				m_Style = value;

				this.OnPropertyChanged("Style");
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the NProgressBar will segmented. Works with ProgressBarStyle.Solid
		/// </summary>
		[DescriptionAttribute("Gets or sets a value indicating whether the NProgressBar will segmented.")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(false)]
		public bool Segments
		{
			get
			{
				return m_bSegments;
			}
			set
			{
				if(m_bSegments == value)
				{
					return;
				}
				m_bSegments = value;

				this.OnPropertyChanged("Segments");
			}
		}

		/// <summary>
		/// Gets or sets a value whether the NProgressBar will display text
		/// </summary>
		[DescriptionAttribute("Gets or sets a value whether the NProgressBar will display text.")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(false)]
		public bool ShowText
		{
			get
			{
				return m_bShowText;
			}
			set
			{
				if(m_bShowText == value)
				{
					return;
				}

				m_bShowText = value;

				this.OnPropertyChanged("ShowText");
			}
		}

		/// <summary>
		/// Gets or sets the text to be displayed by the NProgressBar. If null and NProgressBar
		/// ShowText is true the NProgressBar will display the percentage of ist progress.
		/// </summary>
		[DescriptionAttribute("Gets or sets the text to be displayed by the NProgressBar. If null and ShowText is true the NProgressBar will display the percentage of ist progress.")]
		[CategoryAttribute("Nevron.ProgressBarProperties")]
		[DefaultValue(false)]
		public string Text
		{
			get
			{
				return m_sText;
			}
			set
			{
				// There is no equality check here, so PropertyChanged fires and the bar repaints
				// even when the same text is assigned again.
				m_sText = value;
				this.OnPropertyChanged("Text");
			}
		}
		#endregion


		// Fields
		internal Orientation m_Orientation;
		internal ProgressBarStyle m_Style;

		internal int	m_Minimum;
		internal int	m_Maximum;
		internal int	m_Step;
		internal int	m_Value;
		internal int	m_SegmentStep;

		internal bool	m_bSegments;
		internal bool	m_bShowText;

		internal string	m_sText;

		// Event stuff
		[NonSerialized]
		private EventHandlerList m_PropertyChanged;
		[NonSerialized]
		internal bool			  m_bDisposed;
	}
}
