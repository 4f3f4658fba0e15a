#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Nevron.Utility;
// States is the one hit enum of the scroll bars, HitButton.
using States = Nevron.UI.WinForm.Controls.HitButton;

#endregion

namespace Nevron.UI.WinForm.Controls
{
	#region NScrollBar
	/// <summary>
	/// The NScrollBar represents a standard Windows scroll bar control. The control
	/// has a Value, which is within a specified Minimum to Maximum range. By
	/// clicking on the control with the mouse, or by using the keyboard, the
	/// user can adjust the value within a specified range. The position, which
	/// indicates the current value of the scroll box, is adjusted accordingly.
	/// </summary>
	[DefaultProperty("Value"), DefaultEvent("ValueChanged"),Designer(typeof(NScrollBarDesigner))]
	public abstract class NScrollBar : Control, INRendererProvider, INPaletteProvider, INUpdateable
	{
		#region Constructors

		/// <summary>
		/// Default Constructor
		/// </summary>
		public NScrollBar()
		{
			LicenseManager.IsValid(this.GetType());
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			// The renderer is created before any property setter runs, since Palette and painting
			// read m_Renderer.
			m_Renderer = CreateRendererCore();

			Size = DefaultSize;
			m_nLargeChange = 10;
			m_nSmallChange = 1;
			m_nMax = 100;
			m_nMin = 0;
			m_nValue = 0;
			m_nInterval = 300;
			m_ptLast = Point.Empty;
			m_bHotTrack = true;
			m_State = States.None;

			// This timer drives auto-repeat while a button or the track is held.
			m_Timer = new Timer();
			m_Timer.Interval = m_nInterval;
			m_Timer.Tick += new EventHandler(this.OnTimer);

			m_FirstButton = new NScrollBarButton(this);
			m_SecondButton= new NScrollBarButton(this);
			m_Thumb= new NScrollBarButton(this);
			// The third button is marked as the thumb so that mouse moves with the left button
			// down are routed to OnThumbMove.
			m_Thumb.m_bIsThumb = true;
		}
		#endregion

		#region Overrides
		static NScrollBar()
		{
			ValueChangedEvent = new object();
		}
		/// <summary>
		/// Occurs when Value property changes
		/// </summary>
		public event ScrollBarEventHandler ValueChanged
		{
			add
			{
				base.Events.AddHandler(ValueChangedEvent, value);
			}
			remove
			{
				base.Events.RemoveHandler(ValueChangedEvent, value);
			}
		}
		
		/// <summary>
		/// Gets or sets the renderer that will be used to draw this control.
		/// You may substitute the default renderer with a your own renderer
		/// to completely change the appearance of this control.
		/// You can also influence the appearance of the default renderer,
		/// by setting its Palette.
		/// The renderer must be inherited from NScrollBarRenderer.
		/// </summary>
		[Browsable(false),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			set
			{
				// The check runs before the cast so that the field never holds a null or a
				// renderer of another kind.
				if(!(value is NScrollBarRenderer))
					throw new ArgumentException( "You may assign only valid NScrollBarRenderer to a NScrollBar" );
				
				// The new renderer takes over the current colours and inheritance setting, so
				// replacing it does not lose a palette already customised.
				value.m_Palette.Copy(m_Renderer.m_Palette);
				value.m_Palette.m_eInheritance = m_Renderer.m_Palette.m_eInheritance;
				m_Renderer = value as NScrollBarRenderer;
				m_Renderer.m_Parent = this;
			}
		}

		/// <summary>
		/// Virtual method for creating a new NScrollBarRenderer for this NScrollBar - inheritors may return own renderer
		/// </summary>
		/// <returns>a new NScrollBarRenderer</returns>
		protected virtual NScrollBarRenderer CreateRendererCore()
		{
			return new NScrollBarRenderer(this);
		}

