/*
 * Draws a button filled with a chosen color and lets the user change that color. In drop-down mode
 * it opens an NColorMenu just below the button, loaded with the current color and the button's
 * palette. The menu's ColorChanged handler writes back through the Color property, which repaints
 * the button and raises ColorChanged. The menu's Closed handler clears the dropped-down flag. In
 * modal mode it opens an NColorDialog instead, and the color changes only when the dialog returns
 * OK. CellSize reads and writes the NColorPane hosted by the menu's first command.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[DesignerAttribute(typeof(NControlDesigner))]
	[ToolboxBitmap(typeof(NColorButton), "Resources.ToolboxBitmaps.NColorButton.bmp")]
	[LicenseProvider(typeof(NLicenseProvider))]
	public class NColorButton : NOptionButton
	{
		#region Constructor
		public NColorButton()
		{
			//set defaults particular
			m_Color				= Color.White;
			// With this false, NOptionButton.OnClick always calls ShowOptions, so a click anywhere
			// on the button opens the color menu, not only a click on the arrow.
			m_bArrowClickOptions= false;

			//init color menu
			m_Menu = new NColorMenu();
			// Any color picked in the menu reaches this button only through this handler, which
			// assigns Color and so repaints and raises ColorChanged.
			m_Menu.ColorChanged += new EventHandler(this.OnColorMenuColorChanged);
			// DropDown sets m_bDroppedDown, and only this handler clears it again, so a second
			// drop-down stays blocked until the menu closes.
			m_Menu.Closed += new EventHandler(this.OnMenuClosed);

			//ignore any mouse messages sent to us, while the menu is displayed
			m_Menu.m_Messenger.m_WindowFilter.Add(this.Handle);

			//no focus when color dialog is closed
			m_Info.m_bNeedFocus = false;

			// Reading this.Handle on the line above forces the window handle to be created during
			// construction.
			m_Info.m_bShowBorderWhenInactive    = false;
		}
		#endregion

		#region Event Handlers
		private void OnColorMenuColorChanged(object sender, EventArgs e)
		{
			this.Color = m_Menu.Color;
		}
		private void OnMenuClosed(object sender, EventArgs e)
		{
			m_bDroppedDown  = false;
		}
		#endregion

		#region Private Members
		private static readonly object EventColorChanged = new object();

		/// <summary>
		/// White matches the constructor default, which is why ShouldSerializeColor skips the value
		/// when it is white.
		/// </summary>
		[NCloneableField] internal Color		m_Color;
		/// <summary>
		/// This is a separate menu from the base class's m_ContextMenu, and it is the one DropDown
		/// shows and Dispose releases.
		/// </summary>
		internal NColorMenu						m_Menu;
		#endregion

		#region Private Properties
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeColor()
		{
			// Follows the designer's ShouldSerialize naming pattern: the color is written only
			// when it differs from the constructor default of white.
			return this.Color != Color.White;
		}
		#endregion
		
		#region Internal Methods
		internal NColorPane GetColorPane()
		{
			// Expects the menu's first command to host an NColorPane; if Commands[0] is not an
			// NCommand, the `as` cast gives null and the next line throws.
			NCommand command = ((NColorMenu)m_Menu).Commands[0] as NCommand;

			return command.Control as NColorPane;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the color to be displayed
		/// </summary>
		[NRunTimeBrowsable(true)]
		[Category("Nevron.ColorButton")]
		[Description("Gets or sets the color displayed by the button.")]
		public Color Color
		{
			get{return m_Color;}
			set
			{
				m_Color = value;
				// Every assignment, even of the same color, repaints the button and raises
				// ColorChanged.
				this.OnColorChanged();
			}
		}
		/// <summary>
		/// Gets or sets the size of command decorator
		/// </summary>
		[Category("Nevron.ColorButton")]
		[Description("Gets or sets the size of a single cell.")]
		public Size CellSize
		{
			get{return this.GetColorPane().CellSize;}
			set
			{
				// Each side must be at least 4; for example, (3, 10) is rejected, while (4, 4) is
				// accepted.
				if (value.Width < 4 || value.Height < 4) 
	 				  throw new ArgumentException("Minimum command size is (4, 4)");
			
				this.GetColorPane().CellSize = value;
				// Re-lays out the menu's commands so the pane reflects the new cell size.
				m_Menu.UpdateCommands(true, false);
			}
		}
		/// <summary>
		/// Gets a value indicating whether the CellSize value should be serialized
		/// </summary>
		[NObfuscatorVisible(false)]
		private bool ShouldSerializeCellSize()
		{
			// The cell size is serialized only when it differs from (21, 21).
			return this.CellSize != new Size(21, 21);
		}
		#region Overloaded
		/// <summary>
		/// Gets the associated text
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text
		{
			get{return base.Text;}
			// The setter discards the value, so the button never shows caption text set by
			// callers.
			set{}
		}
		/// <summary>
		/// User the predefined command buttons instead
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new NCommandCollection Commands
		{
			get{throw new ArgumentException("You have no access to the predefined NColorButton Commands.");}
		}
		#endregion
		#endregion

		#region Methods
		#region Overloaded
		protected override void Dispose(bool disposing)
		{
			if (disposing && m_Menu != null) m_Menu.Dispose();

			// Only m_Menu is disposed here; the base Dispose still disposes m_ContextMenu if one
			// was created.
			base.Dispose(disposing);
		}
		/// <summary>
		/// Paints everything itself without calling base.OnPaint: the background, then the border,
		/// the color swatch and the arrow.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;

			if (!this.Enabled)
				  m_Renderer.DrawButtonDisabled(g, m_Info);
			else 
				  m_Renderer.DrawBackground(g, m_Info);

			//draw button border
			m_Renderer.DrawBorder(g, m_Info);

			//draw our rectangle of color
			this.DrawColorRect(g);

			if (m_bShowArrow) 
				  DrawArrow(e.Graphics);

			//draw inner focus rect
			if (!m_Info.m_bNeedFocus || !this.Focused) 
				  return;

			// The constructor sets m_bNeedFocus to false, so this focus rectangle is skipped
			// unless that flag is changed.
			m_Renderer.DrawFocusRect(g, m_Info, false);
		}
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// Enforces a minimum size; for example, a request for 10×10 becomes 26×20.
			width	= Math.Max(26, width);
			height	= Math.Max(20, height);
			
			base.SetBoundsCore(x, y, width, height, specified);
		}
		protected internal override void DropDown()
		{
			//we are already showing the dialog
			if (m_bDroppedDown)
				  return;
			
			//prevent us from loosing the mouse as we are modal
			this.Capture = false;

			// Converts the parent-relative Location to screen coordinates and drops one pixel
			// below the bottom edge. For example, Location (10, 40) in a parent whose client
			// origin is at screen (100, 200), with Height 24, gives (110, 265).
			Point location	= this.Parent.PointToScreen(this.Location);
			location.Y	   += this.Height + 1;

			((NColorMenu)m_Menu).Color = m_Color;
			// Copies the button's palette so the menu is drawn in the same style.
			m_Menu.m_Renderer.m_Palette.Copy(m_Renderer.m_Palette);

			// This override does not call CanDropDown or check any state after Show; OnMenuClosed
			// alone clears this flag.
			m_bDroppedDown = true;
			((NColorMenu)m_Menu).OwnerButton = this;
			m_Menu.Show(location);
		}
		protected internal override void ShowModal()
		{
			//create color dialog
			NColorDialog	dialog	= new NColorDialog(m_Color);
			// The dialog starts from the current color, and assigning Color below is what raises
			// ColorChanged.
			NUIManager.ApplyPalette(dialog, this.m_Renderer.m_Palette);

			if (dialog.ShowDialog() == DialogResult.OK)
				  this.Color		= dialog.Color;
		}
		#endregion
		#region Events
		public event EventHandler ColorChanged
		{
			add{this.Events.AddHandler(EventColorChanged, value);}
			remove{this.Events.RemoveHandler(EventColorChanged, value);}
		}
		#endregion
		#region Protected Virtuals
		protected internal virtual void OnColorChanged()
		{
			// Repaints before notifying, so handlers already see the new swatch on screen.
			this.Refresh();

			EventHandler handler = (EventHandler)(this.Events[EventColorChanged]);

			if (handler != null)
				  handler(this, EventArgs.Empty);
		}
		protected internal virtual void DrawColorRect(Graphics g)
		{
			// On flat or Light3D palettes, a pressed button nudges the swatch by (1, 1), the same
			// way DrawArrow shifts the arrow.
			bool bShiftColorRect	= m_Renderer.m_Palette.m_ButtonStylePalette == ButtonStylePalette.Flat ||
				m_Renderer.m_Palette.m_Style3D == Style3D.Light3D;

			bShiftColorRect			= bShiftColorRect && m_Info.m_State == InteractiveState.Pressed;

			Rectangle rect			= this.ClientRectangle;
			// Keeps the swatch clear of the arrow area. For example, with ClientRectangle 60×24,
			// the arrow shown and m_iArrowWidth 14, the width is 60−28 = 32, giving (5, 5, 32,
			// 14). Without the arrow the width is 60−11 = 49.
			int iArrowWidth			= (m_bShowArrow) ? m_iArrowWidth + 14 : 11;
			Rectangle avRect		= new Rectangle(5, 5, rect.Width - iArrowWidth, rect.Height - 10);

			if (bShiftColorRect) 
				  avRect.Offset(1, 1);

			m_Renderer.m_Brush.Color	= m_Color;

			//draw color rect
			g.FillRectangle(m_Renderer.m_Brush, avRect);

			//draw a thin black border around the color rect
			m_Renderer.m_Pen.Color	= Color.Black;
			// DrawRectangle covers width+1 by height+1 pixels, so shrinking by one keeps the black
			// outline on the filled area.
			avRect.Width			-= 1;
			avRect.Height			-= 1;

			g.DrawRectangle(m_Renderer.m_Pen, avRect);
		}
		#endregion
		#endregion
	}
}
