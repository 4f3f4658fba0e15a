/*
 * Paints a command bar and its child commands with GDI+. It picks one of three looks from the
 * palette: Windows theme drawing, the classic WindowsDefault look, or gradient fills from the
 * color table. DrawParentBackground fills the bar and its optional caption, and DrawCommand then
 * layers one command's separator, background, border, image, text and drop-down arrow. The pen,
 * brush and string format are shared and recolored at each step, so every routine sets the color
 * it needs before drawing. The text, image and arrow rectangles come from virtual getters that
 * return an empty rectangle at this level.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{	
	/// <summary>
	/// Renderer of toolbar alike visual objects(for example a toolbar, panel or context menu). NCommandRenderer is derived from NControlRenderer.
	/// NCommandRenderer handles rendering of a parent(NCommandParent) and its child commands(NCommand).
	/// </summary>
	public class NCommandRenderer : NControlRenderer
	{	
		#region Constructors
		/// <summary>
		/// The parent is kept typed as NCommandParent so layout, caption and command-index fields
		/// can be read without casts; the base renderer receives the same object.
		/// </summary>
		public NCommandRenderer(NCommandParent parent) : base( parent )
		{
			m_Parent = parent;
		}
		#endregion

		#region Renderer Interface
		/// <summary>
		/// Returns at once once Dispose has cleared m_Parent. The caption is painted after the
		/// background so it sits on top of the fill.
		/// </summary>
		protected internal override void DrawParentBackground(Graphics g)
		{
			if(m_Parent == null)
				return;

			if(m_Palette.IsXPThemeEnabled)
				DrawXPParentBackground(g);
			else
				DrawStandardParentBackground(g);
			
			if(m_Parent.m_ShowCaption)
				DrawCaption(g);
		}
		/// <summary>
		/// Only the bottom and right one-pixel edges are drawn, in the control dark color. For a
		/// 100x30 client area the bottom line runs at y=29 and the right line at x=99. The shared
		/// pen's previous color is put back afterwards.
		/// </summary>
		protected internal override void DrawParentBorder(Graphics g)
		{
			Color oldColor = m_Pen.Color;
			m_Pen.Color = m_Palette.m_ColorTable.m_Control.Dark;	
			Rectangle controlBounds = m_Parent.ClientRectangle;
			g.DrawLine(m_Pen, controlBounds.Left, controlBounds.Bottom - 1, controlBounds.Right, controlBounds.Bottom - 1);
			g.DrawLine(m_Pen, controlBounds.Right - 1, controlBounds.Top, controlBounds.Right - 1, controlBounds.Bottom - 1);
			m_Pen.Color = oldColor;
		}
		#endregion
		
		#region Operation Interface
		/// <summary>
		/// Layers are painted in a fixed order so that later parts cover earlier ones: separator,
		/// then background, then border, then image, then text, then arrow. Reordering would hide
		/// the image or text under the fill.
		/// </summary>
		public virtual void DrawCommand(NCommand comm,  Graphics g)
		{
			if(m_Parent == null)
				return;

			UpdateTextBrush(comm);

			// This records whether any command of the parent is hovered, not whether this command
			// is.
			m_IsHovered = m_Parent.m_CommandIndex[CommandState.Hovered] != null;
			
			// Designer mode takes its own path and skips the rest of the normal drawing.
			if(comm.m_Designing)
			{
				DrawDesigning(comm, g);
				return;
			}

			if(comm.m_Properties.m_Separator)
				DrawSeparator(comm, g);			

			// A disabled command still gets its background and border when it is checked. One that
			// is both disabled and unchecked paints only its image and text.
			bool drawBgrd = comm.m_Enabled || comm.m_Checked;

			// background
			if(drawBgrd)
			{
				DrawCommandBackground(comm, g);
				DrawCommandBorder(comm, g);
			}

			// image
			if(comm.m_State.m_Style != CommandStyle.Text)
				DrawImage(comm, g);

			// text
			if(comm.m_State.m_Style != CommandStyle.Image)
				DrawText(comm, g);

			// arrow
			if(comm.HasDropDownStyle())
				DrawArrow(comm, g);
		}
		/// <summary>
		/// Unlike DrawCommand, this fills the background only for enabled commands and draws no
		/// border. It then outlines the command with a 2-pixel frame.
		/// </summary>
		protected internal virtual void DrawDesigning(NCommand comm, Graphics g)
		{
			if(comm.m_Properties.m_Separator)
				DrawSeparator(comm, g);
			if(comm.m_Enabled)
				DrawCommandBackground(comm, g);
			if(comm.m_State.m_Style != CommandStyle.Text)
				DrawImage(comm, g);
			if(comm.m_State.m_Style != CommandStyle.Image)
				DrawText(comm, g);
			if(comm.HasDropDownStyle())
				DrawArrow(comm, g);

			// designing
			Pen p = new Pen(SystemColors.ControlText, 2);
			Rectangle designingRect = comm.m_State.m_Bounds;
			// Insetting by one pixel keeps the 2-pixel stroke, which is centered on the rectangle
			// edge, mostly within the command bounds.
			designingRect.Inflate(-1, -1);
			g.DrawRectangle(p, designingRect);
		}
		/// <summary>
		/// Returns early when the command has no image. Otherwise it draws either a plain image or
		/// a shadowed pair, placed in the rectangle from GetImageRect.
		/// </summary>
		public virtual void DrawImage(NCommand comm, Graphics g)
		{
			if(m_Parent == null)
				return;

			Image img = comm.GetImage();
			
			if(img == null)
				return;
			
			Rectangle imgRect = GetImageRect(comm);

			bool isPressColorScheme = m_Palette.m_ColorScheme == ColorScheme.WindowsDefault || m_Palette.m_Style3D == Style3D.Light3D;

			// In the WindowsDefault scheme or the Light3D style, a pushed image moves one pixel
			// right and down to look pressed in.
			if(isPressColorScheme)
			{
				if(comm.m_State.m_State == CommandState.Pushed)
					imgRect.Offset(1, 1);
			}
			
			// The disabled look is applied only in the Default state and never while designing.
			bool drawDisabled = comm.m_State.m_State == CommandState.Default && comm.m_Properties.m_Disabled;
			
			if(comm.m_Designing)
				drawDisabled = false;

			// A shadow shows only for commands with the shadow property that are hovered or
			// dropped down. A second, separate flag passed to the image drawer comes from the
			// enabled state.
			bool drawShadow = comm.m_Properties.m_Shadow && 
				(comm.m_State.m_State == CommandState.Hovered || comm.m_State.m_State == CommandState.DroppedDown);

			if(!drawShadow)
			{
				NUIRenderer.DrawImage(g, img, imgRect, !comm.m_Enabled, drawDisabled);
				return;
			}

			// with shadow
			imgRect.Offset(1, 1);
			NUIRenderer.DrawImage(g, img, imgRect, true, false);
			imgRect.Offset(-2, -2);
			NUIRenderer.DrawImage(g, img, imgRect, false, false);
		}
		public virtual void DrawText(NCommand comm, Graphics g)
		{
			if(m_Parent == null)
				return;

			// The string format is refreshed first so its vertical flag matches the current layout
			// before the flag is tested below.
			UpdateStringFormat();
			UpdateTextBrush(comm);

			Rectangle textRect = GetTextRect(comm);

			bool isPressColorScheme = m_Palette.m_ColorScheme == ColorScheme.WindowsDefault || m_Palette.m_Style3D == Style3D.Light3D;

			if(isPressColorScheme)
			{
				if(comm.m_State.m_State == CommandState.Pushed)
					textRect.Offset(1, 1);
			}

			if((m_StringFormat.FormatFlags & StringFormatFlags.DirectionVertical) != 0)
			{
				// Vertical text is drawn turned by a quarter, as libgdiplus ignores the flag.
				GraphicsState state = g.Save();
				// Moving the origin to the top-right corner and rotating 90° clockwise makes the
				// drawing box's width run down the text rectangle. A textRect of (5,10,16,60)
				// becomes a 60x16 box with its origin at (21,10).
				g.TranslateTransform(textRect.Right, textRect.Top);
				g.RotateTransform(90);
				// The vertical flag is cleared only for this call, so the rotation is not applied
				// a second time. It is set again so later calls still see vertical layout.
				m_StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;
				g.DrawString(comm.m_Properties.m_sText, m_Parent.Font, m_Brush, new Rectangle(0, 0, textRect.Height, textRect.Width), m_StringFormat);
				m_StringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
				g.Restore(state);
				return;
			}
			g.DrawString(comm.m_Properties.m_sText, m_Parent.Font, m_Brush, textRect, m_StringFormat);
		}
		/// <summary>
		/// The WindowsDefault scheme is handed to the theme-based routine. Other schemes choose a
		/// fill by state. An unchecked command in the Default state paints nothing, leaving the bar
		/// background visible.
		/// </summary>
		public virtual void DrawCommandBackground(NCommand comm, Graphics g)
		{
			if(m_Palette.m_ColorScheme == ColorScheme.WindowsDefault)
			{
				DrawCommandBackgroundWinDef(comm, g);
				return;
			}

			Rectangle commRect =  comm.m_State.m_Bounds;
			LinearGradientMode drawMode = LinearGradientMode.Vertical;

			switch(comm.m_State.m_State)
			{
					// default state
				case CommandState.Default:
					if(comm.m_Checked)
						FillCheck(g, commRect, drawMode);
					break;
					// hover state
				case CommandState.Hovered:
					if(comm.m_Checked)
						FillPush(g, commRect, drawMode);
					else
						FillHover(g, commRect, drawMode);
					break;
					// press state
				case CommandState.Pushed:
					FillPush(g, commRect, drawMode);

					if(comm.HasDropDownStyle())
					{
						// For a pushed drop-down command, the whole bounds get the push fill
						// first. The arrow area from GetArrowRect is then refilled with the hover
						// fill.
						commRect = GetArrowRect(comm);
						FillHover(g, commRect, drawMode);
					}
					break;
					// drop down state
				case CommandState.DroppedDown:
					FillDefault(g, commRect, drawMode);
					break;
			}
		}
		/// <summary>
		/// Without hot tracking, only a dropped-down command is filled; classic 3D borders from
		/// DrawCommandBorder give the other states their look. With hot tracking, the command state
		/// is turned into the numbers passed to the TOOLBAR theme drawer.
		/// </summary>
		protected internal virtual void DrawCommandBackgroundWinDef(NCommand comm, Graphics g)
		{
			Rectangle commRect =  comm.m_State.m_Bounds;
			LinearGradientMode drawMode = LinearGradientMode.Vertical;
			
			if(!m_Palette.MSDrawToolbarHotTracking)
			{
                if (comm.m_State.m_State == CommandState.DroppedDown)
					FillDefault(g, commRect, drawMode);

				return;
			}

			// default drawing
			int state = 1;
			int stateID = 0;

			switch(comm.m_State.m_State)
			{
				// default state
				case CommandState.Default:
					if(comm.m_Checked)
						stateID = 5;
					break;
					// hover state
				case CommandState.Hovered:
					if(comm.m_Checked)
						stateID = 6;
					else
						stateID = 2;
					break;
					// drop down state
				case CommandState.DroppedDown:
					// The dropped-down state changes the first theme argument rather than the
					// state ID, which stays 0.
					state = -1;
					break;
					// press state
				case CommandState.Pushed:
					stateID = 3;
					break;
			}

			NUIRenderer.DrawThemeBackground(m_Parent.Handle, "TOOLBAR", g, state, stateID, commRect);
		}
		/// <summary>
		/// Commands marked m_NoLayout get no separator. The separator is a dark line with a light
		/// line one pixel after it, placed 4 and 3 pixels before the command's leading edge. The
		/// pen color is left changed afterwards.
		/// </summary>
		public virtual void DrawSeparator(NCommand comm, Graphics g)
		{
			if(comm.m_State.m_NoLayout)
				return;

			Rectangle commRect = comm.m_State.m_Bounds;
			Rectangle clientRect = m_Parent.ClientRectangle;

			Color lightColor = m_Palette.m_ColorTable.m_Control.LightLight;
			Color darkColor = m_Palette.m_ColorTable.m_Control.Dark;

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					m_Pen.Color = darkColor;
					// In a single row, the line spans from y=4 to the client height minus 6. A
					// command at left 50 in a 30-pixel bar gets a dark line at x=46 and a light
					// line at x=47, both from y=4 to y=24.
					g.DrawLine(m_Pen, commRect.Left - 4, 4, commRect.Left - 4, clientRect.Height - 6); 
					m_Pen.Color = lightColor;
					g.DrawLine(m_Pen, commRect.Left - 3, 4, commRect.Left - 3, clientRect.Height - 6); 
					break;
				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalMaxWidth:
					m_Pen.Color = darkColor;
					g.DrawLine(m_Pen, 4, commRect.Top - 4, clientRect.Width - 6, commRect.Top - 4); 
					m_Pen.Color = lightColor;
					g.DrawLine(m_Pen, 4, commRect.Top - 3, clientRect.Width - 6, commRect.Top - 3); 
					break;
				case CommandLayout.HorizontalWrapping :
				{
					// In wrapping layouts the line spans only the row or column that holds the
					// command. A command with no layout position is skipped.
					NCommandLayoutPosition pos = m_Parent.m_Layout.GetCommandLayoutPosition(comm);
					
					if(pos == null)
						return;
					
					Rectangle posRect = new Rectangle(pos.m_Location, pos.m_Size);

					m_Pen.Color = darkColor;
					g.DrawLine(m_Pen, commRect.Left - 4, posRect.Top + 4, commRect.Left - 4, posRect.Bottom - 4); 
					m_Pen.Color = lightColor;
					g.DrawLine(m_Pen, commRect.Left - 3, posRect.Top + 4, commRect.Left - 3, posRect.Bottom - 4); 
					break;
				}
				case CommandLayout.VerticalWrapping:
				{
					NCommandLayoutPosition pos = m_Parent.m_Layout.GetCommandLayoutPosition(comm);
					
					if(pos == null)
						return;
					
					Rectangle posRect = new Rectangle(pos.m_Location, pos.m_Size);

					m_Pen.Color = darkColor;
					g.DrawLine(m_Pen, posRect.Left + 3, commRect.Top - 4, posRect.Right - 4, commRect.Top - 4); 
					m_Pen.Color = lightColor;
					g.DrawLine(m_Pen, posRect.Left + 3, commRect.Top - 3, posRect.Right - 4, commRect.Top - 3); 
					break;
				}
			}		
		}
		/// <summary>
		/// The pen starts with the border color, and each branch decides whether a border is drawn
		/// and in which color.
		/// </summary>
		public virtual void DrawCommandBorder(NCommand comm, Graphics g)
		{			
			Rectangle commRect = comm.m_State.m_Bounds;
			
			// set default pen color
			bool drawBorder = false;
			m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
						
			// classic drawing
			if(m_Palette.m_ColorScheme == ColorScheme.WindowsDefault)
			{
				// With classic hot tracking on, only the dropped-down state gets a border here;
				// the theme drawing covers the other states.
				if(m_Palette.MSDrawToolbarHotTracking)
				{
					drawBorder = comm.m_State.m_State == CommandState.DroppedDown;
				}
				else
				{
					// With classic drawing and no hot tracking, three states draw a ControlPaint
					// 3D border and return at once. Only the dropped-down state falls through to
					// the shared border code.
					switch(comm.m_State.m_State)
					{
						case CommandState.Default:
						{
							if(comm.m_Checked)
								ControlPaint.DrawBorder3D(g, commRect, Border3DStyle.SunkenOuter);
							return;
						}
						case CommandState.Hovered:
						{					
							if(comm.m_Checked)
								ControlPaint.DrawBorder3D(g, commRect, Border3DStyle.SunkenOuter);
							else
								ControlPaint.DrawBorder3D(g, commRect, Border3DStyle.RaisedInner);
							return;
						}
						case CommandState.Pushed:
						{
							ControlPaint.DrawBorder3D(g, commRect, Border3DStyle.SunkenOuter);
							return;
						}
						case CommandState.DroppedDown:
						{
							drawBorder = true;
							break;
						}
					}					
				}
			}
			else
			{
				switch(comm.m_State.m_State)
				{
					case CommandState.Default:
					{
						m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;

						if(comm.m_Checked)
							drawBorder = true;
						break;
					}
					case CommandState.Pushed:
					case CommandState.Hovered:
					{
						drawBorder = true;
						m_Pen.Color = m_Palette.m_ColorTable.m_HoverBorder.Color;
						break;
					}
					case CommandState.DroppedDown:
					{
						drawBorder = true;
						m_Pen.Color = m_Palette.m_ColorTable.m_Border.Color;
						break;
					}
				}
			}

			if(drawBorder)
			{
				// reduce bounds
				commRect.Width -= 1;
				commRect.Height -= 1;
			
				NUIRenderer.DrawBorder3D(g, commRect, GetBorderStyle(comm),
					m_Palette.m_ColorTable.m_BackgroundStart.Color, m_Pen.Color);
			}
		}
		/// <summary>
		/// This is empty at this level, so drop-down commands get no arrow unless a derived
		/// renderer overrides it.
		/// </summary>
		public virtual void DrawArrow(NCommand comm, Graphics g)
		{			
		}			
		/// <summary>
		/// Fills a caption strip that is the full width of the parent and m_CaptionMargin+1 pixels
		/// tall. The text width is reduced by the margin, and by twice the margin when a caption
		/// command exists. For width 200 and margin 16 with such a command, the text gets 167
		/// pixels.
		/// </summary>
		protected internal virtual void DrawCaption(Graphics g)
		{
			NCommand closeCommand = m_Parent.m_CommandIndex[CommandMeaning.Caption];
			int borderMargin = m_Parent.m_CaptionMargin;
			if(closeCommand != null)
				borderMargin *= 2;

			Rectangle captBounds = new Rectangle(0  ,0, m_Parent.Width, m_Parent.m_CaptionMargin + 1);

			m_Brush.Color = m_Palette.m_ColorTable.m_CaptionBackground.Color;
			g.FillRectangle(m_Brush, captBounds);
			
			SmoothingMode oldSm = g.SmoothingMode;
			g.SmoothingMode = SmoothingMode.AntiAlias;
			// The string alignment and smoothing mode are shared settings. They are saved here and
			// restored at the end so later drawing is not affected.
			StringAlignment strAlignmnet = m_StringFormat.Alignment;
			m_StringFormat.Alignment = StringAlignment.Near;
			
			captBounds.Width = m_Parent.Width - borderMargin - 1;
			m_Brush.Color = m_Palette.m_ColorTable.m_CaptionText.Color;
			
			// Bold Tahoma at the parent font's size is tried first. If creating the font or
			// drawing with it throws, the caption is drawn again in the parent's own font.
			try
			{
				Font capFont = new Font( "Tahoma", m_Parent.Font.SizeInPoints, FontStyle.Bold);
				g.DrawString(m_Parent.Text, capFont, m_Brush, captBounds, m_StringFormat);
				capFont.Dispose();
			}
			catch
			{
				g.DrawString(m_Parent.Text, m_Parent.Font, m_Brush, captBounds, m_StringFormat);
			}

			m_StringFormat.Alignment = strAlignmnet;
			g.SmoothingMode = oldSm;
		}	
		/// <summary>
		/// Draws two passes of 2x2 dots spaced 4 pixels apart: light dots first, then dark dots one
		/// pixel up and to the left, which gives an embossed look. Horizontal layouts make a column
		/// of dots and vertical layouts a row.
		/// </summary>
		protected internal virtual void DrawGripper(Graphics g, Rectangle r)
		{
			Color c1 = m_Palette.m_ColorTable.m_BackgroundStart.Color;
			Color c2 = NColorHelper.InterpolateColors(c1, Color.White, 0.9f);
			Color	c3 = NColorHelper.Dark(c1);
			Rectangle gripperRect;

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
				case CommandLayout.HorizontalWrapping:
				{
					gripperRect = new Rectangle(r.Left + 4, r.Top + 6, 2, 2);

					m_Brush.Color = c2;

					// With r at the origin and a parent 30 pixels tall, the light dots fall at
					// y=6,10,14,18,22, stopping once y would reach 25. The dark pass places dots
					// at y=5,9,13,17,21.
					while(gripperRect.Y < m_Parent.Height - 5)
					{
						g.FillRectangle(m_Brush, gripperRect);
						gripperRect.Offset(0, 4);
					}

					gripperRect = new Rectangle(r.Left + 3, r.Top + 5, 2, 2);
					m_Brush.Color = c3;

					while(gripperRect.Y < m_Parent.Height - 6)
					{
						g.FillRectangle(m_Brush, gripperRect);
						gripperRect.Offset(0, 4);
					}

					break;
				}
				case CommandLayout.VerticalMaxWidth:
				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalWrapping:
				{				
					gripperRect = new Rectangle(r.Left + 5, r.Top + 5, 2, 2);

					m_Brush.Color = c2;

					while(gripperRect.X < m_Parent.Width - 5)
					{
						g.FillRectangle(m_Brush, gripperRect);
						gripperRect.Offset(4, 0);
					}

					gripperRect = new Rectangle(r.Left + 4, r.Top + 4, 2, 2);
					m_Brush.Color = c3;

					while(gripperRect.X < m_Parent.Width - 5)
					{
						g.FillRectangle(m_Brush, gripperRect);
						gripperRect.Offset(4, 0);
					}

					break;
				}
			}
		}
		#endregion

		#region Utilities
		protected internal virtual Rectangle GetTextRect(NCommand comm)
		{			
			return Rectangle.Empty;
		}
		/// <summary>
		/// The gripper strip is m_GripperSize thick along the leading edge and spans the bar's full
		/// height or width. Any layout not listed gets an empty rectangle.
		/// </summary>
		protected internal virtual Rectangle GetGripperRect()
		{
			Rectangle gripperRect = Rectangle.Empty;

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
				case CommandLayout.HorizontalWrapping:
					gripperRect = new Rectangle(0, 0, m_Parent.m_GripperSize, m_Parent.Height);
					break;
				case CommandLayout.VerticalMaxWidth:
				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalWrapping:
					gripperRect = new Rectangle(0, 0, m_Parent.Width, m_Parent.m_GripperSize);
					break;
			}
			return gripperRect;
		}
		protected internal virtual Rectangle GetImageRect(NCommand comm)
		{
			return Rectangle.Empty;
		}			
		protected internal virtual Rectangle GetArrowRect(NCommand comm)
		{
			return Rectangle.Empty;
		}
		/// <summary>
		/// Disabled commands get the system gray text color. Hovered or pushed commands use the
		/// hover text color only when a color scheme is active. Any other state leaves the brush
		/// unchanged.
		/// </summary>
		protected internal virtual void UpdateTextBrush(NCommand comm)
		{						
			if(!comm.m_Enabled)
				m_Brush.Color = SystemColors.GrayText;
			else
			{
				bool colorSchemeEnabled = m_Palette.m_ColorScheme != ColorScheme.WindowsDefault;

				switch(comm.m_State.m_State)
				{
					case CommandState.Default:
					case CommandState.DroppedDown:
					{
						m_Brush.Color = m_Palette.m_ColorTable.m_Text.Color;
						break;
					}
					case CommandState.Hovered:
					case CommandState.Pushed:
					{
						m_Brush.Color = colorSchemeEnabled ? m_Palette.m_ColorTable.m_HoverText.Color : m_Palette.m_ColorTable.m_Text.Color;
						break;
					}
				}
			}			
		}
		/// <summary>
		/// VerticalSingleColumn and VerticalWrapping switch to vertical text with near alignment,
		/// while VerticalMaxWidth keeps horizontal text. The horizontal cases only clear the flag
		/// and keep whatever alignment is already set.
		/// </summary>
		protected internal virtual void UpdateStringFormat()
		{
			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
				case CommandLayout.HorizontalWrapping:
				case CommandLayout.VerticalMaxWidth:
					m_StringFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;
					break;
				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalWrapping:
					m_StringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
					m_StringFormat.Alignment = StringAlignment.Near;
					break;
			}			
		}
		/// <summary>
		/// Vertical-column layouts run the gradient across the bar rather than down it. The top
		/// starts below the caption when a caption is shown.
		/// </summary>
		protected virtual void DrawStandardParentBackground(Graphics g)
		{
			LinearGradientMode grMode = LinearGradientMode.Vertical;
			
			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.VerticalSingleColumn:
				case CommandLayout.VerticalWrapping:
					grMode = LinearGradientMode.Horizontal;
					break;
			}
			
			int captionHeight = 0;
			if(m_Parent.m_ShowCaption)
				captionHeight = m_Parent.m_CaptionMargin;

			Rectangle r = new Rectangle( 0, captionHeight, m_Parent.Width, m_Parent.Height);

			// A zero-size rectangle returns early, because LinearGradientBrush throws on an empty
			// rectangle.
			if(r.Width == 0 || r.Height == 0)
				return;
			
			// The classic look without hot tracking uses a flat blend of two system colors instead
			// of a gradient.
			if(m_Palette.m_ColorScheme == ColorScheme.WindowsDefault && !m_Palette.MSDrawToolbarHotTracking)
			{
                m_Brush.Color = NColorHelper.CalculateColor(SystemColors.Control, SystemColors.ControlLightLight, 190);
				g.FillRectangle(m_Brush, r);
				return;
			}
			
			LinearGradientBrush brush;

			Color c1 = m_Palette.m_ColorTable.m_BackgroundStart.Color;
			Color c2 = m_Palette.m_ColorTable.m_BackgroundEnd.Color;
			// The gradient uses the shared m_Blend. The brush is created for each paint and
			// disposed after the fill.
			brush = new LinearGradientBrush( r, c1, c2, grMode);
			brush.Blend = m_Blend;
			g.FillRectangle(brush, r);
			
			brush.Dispose();
		}
		protected virtual void DrawXPParentBackground(Graphics g)
		{	
			Rectangle barBounds = m_Parent.ClientRectangle;
			// Inside an NToolbarDock, the dock's themed background is painted through. Otherwise
			// the REBAR theme part is drawn directly.
			bool isChild = m_Parent.Parent is NToolbarDock;

			if(isChild)
			{
				NUIRenderer.DrawThemeParentBackground(m_Parent.Handle, g, barBounds); 
				return;
			}

			NUIRenderer.DrawThemeBackground(IntPtr.Zero, "REBAR", g, 6, 1, barBounds);
		}
		#endregion

		#region Members


		/// <summary>
		/// Not serialized and cleared by Dispose, which is why the drawing entry points check it
		/// for null.
		/// </summary>
		[NonSerialized]
		internal NCommandParent	m_Parent;

		/// <summary>
		/// Written by DrawCommand on every call.
		/// </summary>
		internal bool				m_IsHovered;

		#endregion


		#region Dispose
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				m_Parent = null;
			}
			base.Dispose (disposing);
		}
		#endregion

		#region Internal Members

		/// <summary>
		/// Flat style always gives a flat border. Light3D maps the command state to a sunken or
		/// raised style. Every other style, and an unchecked command in the Default state, gets no
		/// border style.
		/// </summary>
		internal BorderStyle3D GetBorderStyle(NCommand comm)
		{
			switch(m_Palette.m_Style3D)
			{
				case Style3D.Flat:
					return BorderStyle3D.Flat;
				case Style3D.Light3D:
					
					switch(comm.m_State.m_State)
					{
						case CommandState.Default:
						{
							if(comm.m_Checked)
								return BorderStyle3D.SunkenOuter;
							break;
						}
						case CommandState.Hovered:
						{
							return BorderStyle3D.RaisedInner;
						}
						case CommandState.Pushed:
						{
							return BorderStyle3D.SunkenOuter;
						}
						case CommandState.DroppedDown:
						{
							return BorderStyle3D.RaisedInner;
						}
					}
					break;
			}

			return BorderStyle3D.None;
		}

		/// <summary>
		/// Buttons take the button path. Other icon commands are clipped to their own path and
		/// filled by state; a pushed state gets no fill here. The graphics state is restored before
		/// the arrow is drawn, so the arrow is not clipped.
		/// </summary>
		internal void DrawIconCommand(System.Drawing.Graphics g, NIconCommand comm)
		{
			if(comm.IsButton())
			{
				DrawIconCommandButton(g, comm);
				return;
			}

			Rectangle bounds = comm.m_State.m_Bounds;

			if(bounds.Width == 0 || bounds.Height == 0)
				return;

			GraphicsState gs = g.Save();
			
			g.SetClip(comm.m_Path);

			LinearGradientMode drawMode = this.MenuStripLinearGradientMode; 

			switch(comm.m_State.m_State)
			{
				case CommandState.Default:
				{
					LinearGradientBrush brush = new LinearGradientBrush(bounds, m_Palette.m_ColorTable.m_BackgroundEnd.Color, m_Palette.m_ColorTable.m_Control.Dark, drawMode);
					g.FillRectangle(brush, bounds);
					brush.Dispose();
					break;
				}
				case CommandState.Hovered:
					FillHover(g, bounds, drawMode);
					break;
				case CommandState.DroppedDown:
					FillPush(g, bounds, drawMode);
					break;
			}

			g.Restore(gs);

			DrawIconCommandArrow(g,  comm);
		}

		/// <summary>
		/// Sets the brush color by state before drawing the arrow, because the button arrow path
		/// does not recolor it. A pushed state keeps whatever color the brush already had.
		/// </summary>
		internal void DrawIconCommandButton(System.Drawing.Graphics g, NIconCommand comm)
		{
			DrawCommandBackground(comm, g);
			DrawCommandBorder(comm, g);

			switch(comm.m_State.m_State)
			{
				case CommandState.Default:
					m_Brush.Color = m_Palette.m_ColorTable.m_CaptionText.Color;
					break;
				case CommandState.Hovered:
				case CommandState.DroppedDown:
					m_Brush.Color = m_Palette.m_ColorTable.m_Text.Color;
					break;
			}

			DrawIconCommandArrow(g, comm);
		}
		
		/// <summary>
		/// Builds the arrow box by insetting the bounds by 3 pixels and forcing an even size, so
		/// the arrow halves exactly. Bounds of 15x15 at the origin give an inset box (3,3,9,9),
		/// size 8, and a box of width 8 and height 4 at (4,5).
		/// </summary>
		internal void DrawIconCommandArrow(Graphics g, NIconCommand comm)
		{
			Rectangle r = comm.m_State.m_Bounds;
			Rectangle pointBounds = r;
			bool horizontal = comm.IsButton();

			pointBounds.Inflate(-3, -3);
			
			int arrowSize;

			if(horizontal)
			{
				arrowSize = pointBounds.Width;

				if(arrowSize % 2 != 0)
					arrowSize--;
					
				pointBounds.Width = arrowSize;
				pointBounds.Height = arrowSize / 2;
				pointBounds.Y += arrowSize / 3;
				pointBounds.X += 1;

				DrawArrow(g, pointBounds, Direction.Bottom);
				return;
			}

			// Non-button arrows point right for vertical commands and down otherwise. Each is
			// drawn as a white copy offset by one pixel with a black copy over it, followed by a
			// white and a black bar line beside it.
			bool isVertical = comm.IsVertical();
			Direction dir  = isVertical ? Direction.Right : Direction.Bottom;

			if(isVertical)
			{
				arrowSize = pointBounds.Height;

				if(arrowSize % 2 != 0)
					arrowSize--;

				pointBounds.Height = arrowSize;
				pointBounds.Width = arrowSize / 2;
				// X is computed from r.Width alone, which puts the arrow 4 pixels plus its own
				// width left of x = r.Width.
				pointBounds.X = r.Width - pointBounds.Width - 4;
			}
			else
			{
				arrowSize = pointBounds.Width;

				if(arrowSize % 2 != 0)
					arrowSize--;

				pointBounds.Width = arrowSize;
				pointBounds.Height = arrowSize / 2;
				pointBounds.Y = r.Height - pointBounds.Height - 4;
				pointBounds.X += 1;
			}

			pointBounds.Offset(1, 1);
			m_Brush.Color = Color.White; 
			DrawArrow(g, pointBounds, dir);

			pointBounds.Offset(-1, -1);
			m_Brush.Color = Color.Black; 
			DrawArrow(g, pointBounds, dir);

			m_Pen.Color = Color.White;

			if(isVertical)
			{
				g.DrawLine(m_Pen, pointBounds.Left - 2, pointBounds.Top + 1, 
					pointBounds.Left - 2, pointBounds.Bottom);
			}
			else
			{
				g.DrawLine(m_Pen, pointBounds.Left, pointBounds.Top - 2, 
					pointBounds.Right - 1, pointBounds.Top - 2);
			}

			m_Pen.Color = Color.Black;

			if(isVertical)
			{
				g.DrawLine(m_Pen, pointBounds.Left - 3, pointBounds.Top + 1, 
					pointBounds.Left - 3, pointBounds.Bottom);
			}
			else
			{
				g.DrawLine(m_Pen, pointBounds.Left, pointBounds.Top - 3, 
					pointBounds.Right - 1, pointBounds.Top - 3);
			}

			// The column-button mode adds two small arrows, one at each end of the command, drawn
			// with the same white-then-black offset.
			if(!comm.m_UseColumnButton)
				return;

			if(isVertical)
			{
				dir = Direction.Bottom;

				pointBounds = new Rectangle(r.Left + 4, r.Top + 4, 4, 2);
				pointBounds.Offset(1, 1);
			
				m_Brush.Color = Color.White; 
				DrawArrow(g, pointBounds, dir);

				pointBounds.Offset(-1, -1);
				m_Brush.Color = Color.Black; 
				DrawArrow(g, pointBounds, dir);

				pointBounds = new Rectangle(r.Left + 4, r.Bottom - 5, 4, 2);
				pointBounds.Offset(1, 1);
			
				m_Brush.Color = Color.White; 
				DrawArrow(g, pointBounds, dir);

				pointBounds.Offset(-1, -1);
				m_Brush.Color = Color.Black; 
				DrawArrow(g, pointBounds, dir);
			}
			else
			{
				dir = Direction.Right;

				pointBounds = new Rectangle(r.Left + 3, r.Top + 4, 2, 4);
				pointBounds.Offset(1, 1);
			
				m_Brush.Color = Color.White; 
				DrawArrow(g, pointBounds, dir);

				pointBounds.Offset(-1, -1);
				m_Brush.Color = Color.Black; 
				DrawArrow(g, pointBounds, dir);

				pointBounds = new Rectangle(r.Right - 5, r.Top + 4, 2, 4);
				pointBounds.Offset(1, 1);
			
				m_Brush.Color = Color.White; 
				DrawArrow(g, pointBounds, dir);

				pointBounds.Offset(-1, -1);
				m_Brush.Color = Color.Black; 
				DrawArrow(g, pointBounds, dir);
			}
		}


		/// <summary>
		/// Horizontal layouts and VerticalMaxWidth get a vertical gradient, and all other layouts a
		/// horizontal one. A parent already cleared by Dispose also gives horizontal.
		/// </summary>
		internal LinearGradientMode MenuStripLinearGradientMode
		{
			get
			{
				if(m_Parent == null)
					return LinearGradientMode.Horizontal;
			
				switch(m_Parent.m_CommandLayout)
				{
					case CommandLayout.HorizontalSingleRow:
					case CommandLayout.HorizontalWrapping:
					case CommandLayout.VerticalMaxWidth:
						return LinearGradientMode.Vertical;
					default:
						return LinearGradientMode.Horizontal;
				}
			}
		}
		#endregion
	}

	/// <summary>
	/// Draws exactly like NCommandRenderer except that the parent's border edges are never drawn.
	/// </summary>
	internal class NDesigningCommandRenderer : NCommandRenderer
	{
		internal NDesigningCommandRenderer(NCommandParent parent) : base(parent)
		{
		}

		protected internal override void DrawParentBorder(Graphics g)
		{
		}
	}	
}
