using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Paints the track, the arrow buttons and the thumb of a scroll bar.
	/// </summary>
	public class NScrollBarRenderer : NControlRenderer
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NScrollBarRenderer(NScrollBar bar)
			: base(bar)
		{}

		#endregion

		#region Protected Internal Methods

		/// <summary>
		/// Draws the scroll bar track. This method fills the background with the current window color base of the current appearance.
		/// </summary>
		/// <param name="g"></param>
		protected internal override void DrawParentBackground(Graphics g)
		{
			// cast the parent to scroll bar
			NScrollBar bar = m_Parent as NScrollBar;

			// in case of themed appearance set, there is a special case
			// for backward compatability
			bool isTheme = m_Palette.m_Appearance == Appearance.WindowsDefault && m_Palette.m_IsThemed;

			// get the control part (up / down arrow or released thumb)
			int part = bar.m_DownArrowButton.m_Direction == Direction.Left ? 5 : 7;

			// For a horizontal bar the part is 5, otherwise 7.
			int state;
			// if the bar is disabled paint it as such
			if (!bar.Enabled)
			{
				// if themed background is not available
				if (!isTheme)
				{
					// paint the whole thing as normal button
					g.Clear(m_Palette.m_ColorTable.m_Control.Light);

					// Without a theme a disabled bar is only cleared, with no pressed-track
					// painting.
					return;
				}

				state = 4; // disabled

				// do the actual paint
				NUIRenderer.DrawThemeBackground(bar.Handle, "SCROLLBAR", g, part, state, bar.ClientRectangle);
			}
			else
			{
				// check whther this is the thumb's track which is being caputred by the cursor
				bool isCapture = bar.m_HitButton == HitButton.BeforeThumbPressed ||
								 bar.m_HitButton == HitButton.AfterThumbPressed;

				// if themed background is not available
				if (!isTheme)
				{
					// paint the whole thing as normal button
					g.Clear(m_Palette.m_ColorTable.m_Control.Light);
				}
				else
				{
					// "normal" or "hot" state
					state = bar.Enabled ? NativeMethods.SCRBS_NORMAL : NativeMethods.SCRBS_HOT;

					// do the actual paint
					NUIRenderer.DrawThemeBackground(bar.Handle, "SCROLLBAR", g, part, state, bar.ClientRectangle);
				}

				// no aditional painting is required if the track is not captured
				if (!isCapture)
					return;

				// this is the track is captured paint it over the current thumb track
				Rectangle trackRect = bar.GetThumbTrackRect();

				// get the mouse position
				Point mousePos = bar.PointToClient(Control.MousePosition);

				// only check for caputre if the mouse is over the track
				if (!trackRect.Contains(mousePos))
					return;

				// Painting happens only while a page click is held and the mouse is still over the
				// track between the thumb and the arrow button, so moving off the track removes
				// the pressed look.
				if (!isTheme)
				{
					// if not themed paint the track pressed
					m_Brush.Color = m_Palette.m_ColorTable.m_Control.Dark;

					g.FillRectangle(m_Brush, trackRect);
				}
				else
				{
					// use the thumb track paramtrs to paint the background
					state = NativeMethods.SCRBS_PRESSED;

					// do the actual paint
					NUIRenderer.DrawThemeBackground(bar.Handle, "SCROLLBAR", g, part, state, trackRect);
				}
			}
		}
		#endregion

		#region Public Methods

		public virtual void  DrawButton(
			 //graphics
			 Graphics g,
			 //scroll button logic part
			 NScrollBarButton button
		 )
		{
			// get a value indicating whether the Appearance is windows default
			bool windowsAppearance = m_Palette.m_Appearance == Appearance.WindowsDefault;

			// The Windows default appearance uses its own path, which handles both themed and
			// classic painting.
			if (windowsAppearance)
			{
				// use the old draw code
				DrawButtonWindowsDefault(g, button);

				return;
			}

			Rectangle buttonRect = button.m_Bounds;

			// first paint the background
			NScrollBar bar = m_Parent as NScrollBar;

			if (!bar.Enabled)
				m_Brush.Color = m_Palette.m_ColorTable.m_Control.GetGrayed(-30);
			else
				m_Brush.Color = GetBackgroundColor(button);

			g.FillRectangle(m_Brush, buttonRect);

			// now paint the borders
			BorderStyle3D style = BorderStyle3D.None;

			bool isPressedThumb = false;

			switch (m_Palette.m_Style)
			{
				case Style3D.Flat :
					style = BorderStyle3D.Flat;
					break;
				case Style3D.Light3D :
					switch (button.m_State)
					{
						case InteractiveState.Default:
						case InteractiveState.Hovered:
							style = BorderStyle3D.RaisedInner;
							break;
						case InteractiveState.Pressed:
						{
							style = button.m_IsThumb ? BorderStyle3D.Etched : BorderStyle3D.SunkenInner;

							// This flag is set only for pressed arrow buttons, despite its name;
							// it nudges the arrow by one pixel below to look pushed in.
							isPressedThumb = !button.m_IsThumb;

							break;
						}
					}
					break;
			}

            m_Pen.Color = this.GetBorderColor(style);

			// decrease the border rect size by 1 pixel
			buttonRect.Width--;
			// Shrinking by one pixel keeps the right and bottom border lines inside the button
			// bounds.
			buttonRect.Height--;

			NUIRenderer.DrawBorder3D(g, buttonRect, style, m_Pen.Color, m_Pen.Color);

			// The thumb gets a gripper instead of an arrow, so painting ends here.
			if (button.m_IsThumb)
			{
				this.DrawThumbGripper(g, button);

				return;
			}

			if (!bar.Enabled)
				m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.GetGrayed(-100);
			else
				m_Brush.Color = GetArrowColor(button);

			Rectangle arrowRect = button.m_ArrowRect;

			if (isPressedThumb)
				arrowRect.Offset(1, 1);

			this.DrawArrow(g, arrowRect, button.m_Direction);
		}
		public virtual void DrawButtonWindowsDefault(Graphics g, NScrollBarButton button)
		{
			// cast the parent to scroll bar
			NScrollBar bar = m_Parent as NScrollBar;

			// get the button rectangle
			Rectangle rect = button.m_Bounds;

			// if themed paint it using the themed code
			if (m_Palette.m_IsThemed)
			{
				// With visual styles on, all parts come from the system theme and the classic code
				// below is skipped.
				DrawThemeButton(g, button);
				return;
			}

			Rectangle arrowRect = button.m_ArrowRect;

			// is the scroll bar disabled
			if (!m_Parent.Enabled)
			{
				// paint the background of the button in grayed color
				m_Brush.Color = m_Palette.m_ColorTable.m_Control.GetGrayed(-30);

				g.FillRectangle(m_Brush, rect);
			}
			else
			{
				// paint the button's background
				g.FillRectangle(SystemBrushes.Control, rect);
			}

			switch (button.m_State)
			{
				case InteractiveState.Default:
					// When the mouse is over the bar, buttons not under it get a lighter raised
					// border than when the mouse is away.
					if (bar.m_IsMouseOver)
						ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner);
					else
						ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Raised);
					break;
				case InteractiveState.Hovered:
					ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Raised);
					break;
				case InteractiveState.Pressed:
					if (!button.m_IsThumb)
					{
						ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Flat);
						// A pressed arrow button shifts its arrow by one pixel to look pushed in;
						// a pressed thumb keeps the raised look.
						arrowRect.Offset(1, 1);
					}
					else
					{
						ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Raised);
					}
					break;
			}

			// if this is the thumb, leave
			if (button.m_IsThumb)
				return;

			// paint the arrow with the control text color
			Color clr = m_Palette.m_ColorTable.m_ControlText.Color;
			// A disabled arrow is drawn in the control text color darkened by 100.
			m_Brush.Color = m_Parent.Enabled ? clr : NColorHelper.IncreaseBrightness(clr, -100);

			this.DrawArrow(g, arrowRect, button.m_Direction);
		}

		/// <summary>
		/// Draws the different scroll bar buttons if we are "themed" or %using the Windows XP style.
		/// </summary>
		public virtual void DrawThemeButton(Graphics g, NScrollBarButton button)
		{
			// if this is the thumb button, draw it inda different way
			if (button.m_IsThumb)
			{
				DrawThemeThumb(g, button);
				return;
			}

			// set part and state depending on the button direction and state
			int part	= 1;
			// State stays 0 if the direction is None or the state is not one of the three handled.
			int state	= 0;

			// is it enabled
			bool isEnabled = m_Parent.Enabled;

			// get its direction
			Direction dir = button.m_Direction;

			// get the whole rect
			Rectangle wholeRect = button.m_Bounds;

			if (dir == Direction.Left)
			{
				switch (button.m_State)
				{
					case InteractiveState.Default :
						// Only the Default state checks Enabled; a hovered or pressed button draws
						// its normal state.
						state = isEnabled ? NativeMethods.ARROWBTNS_LEFTNORMAL : NativeMethods.ARROWBTNS_LEFTDISABLED;
						break;
					case InteractiveState.Hovered :
						state = NativeMethods.ARROWBTNS_LEFTHOT;
						break;
					case InteractiveState.Pressed :
						state = NativeMethods.ARROWBTNS_LEFTPRESSED;
						break;
				}
			}
			else if (dir == Direction.Right)
			{
				switch (button.m_State)
				{
					case InteractiveState.Default :
						state = isEnabled ? NativeMethods.ARROWBTNS_RIGHTNORMAL : NativeMethods.ARROWBTNS_RIGHTDISABLED;
						break;
					case InteractiveState.Hovered :
						state = NativeMethods.ARROWBTNS_RIGHTHOT;
						break;
					case InteractiveState.Pressed :
						state = NativeMethods.ARROWBTNS_RIGHTPRESSED;
						break;
				}
			}
			else if (dir == Direction.Top)
			{
				switch (button.m_State)
				{
					case InteractiveState.Default :
						state = isEnabled ? NativeMethods.ARROWBTNS_UPNORMAL : NativeMethods.ARROWBTNS_UPDISABLED;
						break;
					case InteractiveState.Hovered :
						state = NativeMethods.ARROWBTNS_UPHOT;
						break;
					case InteractiveState.Pressed :
						state = NativeMethods.ARROWBTNS_UPPRESSED;
						break;
				}
			}
			else if (dir == Direction.Bottom)
			{
				switch (button.m_State)
				{
					case InteractiveState.Default :
						state = isEnabled ? NativeMethods.ARROWBTNS_DOWNNORMAL : NativeMethods.ARROWBTNS_DOWNDISABLED;
						break;
					case InteractiveState.Hovered :
						state = NativeMethods.ARROWBTNS_DOWNHOT;
						break;
					case InteractiveState.Pressed :
						state = NativeMethods.ARROWBTNS_DOWNPRESSED;
						break;
				}
			}

			NUIRenderer.DrawThemeBackground(m_Parent.Handle, "SCROLLBAR", g, part, state, wholeRect);
		}
		/// <summary>
		/// Draws the different thumb buttons if we are "themed" or %using the Windows XP style.
		/// </summary>
		public virtual void DrawThemeThumb(Graphics g, NScrollBarButton button)
		{
			int part		= 2;
			// Part 2 and grip part 8 are used for a horizontal thumb; the vertical values are set
			// below.
			int gripPart	= 8;
			int state		= 0;
			int gripState	= 1;

			// is it enabled
			bool isEnabled = m_Parent.Enabled;

			// get the thumb rect
			Rectangle rect = button.m_Bounds;

			// check whether theere is enough space to draw the gripper
			bool drawGripper = rect.Width > 12;

			// get its direction
			Direction dir = button.m_Direction;

			// A vertical thumb has direction Top, so it switches to parts 3 and 9 and checks
			// height instead.
			if (dir == Direction.Top)
			{
				part		= 3;
				gripPart	= 9;

				// check whether theere is enough space to draw the gripper
				drawGripper = rect.Height > 12;
			}

			// set part and state depending on the button direction and state
			switch (button.m_State)
			{
				case InteractiveState.Default :
					// The gripper always uses the same state as the thumb, and any disabled bar
					// shows the disabled state.
					gripState = state = isEnabled ? NativeMethods.SCRBS_NORMAL : NativeMethods.SCRBS_DISABLED;
					break;
				case InteractiveState.Hovered :
					gripState = state = isEnabled ? NativeMethods.SCRBS_HOT : NativeMethods.SCRBS_DISABLED;
					break;
				case InteractiveState.Pressed :
					gripState = state = isEnabled ? NativeMethods.SCRBS_PRESSED : NativeMethods.SCRBS_DISABLED;
					break;
			}

			NUIRenderer.DrawThemeBackground(m_Parent.Handle, "SCROLLBAR", g, part, state, rect);

			// if there is enough space paint the gripper
			if (drawGripper)
			{
				// The gripper is drawn over the same rectangle, on top of the thumb already drawn.
				NUIRenderer.DrawThemeBackground(m_Parent.Handle, "SCROLLBAR", g, gripPart, gripState, rect);
			}
		}
		#endregion

		#region Protected Internal Methods

		/// <summary>
		/// Draws the different background colors for the different 
		/// components of style and states
		/// </summary>
		protected internal virtual Color GetBackgroundColor(NScrollBarButton button)
		{
			switch (button.m_State)
			{
				case InteractiveState.Hovered :
					return m_Palette.m_ColorTable.m_HighlightBackColor.Color;
				case InteractiveState.Pressed :
					return m_Palette.m_ColorTable.m_HighlightBackPressed.Color;
				default :
					return m_Palette.m_ColorTable.m_Control.Color;
			}
		}
		/// <summary>
		/// Draws the different colors for the border components of style and states
		/// </summary>
		protected internal virtual Color GetBorderColor(BorderStyle3D style)
		{
			// Only the flat style uses the palette border color; the 3D styles draw their edges in
			// the control color.
			if (style == BorderStyle3D.Flat)
				return m_Palette.m_ColorTable.m_Border.Color;
			else
				return m_Palette.m_ColorTable.m_Control.Color;
		}
		/// <summary>
		/// Draws the different colors for the text components of style and states
		/// </summary>
		protected internal virtual Color GetArrowColor(NScrollBarButton button)
		{
			switch (button.m_State)
			{
				// Only Hovered and Pressed switch to the highlight text color; every other state
				// uses the control text color.
				default :
					return m_Palette.m_ColorTable.m_ControlText.Color;
				case InteractiveState.Hovered :
				case InteractiveState.Pressed :
					return m_Palette.m_ColorTable.m_HighlightText.Color;
			}
		}
		/// <summary>
		/// Draws the thumb motif
		/// </summary>
		public virtual void DrawThumbGripper(Graphics g, NScrollBarButton button)
		{
			// get the button rect
			Rectangle buttonRect = button.m_Bounds;

			// get the rect for the gripper
			Rectangle gripperRect = new Rectangle(buttonRect.Left + (buttonRect.Width - 8) / 2,
												  buttonRect.Top + (buttonRect.Height - 8) / 2,
												  8, 8);

			// client colors
			Color darkColor	= NColorHelper.Dark(m_Palette.m_ColorTable.m_Control.Color);
			// The light lines are drawn first and the dark lines one pixel over, so each ridge
			// appears raised.
			Color lightColor = NColorHelper.LightLight(m_Palette.m_ColorTable.m_Control.Color);

			int top, left, right, bottom;

			switch (button.m_Direction)
			{
				case Direction.Left :
					// if the thumg is too small, do not draw the motif
					if (buttonRect.Width <= 12)
						return;

					// Four vertical lines two pixels apart centered in an 8 x 8 box, light ones
					// shifted one pixel up.
					left	= gripperRect.Left;
					top		= gripperRect.Top - 1;
					bottom	= gripperRect.Bottom - 1;

					m_Pen.Color = lightColor;
				
					for (int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, left, top, left, bottom);
						left  += 2;
					}

					left	= gripperRect.Left + 1;
					top		= gripperRect.Top;
					bottom	= gripperRect.Bottom;

					m_Pen.Color = darkColor;

					for (int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, left, top, left, bottom);
						left  += 2;
					}
					break;
				case Direction.Top :
					// if the thumg is too small, do not draw the motif
					if (buttonRect.Height <= 12)
						return;

					// Four horizontal lines two pixels apart, light ones shifted one pixel left.
					left	= gripperRect.Left - 1;
					top		= gripperRect.Top;
					right	= gripperRect.Right - 1;

					m_Pen.Color = lightColor;

					for (int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, left, top, right, top);
						top  += 2;
					}
                
					left	= gripperRect.Left;
					top		= gripperRect.Top + 1;
					right	= gripperRect.Right;		

					m_Pen.Color = darkColor;

					for (int i = 0; i < 4; i++)
					{
						g.DrawLine(m_Pen, left, top, right, top);
						top  += 2;
					}
					break;
			}
		}
		#endregion
	}
}
