/*
 * Provides a base dockable container: a double-buffered user control whose painting, palette and
 * renderer all go through one NControlRenderer held in m_Renderer. A derived class supplies that
 * renderer by overriding CreateRendererCore, which the constructor calls once. The Palette,
 * PaletteInheritance and ApplyPalette members read and write the renderer's m_Palette rather than
 * a field of their own. Docking queries default to refusing controls, while dock and undock calls
 * report success.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[
	ToolboxItem(false)
	]
	public class NDockBase : UserControl, INControlDock, INRendererProvider, INPaletteProvider
	{
		/// <summary>
		/// Pixels added on each side of the screen bounds to build HotArea.
		/// </summary>
		internal int m_HotAreaInflate;

		internal bool m_bDisposed;

		[NonSerialized]
		internal NControlRenderer m_Renderer;

		public NDockBase()
		{
			SetStyle(ControlStyles.UserPaint, true);		
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
           
			// The renderer is created here, so every palette or paint member below depends on an
			// override returning one.
			m_Renderer = CreateRendererCore();
		}

		/// <summary>
		/// Screen rectangle of the control grown by m_HotAreaInflate on each side; for example,
		/// 100x30 bounds with an inflate of 5 give a 110x40 area centred on the same spot. Empty
		/// while there is no parent.
		/// </summary>
		public System.Drawing.Rectangle HotArea
		{
			get
			{
				if(Parent == null)
					return Rectangle.Empty;

				Rectangle screen = Parent.RectangleToScreen(Bounds);
				screen.Inflate(m_HotAreaInflate, m_HotAreaInflate);
			
				return screen;
			}
		}
		public int HotAreaInflate
		{
			get
			{
				return m_HotAreaInflate;
			}
		}

		public virtual bool CanAcceptControl(INDockingControl dockingControl)
		{
			return false;
		}
		public virtual bool PerformDock(INDockingControl control)
		{
			return true;
		}
		public virtual bool PerformUndock(INDockingControl control)
		{
			return true;
		}
	
		/// <summary>
		/// A null palette skips the copy but still pushes the current palette to the child controls
		/// and repaints.
		/// </summary>
		public virtual void ApplyPalette(NPalette palette)
		{	
			if(palette != null) 
				m_Renderer.m_Palette.Copy(palette);

			NUIManager.UpdateChildControls(this, Palette);
			Invalidate(true);
		}

		[
		DefaultValue(PaletteInheritance.All),
		Category("Nevron.PaletteProvider"),
		Description("Gets or sets a value which Palette value will be applied on a higher level Palette change.")
		]
		public Nevron.UI.WinForm.Controls.PaletteInheritance PaletteInheritance
		{
			get
			{	
				return Palette.PaletteInheritance;
			}
			set
			{	
				Palette.PaletteInheritance = value;
			}		
		}
		[
		Category("Nevron.RendererProvider"),
		Description("Gets or sets the NUIRenderer used to render the control."),
		Browsable(false),
		NRunTimeBrowsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NUIRenderer Renderer
		{
			get
			{
				return m_Renderer;
			}
			// Before the swap, the new renderer takes a copy of the old palette and its
			// inheritance setting, so replacing the renderer keeps the colours. The new renderer
			// is then bound to this control.
			set
			{
				if(!(value is NToolbarDockRenderer))
					throw new ArgumentException("You may assign a only valid NToolbarDockRenderer to a NToolbarDock!");

				value.m_Palette.Copy(m_Renderer.m_Palette);
				value.m_Palette.PaletteInheritance = m_Renderer.m_Palette.PaletteInheritance;
				m_Renderer = value as NToolbarDockRenderer;
				m_Renderer.m_Parent = this;

				Invalidate(true);
			}
		}
		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public NPalette Palette
		{
			get
			{
				return m_Renderer.m_Palette;
			}
			set	
			{	
				if(value == null)
					throw new ArgumentException("You may not assign null as Palette.");
				
				value.PaletteInheritance = m_Renderer.m_Palette.PaletteInheritance;
				m_Renderer.m_Palette = value;
			
				Invalidate(true);
			}
		}
		[NObfuscatorVisible(false)]
		private bool ShouldSerializePalette()
		{
			return m_Renderer.m_Palette.ShouldSerialize();
		}

		protected internal virtual NControlRenderer CreateRendererCore()
		{
			return null;
		}

		/// <summary>
		/// The renderer paints the background from the parent, which is how a transparent back
		/// colour gets shown.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			m_Renderer.DrawParentBackground(e.Graphics);
		}
		/// <summary>
		/// m_bDisposed is set before the renderer is released, so the flag is already true while
		/// disposal is still running.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			m_bDisposed = true;

			if(disposing && m_Renderer != null)
				m_Renderer.Dispose();

			base.Dispose (disposing);
		}

		[
		DefaultValue(DockStyle.Top), 
		Description("Gets or sets a value how the control is docked. Note that DockStyle.None and DockStyle.Fill are not accepted.")
		]
		new public DockStyle Dock
		{
			get
			{
			    return base.Dock;
			}
			// None and Fill are ignored without an error, leaving the current dock value in place.
			set
			{
				if(value == DockStyle.None || value == DockStyle.Fill)
					return;

				base.Dock = value;
			}
		}
		
		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		]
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
		[
		NObfuscatorVisible(false)
		]
		private bool ShouldSerializeBackColor()
		{
			return false;
		}

		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Never),
		]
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
		[
		NObfuscatorVisible(false)
		]
		private bool ShouldSerializeForeColor()
		{
			return false;
		}
	}
}
