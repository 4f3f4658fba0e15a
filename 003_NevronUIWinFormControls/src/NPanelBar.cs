using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A bar of NBand objects stacked from top to bottom in the order of its Controls. One band at
	/// a time is expanded and fills the height the captions of the others leave free; clicking a
	/// caption expands its band.
	/// </summary>
	[DefaultEvent("BandExpanded")]
	public class NPanelBar : Control, INPaletteProvider, INRendererProvider, INImageListProvider
	{
		#region Constructors
		/// <summary>
		/// Creates an empty panel bar.
		/// </summary>
		public NPanelBar()
		{
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			m_Renderer = new NPanelBarRenderer(this);
			m_Bands = new NBandCollection(this);
			m_iBorderWidth = 1;
		}
		#endregion

		#region Events
		/// <summary>
		/// Occurs before a band expands; a handler may cancel it.
		/// </summary>
		public event NBandCancelEventHandler BandExpanding;
		/// <summary>
		/// Occurs after a band has expanded.
		/// </summary>
		public event NBandEventHandler BandExpanded;
		/// <summary>
		/// Raises the BandExpanding event.
		/// </summary>
		protected internal virtual void OnBandExpanding(NBandCancelEventArgs e)
		{
			if (BandExpanding != null)
				BandExpanding(this, e);
		}
		/// <summary>
		/// Raises the BandExpanded event.
		/// </summary>
		protected internal virtual void OnBandExpanded(NBandEventArgs e)
		{
			if (BandExpanded != null)
				BandExpanded(this, e);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the bands of the bar; adding a band here also adds it to Controls.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NBandCollection Bands
		{
			get { return m_Bands; }
		}
		/// <summary>
		/// Gets or sets the images the band captions show.
		/// </summary>
		[DefaultValue(null), Category("Nevron.PanelBar"), Description("Gets or sets the images the band captions show.")]
		public ImageList ImageList
		{
			get { return m_BandImageList; }
			set
			{
				m_BandImageList = value;
				Invalidate(true);
			}
		}
		/// <summary>
		/// Gets the renderer that draws the bar and the band captions.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NUIRenderer Renderer
		{
			get { return m_Renderer; }
		}
		/// <summary>
		/// Gets the palette the bar draws with.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NPalette Palette
		{
			get { return m_Renderer.m_Palette; }
		}
		#endregion

		#region Methods
		/// <summary>
		/// Copies the palette into the bar's own and passes it to the controls of the bands.
		/// </summary>
		public virtual void ApplyPalette(NPalette palette)
		{
			if (palette != null)
				m_Renderer.m_Palette.Copy(palette);
			NUIManager.UpdateChildControls(this, m_Renderer.m_Palette);
			Invalidate(true);
		}
		/// <summary>
		/// Returns the expanded band, or null when none is.
		/// </summary>
		public NBand GetExpandedBand()
		{
			foreach (Control control in Controls)
			{
				NBand band = control as NBand;
				if (band != null && band.m_State == BandState.Expanded)
					return band;
			}
			return null;
		}
		/// <summary>
		/// Places the bands one below the other inside the border: the expanded band takes its
		/// expand height, the others their caption height.
		/// </summary>
		public void ArrangeBands()
		{
			int y = m_iBorderWidth;
			foreach (Control control in Controls)
			{
				NBand band = control as NBand;
				if (band == null)
					continue;
				int height = band.m_State == BandState.Expanded ? band.GetExpandHeight() : band.captionHeight;
				band.SetBounds(m_iBorderWidth, y, Width - 2 * m_iBorderWidth, height);
				y += height;
			}
			Invalidate(true);
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Adds a band put on Controls to Bands, and arranges the bands.
		/// </summary>
		protected override void OnControlAdded(ControlEventArgs e)
		{
			base.OnControlAdded(e);
			if (e.Control is NBand)
				m_Bands.Add((NBand)e.Control);
			ArrangeBands();
		}
		/// <summary>
		/// Removes a band taken off Controls from Bands, and arranges the others.
		/// </summary>
		protected override void OnControlRemoved(ControlEventArgs e)
		{
			base.OnControlRemoved(e);
			if (e.Control is NBand)
				m_Bands.Remove((NBand)e.Control);
			ArrangeBands();
		}
		/// <summary>
		/// Arranges the bands for the new size.
		/// </summary>
		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			ArrangeBands();
		}
		/// <summary>
		/// Paints the background.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			m_Renderer.DrawParentBackground(e.Graphics);
		}
		/// <summary>
		/// Paints the border.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			m_Renderer.DrawParentBorder(e.Graphics);
		}
		/// <summary>
		/// Releases the renderer.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
				m_Renderer.Dispose();
			base.Dispose(disposing);
		}
		#endregion

		#region Fields
		internal NPanelBarRenderer m_Renderer;
		/// <summary>The images of the band captions.</summary>
		internal ImageList m_BandImageList;
		/// <summary>The bands.</summary>
		internal NBandCollection m_Bands;
		/// <summary>The width of the border around the bands.</summary>
		internal int m_iBorderWidth;
		#endregion
	}
}