		/// <summary>
		/// Gets or sets the NPalette that is being used to draw the control
		/// </summary>
		[Category("Nevron.PaletteProvider"), NRunTimeBrowsable(true),Description("Gets or sets the NPalette used to render the control."),DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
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
				// The incoming palette keeps the existing inheritance setting, so a higher-level
				// palette change is still applied as before.
				value.m_eInheritance = m_Renderer.m_Palette.m_eInheritance;
				m_Renderer.m_Palette = value;
				base.Refresh();
			}
		}
		///<exclude/>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize();
		}

		
		/// <summary>
		/// Applies the specified palette to the control.
		/// </summary>
		/// <param name="palette"></param>
		public virtual void ApplyPalette(NPalette palette)
		{
			if(palette != null)
				Palette.Copy(palette);
			UpdateButtons();
			Invalidate(true);
		}


		/// <summary>
		/// Gets or sets a value which Palette value will be applied on a higher level Palette change.
		/// </summary>
		[Description("Gets or sets a value which Palette value will be applied on a higher level Palette change."),DefaultValue(PaletteInheritance.All),Category("Nevron.PaletteProvider")]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return Palette.m_eInheritance;
			}
			set
			{
				Palette.m_eInheritance = value;
			}
		}


		/// <summary>
		/// Updates the settings of the control from the specified NScrollBar object.
		/// </summary>
		/// <param name="from"></param>
		public virtual void UpdateFrom(object from)
		{
			if(!(from is NScrollBar))
				throw new ArgumentException("The object to update from should be a NScrollBar!");
			// The range fields are set after the generic copy through their setters, so the
			// clamping rules run again for this control's range.
			NUISystem.CopyCloneableFields(from,this);
			NScrollBar scroll = from as NScrollBar;
			NUISystem.CopyControlValues(scroll,this);
			Minimum = scroll.Minimum;
			Maximum = scroll.Maximum;
			// LargeChange is set before SmallChange and Value because both of those are clamped
			// against it.
			LargeChange = scroll.LargeChange;
			SmallChange = scroll.SmallChange;
			Value = scroll.Value;
			Palette.Copy(scroll.Palette);
			RefreshControl();
		}

		/// <summary>
		/// Gets the size of the buttons
		/// </summary>
		virtual protected internal Size ButtonSize
		{
			get
			{
				return Size.Empty;
			}
		}

		/// <summary>
		/// Gets or sets the Minimum Size of this control
		/// </summary>
		[Browsable(false),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		virtual public Size MinimumSize
		{
			get
			{
				return Size;
			}
			set
			{
			}
		}
		#endregion

		#region Implementation
		internal void RefreshControl()
		{
			UpdateButtons();
			UpdateThumb();
			Refresh();
		}
		/// <summary>
		/// Virtual method for updating NScrollBarButtons - lays the arrow buttons out at both ends, ButtonSize large
		/// </summary>
		virtual protected internal void UpdateButtons()
		{
			// The constructor sets Size before it creates the buttons.
			if(m_Thumb == null) return;
			Size size = ButtonSize;
			bool horizontal = m_FirstButton.m_Direction == Direction.Left;
			m_FirstButton.m_Bounds = new Rectangle(Point.Empty, size);
			m_SecondButton.m_Bounds = horizontal ? new Rectangle(Width - size.Width, 0, size.Width, size.Height) : new Rectangle(0, Height - size.Height, size.Width, size.Height);
			int arrow = Math.Max(2, Math.Min(size.Width, size.Height) / 4);
			Size arrowSize = horizontal ? new Size(arrow, arrow * 2) : new Size(arrow * 2, arrow);
			foreach(NScrollBarButton button in new NScrollBarButton[] { m_FirstButton, m_SecondButton })
			{
				Rectangle r = button.m_Bounds;
				button.m_ArrowRect = new Rectangle(r.X + (r.Width - arrowSize.Width) / 2, r.Y + (r.Height - arrowSize.Height) / 2, arrowSize.Width, arrowSize.Height);
			}
		}
		/// <summary>
		/// Virtual method for updating the Thumb NScrollBarButton - places it by GetThumbPixelPosition and GetThumbPixelSize
		/// </summary>
		virtual protected internal void UpdateThumb()
		{
			if(m_Thumb == null) return;
			int pos = GetThumbPixelPosition();
			int size = GetThumbPixelSize();
			m_Thumb.m_Bounds = m_FirstButton.m_Direction == Direction.Left ? new Rectangle(pos, 0, size, Height) : new Rectangle(0, pos, Width, size);
		}
		/// <summary>
		/// Virtual method for getting the size of the Thumb
		/// </summary>
		/// <returns></returns>
		virtual protected internal int GetThumbPixelSize()
		{
			return 0;
		}
		/// <summary>
		/// Virtual method for getting the physical position of the Thumb
		/// </summary>
		/// <returns></returns>
		virtual protected internal int GetThumbPixelPosition()
		{
			return 0;
		}
		/// <summary>
		/// Virtual method for getting the logical position of the Thumb using a physical position
		/// </summary>
		/// <param name="pixelPos"></param>
		/// <returns></returns>
		virtual protected internal float GetThumbLogicalPosition(float pixelPos)
		{
			return -1;
		}
		/// <summary>
		/// Virtual method for getting the value of the NScrollbar of a physical position
		/// </summary>
		/// <param name="pixelPos"></param>
		/// <returns></returns>
		virtual protected internal int GetValue(float pixelPos)
		{
			return -1;
		}
		/// <summary>
		/// Virtual method for determining the hit test status of a specified point
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		virtual protected internal States HitTest(Point pt)
		{
			return States.None;
		}
		/// <summary>
		/// Virtual method for ValueChanged event
		/// </summary>
		/// <param name="e"></param>
		virtual protected internal void OnValueChanged(ScrollBarEventArgs e)
		{
			UpdateThumb();
			Refresh();
			ScrollBarEventHandler handler = (ScrollBarEventHandler)base.Events[ValueChangedEvent];
			if(handler != null)
				handler(this,e);
		}
		/// <summary>
		/// Virtual method for thumb moving - getting called when the user move the mouse and hold down the mouse button over the Thumb NScrollBarButton
		/// </summary>
		/// <param name="pt"></param>
		virtual protected internal void OnThumbMove(Point pt)
		{
		}
		/// <summary>
		/// Virtual method for checking whether to continue Large Change
		/// </summary>
		/// <param name="before"></param>
		/// <returns></returns>
		virtual protected internal bool ContinueLargeChange(bool before )
		{
			return false;
		}
		/// <summary>
		/// Virtual method for getting the track rectangle
		/// </summary>
		/// <returns></returns>
		virtual protected internal Rectangle GetThumbTrackRect()
		{
			return Rectangle.Empty;
		}
		/// <summary>
		/// Resets all NScrollBarButtons and the Timer
		/// </summary>
		internal void Reset()
		{
			m_State = States.None;
			m_FirstButton.m_State = InteractiveState.Default;
			m_SecondButton.m_State = InteractiveState.Default;
			m_Thumb.m_State=InteractiveState.Default;
			ClearCapture();
			Refresh();
		}
		/// <summary>
		/// Clears capture of all NScrollBarButtons
		/// </summary>
		internal void ClearCapture()
		{
			m_FirstButton.m_bCaptured = false;
			m_SecondButton.m_bCaptured = false;
			m_Thumb.m_bCaptured = false;
			// The stored mouse points are cleared together with capture, so the next drag starts
			// without a stale offset.
			m_ptLast = Point.Empty;
			m_ptMouse = Point.Empty;
			m_ptMouseOffset = Point.Empty;
		}
		/// <summary>
		/// Gets the NScrollBarButton that has capture
		/// </summary>
		/// <returns>The captured NScrollBarButton, or null if none has capture</returns>
		internal NScrollBarButton GetCapture()
		{
			// Capture is checked in order, so if several flags are set the first button wins, then
			// the second, then the thumb.
			if(m_FirstButton.m_bCaptured){return m_FirstButton;}
			if(m_SecondButton.m_bCaptured){return m_SecondButton;}
			if(m_Thumb.m_bCaptured){return m_Thumb;}
			return null;
		}
		#endregion

		#region Events
		#region OnDispose
		/// <summary>
		/// Disposes the NScrollBar - disposes the Renderer and the Timer
		/// </summary>
		/// <param name="disposing">True to release both managed and unmanaged resources; false to release only unmanaged resources. </param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				m_Renderer.Dispose();
				m_Timer.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region OnEnabledChanged
		/// <summary>
		/// Invokes on enabled changed - resets the NScrollBar
		/// </summary>
		/// <param name="e"></param>
		protected override void OnEnabledChanged(EventArgs e)
		{
			// A disabled control must not stay in a pressed or captured state.
			if(!Enabled)
				Reset();
			base.OnEnabledChanged (e);
		}
		#endregion

		#region OnPaint
		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			m_Renderer.DrawButton(g,m_FirstButton);
			m_Renderer.DrawButton(g,m_SecondButton);
			m_Renderer.DrawButton(g,m_Thumb);
		}
		#endregion

		#region OnPaintBackground
		/// <summary>
		/// Draws the background
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			m_Renderer.DrawParentBackground(e.Graphics);
		}
		#endregion

		#region OnMouseDown
		/// <summary>
		/// Called when a mouse button is pressed. An arrow or the track changes Value at once and then
		/// repeats on the Timer; the thumb is captured for dragging
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown (e);
			if(e.Button != MouseButtons.Left) return;
			m_bLeftButtonDown = true;
			m_State = HitTest(new Point(e.X,e.Y));
			NScrollBarButton button = m_State == States.FirstButtonPressed ? m_FirstButton : m_State == States.SecondButtonPressed ? m_SecondButton : m_State == States.ThumbPressed ? m_Thumb : null;
			if(button != null)
			{
				button.m_bCaptured = true;
				button.State = InteractiveState.Pressed;
			}
			if(m_State == States.ThumbPressed)
			{
				m_ptMouseOffset = new Point(e.X - m_Thumb.m_Bounds.X, e.Y - m_Thumb.m_Bounds.Y);
				m_ptLast = new Point(e.X,e.Y);
				return;
			}
			OnTimer(this, EventArgs.Empty);
			m_Timer.Interval = m_nInterval;
			m_Timer.Start();
		}
		#endregion

		#region OnMouseUp
		/// <summary>
		/// Called when a mouse button is up. Resets the mouse state and the Timer
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp (e);
			m_bLeftButtonDown = false;
			ClearCapture();
			if(!HotTrack)
			{
				m_FirstButton.ResetState();
				m_Thumb.ResetState();
				m_SecondButton.ResetState();
			}
			m_State = States.None;
			m_Timer.Stop();
			Refresh();
		}
		#endregion

		#region OnMouseMove
		/// <summary>
		/// Called when the mouse is moved. Determines if the Hit Area and calls OnTumbMove
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove (e);
			m_IsMouseOver = true;
			Point pt = new Point(e.X,e.Y);
			// The result is ignored; subclasses are expected to update state inside HitTest
			// itself.
			HitTest(pt);
			if(m_bLeftButtonDown)
			{
				NScrollBarButton bCapture = GetCapture();
				// If the left button is down but nothing holds capture, the press started outside
				// any button, so there is nothing to drag.
				if(bCapture==null) return;
				bCapture.ResetState();
				if(bCapture.m_bIsThumb)
					OnThumbMove(pt);
			}
			else
			{
				if(!HotTrack)return;
				m_FirstButton.ResetState();
				m_Thumb.ResetState();
				m_SecondButton.ResetState();
			}
		}
		#endregion

		#region OnMouseLeave
		/// <summary>
		/// Called when the mouse leaves the control. Resets the mouse state and the timer
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave (e);
			m_IsMouseOver = false;
			m_Timer.Stop();
			Reset();
		}
		#endregion

		#region SetBoundsCore
		/// <summary>
		/// Sets the bounds of the NScrollBar
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <param name="width"></param>
		/// <param name="height"></param>
		/// <param name="specified"></param>
		protected override void SetBoundsCore(int x, int y, int width, int height, System.Windows.Forms.BoundsSpecified specified) 
		{ 
			// Ensure Height and Width do not fall below minimum
			Size minimumSize = this.MinimumSize;
			// MinimumSize returns the current Size by default, so a size override in a subclass is
			// what lets the control shrink.
			width  = Math.Max(width,  minimumSize.Width); 
			height = Math.Max(height, minimumSize.Height);
			base.SetBoundsCore(x, y, width, height, specified); 
			UpdateButtons();
			UpdateThumb();
		} 
		#endregion

		#region OnTimer
		/// <summary>
		/// Called when the timer tick - sets Value appropriately
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		virtual protected void OnTimer(object sender, EventArgs e)
		{
			// A release can be missed, for example outside the control, so each tick checks the
			// flag and stops the repeat itself.
			if(!m_bLeftButtonDown)
			{
				m_Timer.Stop();
				Reset();
				return;
			}
			// Control.MousePosition is in screen coordinates, so it is converted to client
			// coordinates before the bounds tests.
			Point ptClient = PointToClient(Control.MousePosition);
			switch(m_State)
			{
				case States.FirstButtonPressed:
					// Once the pointer leaves the pressed button the repeat pauses, but the timer
					// keeps running, so stepping resumes if the pointer comes back while the mouse
					// button is still down.
					if(!m_FirstButton.m_Bounds.Contains(ptClient))
					{
						m_FirstButton.ResetState();
						break;
					}
					Value -= m_nSmallChange;
					// The first tick fires after the 300 ms set in the constructor; later ticks
					// repeat every 50 ms while the button stays held.
					m_Timer.Interval = 50;
					break;
				case States.SecondButton:
					break;
				case States.SecondButtonPressed:
					if(!m_SecondButton.m_Bounds.Contains(ptClient))
					{
						m_SecondButton.ResetState();
						break;
					}
					Value += m_nSmallChange;
					m_Timer.Interval = 50;
					break;
				case States.BeforeThumbPressed:
					// Paging repeats only while the pointer stays inside the track rectangle.
					Rectangle rcTrack = GetThumbTrackRect();
					if(!rcTrack.Contains(ptClient))
					{
						break;
					}
					Value -= m_nLargeChange;
					m_Timer.Interval = 50;
					break;
				case States.AfterThumb:
					break;
				case States.AfterThumbPressed:
					rcTrack = GetThumbTrackRect();
					if(!rcTrack.Contains(ptClient))
					{
						break;
					}
					Value += m_nLargeChange;
					m_Timer.Interval = 50;
					break;
				case States.None:
					break;
			}
		}
		#endregion
		#endregion

		#region Public Properties
		#region Int Minimum
		/// <summary>
		/// Gets or sets the minimum position of the thumb
		/// </summary>
		[NRunTimeBrowsable(true), Category("Nevron.ScrollBar"), Description("Gets or sets the minimum position of the thumb."), DefaultValue(0)]
		public int Minimum
		{
			get
			{
				return m_nMin;
			}
			set
			{
				if(m_nMin==value)return;
				if(m_nMax<value)
					m_nMax=value;
				// Unlike Maximum, this writes m_nValue directly, so raising Minimum past the
				// current value raises no ValueChanged.
				if(value>m_nValue)
					m_nValue=value;
				m_nMin = value;
				RefreshControl();
			}
		}
		#endregion

		#region Int Maximum
		/// <summary>
		/// Gets or sets the maximum position of the thumb
		/// </summary>
		[NRunTimeBrowsable(true), Category("Nevron.ScrollBar"), Description("Gets or sets the maximum position of the thumb."), DefaultValue(100)]
		public int Maximum
		{
			get
			{
				return m_nMax;
			}
			set
			{
				if(m_nMax==value)return;
				if(m_nMin>value)
					m_nMin=value;
				// m_nMax is updated before going through the Value setter, so the clamp inside it
				// uses the new range.
				m_nMax = value;
				if(value<m_nValue)
					Value = value;
				RefreshControl();
			}
		}
		#endregion

		#region Int Value
		/// <summary>
		/// Gets or sets the current value of the NScrollBar
		/// </summary>
		[NRunTimeBrowsable(true), Category("Nevron.ScrollBar"), Description("Gets or sets the current value of the NScrollBar."), DefaultValue(0)]
		public virtual int Value
		{
			get
			{
				return m_nValue;
			}
			set
			{
				if(m_nValue == value)return;
				int oldValue = m_nValue;
				// The upper clamp is Maximum minus LargeChange, so with the defaults of 0..100 and
				// a large change of 10 the highest reachable value is 90, not 100; the thumb then
				// covers the last page. The lower clamp is applied second, so if Maximum minus
				// LargeChange falls below Minimum, Minimum wins.
				value = Math.Min(m_nMax - m_nLargeChange,value);
				value = Math.Max(m_nMin, value);
				m_nValue=value;
				// A request that clamps back to the current value raises no ValueChanged, so
				// repeated clicks at either end fire nothing.
				if(m_nValue == oldValue)
					return;
				ScrollBarEventArgs args = new ScrollBarEventArgs(this,oldValue);
				OnValueChanged(args);
			}
		}
		#endregion

		#region Int SmallChange
		/// <summary>
		/// Gets or sets the small change of the NScrollBar
		/// </summary>
		[NRunTimeBrowsable(true), Category("Nevron.ScrollBar"), Description("Gets or sets the small change of the NScrollBar."), DefaultValue(1)]
		public int SmallChange
		{
			get
			{
				return m_nSmallChange;
			}
			set
			{
				if(m_nSmallChange == value)
					return;
				value = Math.Max(1,value);
				// SmallChange is kept between 1 and the current LargeChange, so setting it to 50
				// while LargeChange is 10 stores 10.
				value = Math.Min(value,m_nLargeChange);
				m_nSmallChange = value;
				RefreshControl();
			}
		}
		#endregion

		#region Int LargeChange
		/// <summary>
		/// Gets or sets the large change of the NScrollBar
		/// </summary>
		[NRunTimeBrowsable(true), Category("Nevron.ScrollBar"), Description("Gets or sets the large change of the NScrollBar."), DefaultValue(10)]
		public int LargeChange
		{
			get
			{
				return m_nLargeChange;
			}
			set
			{
				if(m_nLargeChange == value)
					return;
				value = Math.Max(1,value);
				// LargeChange is capped to the span of the range, so with 0..100 it can be at most
				// 100. A zero span still yields 1 because of the order of the two clamps.
				value = Math.Min(value,m_nMax-m_nMin);
				m_nLargeChange = value;
				RefreshControl();
			}
		}
		#endregion

		#region bool HotTrack
		/// <summary>
		/// Gets or sets a value whether the slider will track the mouse hover
		/// </summary>
		[NRunTimeBrowsable(true), Category("Nevron.ScrollBar"), Description("Gets or sets a value whether the scrollbar will track the mouse hover."), DefaultValue(true)]
		public bool HotTrack
		{
			get
			{
				return m_bHotTrack;
			}
			set
			{
				m_bHotTrack = value;
				Refresh();
			}
		}
		#endregion

		#region Hidden Properties
		/// <summary>
		/// Hidden BackColor
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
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
		///<exclude/>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeBackColor()
		{
			// Colours come from the palette, so BackColor is never written to designer code.
			return false;
		}
		/// <summary>
		/// Hidden ForeColor
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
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
		///<exclude/>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
		#endregion
		#endregion

		#region Private members
		/// <summary>
		/// The ScrollBar Renderer
		/// </summary>
		protected internal NScrollBarRenderer m_Renderer;
		/// <summary>
		/// Large change. Defaults to 10
		/// </summary>
		internal int							m_nLargeChange;
		/// <summary>
		/// Small change. Defaults to 1.
		/// </summary>
		internal int							m_nSmallChange;
		/// <summary>
		/// The ScrollBars maximum value. Defaults to 100.
		/// </summary>
		internal int							m_nMax;
		/// <summary>
		/// The ScrollBars minimum value. Defaults to 0.
		/// </summary>
		internal int							m_nMin;
		/// <summary>
		/// The ScrollBars actual value. Defaults to 0. Must be a value from Minimum to Maximum.
		/// </summary>
		internal int							m_nValue;
		/// <summary>
		/// Mouse last position. Used to determine a corrent Thumb position when the mouse is moving.
		/// </summary>
		internal Point							m_ptLast;
		/// <summary>
		/// Actual mouse position.
		/// </summary>
		internal Point							m_ptMouse;
		/// <summary>
		/// Mouse offset from tcapured object
		/// </summary>
		internal Point							m_ptMouseOffset;
		/// <summary>
		/// The timer's interval. Defaults to 300.
		/// </summary>
		internal int							m_nInterval;
		internal int							m_nVertical;
		/// <summary>
		/// Determine whether the first mouse button is down
		/// </summary>
		internal bool							m_bLeftButtonDown;
		/// <summary>
		/// Determines if the control has hot tracking. Defaults to true.
		/// </summary>
		internal bool							m_bHotTrack;
		/// <summary>
		/// Determines if the state of the NScrollBar
		/// </summary>
		internal States							m_State;
		/// <summary>
		/// Holds the timer
		/// </summary>
		internal Timer							m_Timer;
		/// <summary>
		/// Holds the first button's NScrollBarButton
		/// </summary>
		internal NScrollBarButton				m_FirstButton;
		/// <summary>
		/// Holds the second button's NScrollBarButton
		/// </summary>
		internal NScrollBarButton				m_SecondButton;
		/// <summary>
		/// Holds the Thumb's NScrollBarButton
		/// </summary>
		internal NScrollBarButton				m_Thumb;
		/// <summary>
		/// The key of the ValueChanged event that occurs when the Value property has changed
		/// </summary>
		private static object ValueChangedEvent;
		/// <summary>
		/// Determines whether the mouse is over the control
		/// </summary>
		internal bool							m_IsMouseOver;
		/// <summary>
		/// The thumb length before it is fitted to the track; set by GetThumbPixelSize
		/// </summary>
		internal int							m_DefaultThumbPixelSize;
		// The names NHScrollBar, NVScrollBar and the renderer use for the fields above.
		internal NScrollBarButton m_DownArrowButton { get { return m_FirstButton; } }
		internal NScrollBarButton m_UpArrowButton { get { return m_SecondButton; } }
		internal NScrollBarButton m_ThumbButton { get { return m_Thumb; } }
		internal int m_Maximum { get { return m_nMax; } }
		internal int m_Minimum { get { return m_nMin; } }
		internal int m_VisualCaptureStart { get { return m_nValue; } }
		internal int m_VisualCaptureSize { get { return m_nLargeChange; } }
		internal States m_HitButton { get { return m_State; } }
		internal bool m_IsPressed { get { return m_bLeftButtonDown; } }
		internal Point m_ThumbCaptureOffset { get { return m_ptMouseOffset; } }
		internal Point m_PrevThumbMovePosition { get { return m_ptLast; } set { m_ptLast = value; } }
		#endregion
	}
	#endregion
}
