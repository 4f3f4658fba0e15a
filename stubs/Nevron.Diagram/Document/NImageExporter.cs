// Stand-in for outside code: the plain renderer of a drawing document and the image exporter and print
// manager of the outside Nevron.Diagram namespace, written from what the project's code calls. The
// renderer draws the background, then the visible layers' visible elements in order; it touches no
// control, so exporting works on a worker thread.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region NDocumentRenderer

	/// <summary>
	/// Draws a drawing document on a graphics whose transform maps the scene to the device.
	/// </summary>
	internal static class NDocumentRenderer
	{
		/// <summary>
		/// How many device pixels one document unit takes at the given dpi.
		/// </summary>
		public static float PixelsPerUnit(NDrawingDocument document, float dpi)
		{
			return new NMeasurementUnitConverter(dpi, dpi).ConvertX(document.MeasurementUnit, NGraphicsUnit.Pixel, 1);
		}

		/// <summary>
		/// Applies the graphics settings.
		/// </summary>
		public static void ApplySettings(Graphics graphics, NGraphicsSettings settings)
		{
			if (settings == null)
				return;
			graphics.SmoothingMode = settings.SmoothingMode;
			graphics.CompositingQuality = settings.CompositingQuality;
		}

		/// <summary>
		/// Paints the background on the page, then each visible layer's visible elements in order.
		/// </summary>
		public static void Paint(Graphics graphics, NDrawingDocument document)
		{
			PaintBackground(graphics, document);
			PaintLayers(graphics, document);
		}
		/// <summary>
		/// Paints the background fill on the page.
		/// </summary>
		public static void PaintBackground(Graphics graphics, NDrawingDocument document)
		{
			NBackgroundStyle background = document.BackgroundStyle;
			RectangleF page = document.Bounds;
			if (background != null && background.FillStyle != null && page.Width > 0 && page.Height > 0)
				background.FillStyle.Paint(graphics, page);
		}
		/// <summary>
		/// Paints each visible layer's visible elements in order.
		/// </summary>
		public static void PaintLayers(Graphics graphics, NDrawingDocument document)
		{
			NPaintContext context = new NPaintContext(graphics, document.MeasurementUnit, document.Resolution, document.Style);
			foreach (INNode layerNode in document.Layers.Children(null))
			{
				NLayer layer = layerNode as NLayer;
				if (layer == null || !layer.Visible)
					continue;
				context.PushStyle(layer.Style);
				foreach (INNode node in layer.Children(null))
				{
					NModel model = node as NModel;
					if (model != null && model.Visible)
						model.Paint(context);
				}
				context.PopStyle();
			}
		}
	}

	#endregion

	#region NImageExporter

	/// <summary>
	/// Renders a drawing document, or a part of it, to a bitmap.
	/// </summary>
	public partial class NImageExporter
	{
		/// <summary>
		/// An exporter of the whole page at the document's resolution.
		/// </summary>
		public NImageExporter(NDrawingDocument document)
		{
			m_Document = document;
			m_GraphicsSettings = new NGraphicsSettings();
			m_PixelFormat = PixelFormat.Format32bppArgb;
		}

		/// <summary>
		/// Gets or sets the dpi of the bitmap (default: the document's resolution).
		/// </summary>
		public float Resolution
		{
			get
			{
				return m_Resolution > 0 ? m_Resolution : m_Document.Resolution;
			}
			set
			{
				m_Resolution = value;
			}
		}
		/// <summary>
		/// Gets the quality settings used when rendering.
		/// </summary>
		public NGraphicsSettings GraphicsSettings
		{
			get
			{
				return m_GraphicsSettings;
			}
		}
		/// <summary>
		/// Gets or sets the pixel format of the bitmap.
		/// </summary>
		public PixelFormat PixelFormat
		{
			get
			{
				return m_PixelFormat;
			}
			set
			{
				m_PixelFormat = value;
			}
		}
		/// <summary>
		/// Gets or sets the scene rectangle to export (default: the page bounds).
		/// </summary>
		public RectangleF ExportBounds
		{
			get
			{
				return m_bExportBoundsSet ? m_ExportBounds : m_Document.Bounds;
			}
			set
			{
				m_ExportBounds = value;
				m_bExportBoundsSet = true;
			}
		}

		/// <summary>
		/// Renders the export bounds at the resolution: one document unit takes as many pixels as
		/// the unit holds at that dpi.
		/// </summary>
		public Bitmap RenderToBitmap()
		{
			RectangleF bounds = ExportBounds;
			float dpi = Resolution;
			float scale = NDocumentRenderer.PixelsPerUnit(m_Document, dpi);
			int width = Math.Max(1, (int)Math.Ceiling(bounds.Width * scale));
			int height = Math.Max(1, (int)Math.Ceiling(bounds.Height * scale));

			Bitmap bitmap = new Bitmap(width, height, m_PixelFormat);
			bitmap.SetResolution(dpi, dpi);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				graphics.Clear(Color.White);
				NDocumentRenderer.ApplySettings(graphics, m_GraphicsSettings);
				graphics.ScaleTransform(scale, scale);
				graphics.TranslateTransform(-bounds.X, -bounds.Y);
				NDocumentRenderer.Paint(graphics, m_Document);
			}
			return bitmap;
		}

		private NDrawingDocument m_Document;
		private float m_Resolution;
		private NGraphicsSettings m_GraphicsSettings;
		private PixelFormat m_PixelFormat;
		private RectangleF m_ExportBounds;
		private bool m_bExportBoundsSet;
	}

	#endregion

	#region NPrintManager

	/// <summary>
	/// Prints a drawing document through a PrintDocument.
	/// </summary>
	public partial class NPrintManager
	{
		/// <summary>
		/// A print manager of the document.
		/// </summary>
		public NPrintManager(NDrawingDocument document)
		{
			m_Document = document;
		}

		/// <summary>
		/// Gets or sets the page settings of the print document.
		/// </summary>
		public PageSettings PageSettings
		{
			get
			{
				if (m_PageSettings == null)
					m_PageSettings = new PageSettings();
				return m_PageSettings;
			}
			set
			{
				m_PageSettings = value;
			}
		}
		/// <summary>
		/// Gets or sets whether the page is scaled to fit one sheet (else printed at its size).
		/// </summary>
		public bool PrintOnSinglePage
		{
			get
			{
				return m_bPrintOnSinglePage;
			}
			set
			{
				m_bPrintOnSinglePage = value;
			}
		}

		/// <summary>
		/// A print document that prints the page on one sheet, inside the margins.
		/// </summary>
		public PrintDocument CreatePrintDocument()
		{
			PrintDocument printDocument = new PrintDocument();
			if (m_PageSettings != null)
				printDocument.DefaultPageSettings = m_PageSettings;
			printDocument.PrintPage += new PrintPageEventHandler(OnPrintPage);
			return printDocument;
		}

		private void OnPrintPage(object sender, PrintPageEventArgs e)
		{
			RectangleF page = m_Document.Bounds;
			// the print graphics works in hundredths of an inch
			float scale = new NMeasurementUnitConverter(100, 100).ConvertX(m_Document.MeasurementUnit, NEnglishUnit.Inch, 1) * 100;
			Rectangle margins = e.MarginBounds;
			if (m_bPrintOnSinglePage && page.Width > 0 && page.Height > 0)
				scale = Math.Min(margins.Width / page.Width, margins.Height / page.Height);
			System.Drawing.Drawing2D.GraphicsState state = e.Graphics.Save();
			e.Graphics.TranslateTransform(margins.X, margins.Y);
			e.Graphics.ScaleTransform(scale, scale);
			e.Graphics.TranslateTransform(-page.X, -page.Y);
			NDocumentRenderer.Paint(e.Graphics, m_Document);
			e.Graphics.Restore(state);
			e.HasMorePages = false;
		}

		private NDrawingDocument m_Document;
		private PageSettings m_PageSettings;
		private bool m_bPrintOnSinglePage;
	}

	#endregion
}
