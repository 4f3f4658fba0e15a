// Stand-in for the PDF types of the outside Atalasoft imaging assembly. PDF files are read and
// written with the PdfPig package; pages are rasterised with PdfPig.Rendering.Skia (SkiaSharp),
// which draws vector content, text and images, but not every PDF feature a full renderer draws.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using SkiaSharp;
using UglyToad.PdfPig;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.Rendering.Skia;
using UglyToad.PdfPig.Writer;
using PdfPigPage = UglyToad.PdfPig.Content.Page;

namespace Atalasoft.Imaging.Codec.Pdf
{
	#region PdfDecoder
	/// <summary>
	/// Reads PDF pages as images, rasterised at Resolution.
	/// </summary>
	public class PdfDecoder : ImageDecoder
	{
		#region Properties

		/// <summary>
		/// The resolution pages are rasterised at, in dots per inch.
		/// </summary>
		public int Resolution
		{
			get { return m_Resolution; }
			set { m_Resolution = value; }
		}

		/// <summary>
		/// The smoothing asked for; kept only: the renderer always antialiases.
		/// </summary>
		public SmoothingMode SmoothingMode
		{
			get { return m_SmoothingMode; }
			set { m_SmoothingMode = value; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Whether the stream starts as a PDF file does; the stream keeps its position.
		/// </summary>
		public override bool IsValidFormat(Stream stream)
		{
			byte[] head = new byte[1024];
			long position = stream.Position;
			stream.Seek(0, SeekOrigin.Begin);
			int count = stream.Read(head, 0, head.Length);
			stream.Seek(position, SeekOrigin.Begin);
			return System.Text.Encoding.ASCII.GetString(head, 0, count).Contains("%PDF-");
		}

		/// <summary>
		/// Rasterises the page frameIndex (from 0) at Resolution on white.
		/// </summary>
		public override AtalaImage Read(Stream stream, int frameIndex)
		{
			AtalaImage image = new AtalaImage(Render(Open(stream), frameIndex + 1, m_Resolution / 72f));
			image.Resolution = new Dpi(m_Resolution, m_Resolution, ResolutionUnit.DotsPerInch);
			return image;
		}

		/// <summary>
		/// The pixel size of the first page at Resolution and the bits per pixel Read gives; the
		/// stream keeps its position.
		/// </summary>
		public ImageInfo GetImageInfo(Stream stream)
		{
			PdfPigPage page = Open(stream).GetPage(1);
			Size size = new Size((int)System.Math.Round(page.Width * m_Resolution / 72), (int)System.Math.Round(page.Height * m_Resolution / 72));
			return new ImageInfo(size, 32, new Dpi(m_Resolution, m_Resolution, ResolutionUnit.DotsPerInch));
		}

		/// <summary>
		/// Opens the whole stream, from its start, for reading and rendering; the stream keeps its
		/// position.
		/// </summary>
		internal static PdfDocument Open(Stream stream)
		{
			PdfDocument document = PdfDocument.Open(AtalaImage.ReadAll(stream), SkiaRenderingParsingOptions.Instance);
			document.AddSkiaPageFactory();
			return document;
		}

		/// <summary>
		/// Rasterises a page (from 1) on white, scale being pixels per point.
		/// </summary>
		internal static Bitmap Render(PdfDocument document, int pageNumber, float scale)
		{
			using (SKBitmap bitmap = document.GetPageAsSKBitmap(pageNumber, scale, SKColors.White))
			using (SKData png = bitmap.Encode(SKEncodedImageFormat.Png, 100))
			{
				return new Bitmap(new MemoryStream(png.ToArray()));
			}
		}

		#endregion

		#region Fields

		private int m_Resolution = 96;
		private SmoothingMode m_SmoothingMode;

		#endregion
	}
	#endregion

	#region PdfEncoder
	/// <summary>
	/// How the page size of a written PDF is chosen.
	/// </summary>
	public enum PdfPageSizeMode
	{
		/// <summary>
		/// The page has exactly the size given to the encoder.
		/// </summary>
		Exact
	}

	/// <summary>
	/// Writes an image as a one-page PDF, the image filling the page.
	/// </summary>
	public class PdfEncoder : ImageEncoder
	{
		/// <summary>
		/// Creates an encoder for pages of pageSize points, the image inset by margin points on
		/// every side. The metadata is accepted and not written.
		/// </summary>
		public PdfEncoder(PdfPageSizeMode sizeMode, Size pageSize, int margin, object metadata)
		{
			m_SizeMode = sizeMode;
			m_PageSize = pageSize;
			m_Margin = margin;
		}

		/// <summary>
		/// Writes the PDF: one page holding the image (PNG-compressed, lossless).
		/// </summary>
		public override void Save(Stream stream, AtalaImage image, ProgressEventHandler progress)
		{
			PdfDocumentBuilder builder = new PdfDocumentBuilder();
			PdfPageBuilder page = builder.AddPage(m_PageSize.Width, m_PageSize.Height);
			using (MemoryStream png = new MemoryStream())
			{
				image.Bitmap.Save(png, ImageFormat.Png);
				page.AddPng(png.ToArray(), new PdfRectangle(m_Margin, m_Margin, m_PageSize.Width - m_Margin, m_PageSize.Height - m_Margin));
			}
			byte[] pdf = builder.Build();
			stream.Write(pdf, 0, pdf.Length);
			if (progress != null)
				progress(this, new ProgressEventArgs(1, 1));
		}

		private PdfPageSizeMode m_SizeMode;
		private Size m_PageSize;
		private int m_Margin;
	}
	#endregion

	#region Document
	/// <summary>
	/// A PDF document read from a stream.
	/// </summary>
	public class Document
	{
		/// <summary>
		/// Reads the whole stream from its start; the stream keeps its position.
		/// </summary>
		public Document(Stream stream)
		{
			PdfDocument document = PdfDecoder.Open(stream);
			for (int number = 1; number <= document.NumberOfPages; number++)
				m_Pages.Add(new Page(document, number));
		}

		/// <summary>
		/// The pages, in order.
		/// </summary>
		public List<Page> Pages
		{
			get { return m_Pages; }
		}

		private List<Page> m_Pages = new List<Page>();
	}
	#endregion

	#region Page
	/// <summary>
	/// A page of a PDF document.
	/// </summary>
	public class Page
	{
		internal Page(PdfDocument document, int number)
		{
			m_Document = document;
			m_Number = number;
		}

		/// <summary>
		/// The width in points.
		/// </summary>
		public double Width
		{
			get { return Content.Width; }
		}

		/// <summary>
		/// The height in points.
		/// </summary>
		public double Height
		{
			get { return Content.Height; }
		}

		/// <summary>
		/// Whether the page shows exactly one image and nothing else (a scanned page).
		/// </summary>
		public bool SingleImageOnly
		{
			get
			{
				PdfPigPage page = Content;
				return page.NumberOfImages == 1 && page.Letters.Count == 0 && page.Paths.Count == 0;
			}
		}

		/// <summary>
		/// Decodes the images the page shows, each at the resolution it is shown at.
		/// </summary>
		public ExtractedImageInfo[] ExtractImages()
		{
			List<ExtractedImageInfo> images = new List<ExtractedImageInfo>();
			foreach (IPdfImage pdfImage in Content.GetImages())
			{
				byte[] data;
				if (!pdfImage.TryGetPng(out data))
					data = pdfImage.RawBytes.ToArray();
				AtalaImage image = new AtalaImage(new MemoryStream(data));
				if (pdfImage.Bounds.Width > 0 && pdfImage.Bounds.Height > 0)
					image.Resolution = new Dpi((int)System.Math.Round(image.Width * 72 / pdfImage.Bounds.Width), (int)System.Math.Round(image.Height * 72 / pdfImage.Bounds.Height), ResolutionUnit.DotsPerInch);
				images.Add(new ExtractedImageInfo(image));
			}
			return images.ToArray();
		}

		/// <summary>
		/// Draws the page, rasterised, into the rectangle (0, 0, Width, Height) of the graphics.
		/// </summary>
		public void Draw(Graphics graphics)
		{
			using (Bitmap bitmap = PdfDecoder.Render(m_Document, m_Number, 1f))
			{
				graphics.DrawImage(bitmap, new RectangleF(0, 0, (float)Width, (float)Height));
			}
		}

		private PdfPigPage Content
		{
			get { return m_Document.GetPage(m_Number); }
		}

		private PdfDocument m_Document;
		private int m_Number;
	}
	#endregion

	#region ExtractedImageInfo
	/// <summary>
	/// An image taken from a PDF page.
	/// </summary>
	public class ExtractedImageInfo
	{
		internal ExtractedImageInfo(AtalaImage image)
		{
			m_Image = image;
		}

		/// <summary>
		/// The decoded image.
		/// </summary>
		public AtalaImage Image
		{
			get { return m_Image; }
		}

		private AtalaImage m_Image;
	}
	#endregion
}
