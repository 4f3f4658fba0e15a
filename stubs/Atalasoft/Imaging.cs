// Stand-in for the image types of the outside Atalasoft imaging assembly: an AtalaImage holds a
// System.Drawing Bitmap and its resolution; a Workspace opens an image through the registered
// decoders.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using Atalasoft.Imaging.Codec;

namespace Atalasoft.Imaging
{
	#region ResolutionUnit
	/// <summary>
	/// Unit of a resolution.
	/// </summary>
	public enum ResolutionUnit
	{
		DotsPerInch,
		PixelsPerInch
	}
	#endregion

	#region PixelFormat
	/// <summary>
	/// Pixel format of an AtalaImage.
	/// </summary>
	public enum PixelFormat
	{
		Pixel1bppIndexed,
		Pixel8bppIndexed,
		Pixel16bppGrayscale,
		Pixel24bppBgr,
		Pixel32bppBgr,
		Pixel32bppBgra
	}
	#endregion

	#region Dpi
	/// <summary>
	/// A horizontal and vertical resolution.
	/// </summary>
	public struct Dpi
	{
		/// <summary>
		/// Creates a resolution of x by y in the given unit.
		/// </summary>
		public Dpi(int x, int y, ResolutionUnit units)
		{
			m_X = x;
			m_Y = y;
			m_Units = units;
		}

		/// <summary>
		/// The horizontal resolution.
		/// </summary>
		public int X
		{
			get { return m_X; }
		}

		/// <summary>
		/// The vertical resolution.
		/// </summary>
		public int Y
		{
			get { return m_Y; }
		}

		private int m_X;
		private int m_Y;
		private ResolutionUnit m_Units;
	}
	#endregion

	#region ProgressEventArgs
	/// <summary>
	/// Progress of a long operation.
	/// </summary>
	public class ProgressEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the progress current of total.
		/// </summary>
		public ProgressEventArgs(int current, int total)
		{
			m_Current = current;
			m_Total = total;
		}

		/// <summary>
		/// The steps done.
		/// </summary>
		public int Current
		{
			get { return m_Current; }
		}

		/// <summary>
		/// The steps in all.
		/// </summary>
		public int Total
		{
			get { return m_Total; }
		}

		private int m_Current;
		private int m_Total;
	}

	/// <summary>
	/// Handles progress reports.
	/// </summary>
	public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);
	#endregion

	#region AtalaImage
	/// <summary>
	/// An image: a bitmap with its pixel format and resolution.
	/// </summary>
	public class AtalaImage : IDisposable
	{
		#region Constructors

		/// <summary>
		/// Creates a blank image of the given size and pixel format.
		/// </summary>
		public AtalaImage(int width, int height, PixelFormat pixelFormat)
		{
			// System.Drawing under Mono makes no 16bpp grayscale bitmap: such an image keeps its grey
			// levels in a 24bpp bitmap.
			m_Bitmap = new Bitmap(width, height, pixelFormat == PixelFormat.Pixel16bppGrayscale ? System.Drawing.Imaging.PixelFormat.Format24bppRgb : ToGdi(pixelFormat));
			m_PixelFormat = pixelFormat;
		}

		/// <summary>
		/// Reads an image in any format System.Drawing reads, from the start of the stream; the
		/// stream keeps its position.
		/// </summary>
		public AtalaImage(Stream stream)
			: this(new Bitmap(new MemoryStream(ReadAll(stream))))
		{
		}

		/// <summary>
		/// Reads an image file in any format System.Drawing reads; the file is not held open.
		/// </summary>
		public AtalaImage(string fileName)
			: this(new Bitmap(new MemoryStream(File.ReadAllBytes(fileName))))
		{
		}

		internal AtalaImage(Bitmap bitmap)
		{
			m_Bitmap = bitmap;
			switch (bitmap.PixelFormat)
			{
				case System.Drawing.Imaging.PixelFormat.Format1bppIndexed: m_PixelFormat = PixelFormat.Pixel1bppIndexed; break;
				case System.Drawing.Imaging.PixelFormat.Format8bppIndexed: m_PixelFormat = PixelFormat.Pixel8bppIndexed; break;
				case System.Drawing.Imaging.PixelFormat.Format16bppGrayScale: m_PixelFormat = PixelFormat.Pixel16bppGrayscale; break;
				case System.Drawing.Imaging.PixelFormat.Format32bppRgb: m_PixelFormat = PixelFormat.Pixel32bppBgr; break;
				case System.Drawing.Imaging.PixelFormat.Format32bppArgb: m_PixelFormat = PixelFormat.Pixel32bppBgra; break;
				default: m_PixelFormat = PixelFormat.Pixel24bppBgr; break;
			}
		}

		#endregion

		#region Properties

		/// <summary>
		/// The width in pixels.
		/// </summary>
		public int Width
		{
			get { return m_Bitmap.Width; }
		}

		/// <summary>
		/// The height in pixels.
		/// </summary>
		public int Height
		{
			get { return m_Bitmap.Height; }
		}

		/// <summary>
		/// The pixel format.
		/// </summary>
		public PixelFormat PixelFormat
		{
			get { return m_PixelFormat; }
		}

		/// <summary>
		/// The resolution, per inch.
		/// </summary>
		public Dpi Resolution
		{
			get { return new Dpi((int)Math.Round(m_Bitmap.HorizontalResolution), (int)Math.Round(m_Bitmap.VerticalResolution), ResolutionUnit.DotsPerInch); }
			set { m_Bitmap.SetResolution(value.X, value.Y); }
		}

		internal Bitmap Bitmap
		{
			get { return m_Bitmap; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Writes the image to the stream with the given encoder.
		/// </summary>
		public void Save(Stream stream, ImageEncoder encoder, ProgressEventHandler progress)
		{
			encoder.Save(stream, this, progress);
		}

		/// <summary>
		/// Writes the image to a new file with the given encoder.
		/// </summary>
		public void Save(string fileName, ImageEncoder encoder, ProgressEventHandler progress)
		{
			using (FileStream stream = File.Create(fileName))
			{
				encoder.Save(stream, this, progress);
			}
		}

		/// <summary>
		/// Returns a copy of the image as a Bitmap.
		/// </summary>
		public Bitmap GetBitmap()
		{
			Bitmap copy = m_Bitmap.Clone(new Rectangle(0, 0, m_Bitmap.Width, m_Bitmap.Height), m_Bitmap.PixelFormat);
			copy.SetResolution(m_Bitmap.HorizontalResolution, m_Bitmap.VerticalResolution);
			return copy;
		}

		/// <summary>
		/// Frees the bitmap.
		/// </summary>
		public void Dispose()
		{
			m_Bitmap.Dispose();
		}

		internal static System.Drawing.Imaging.PixelFormat ToGdi(PixelFormat pixelFormat)
		{
			switch (pixelFormat)
			{
				case PixelFormat.Pixel1bppIndexed: return System.Drawing.Imaging.PixelFormat.Format1bppIndexed;
				case PixelFormat.Pixel8bppIndexed: return System.Drawing.Imaging.PixelFormat.Format8bppIndexed;
				case PixelFormat.Pixel16bppGrayscale: return System.Drawing.Imaging.PixelFormat.Format16bppGrayScale;
				case PixelFormat.Pixel32bppBgr: return System.Drawing.Imaging.PixelFormat.Format32bppRgb;
				case PixelFormat.Pixel32bppBgra: return System.Drawing.Imaging.PixelFormat.Format32bppArgb;
				default: return System.Drawing.Imaging.PixelFormat.Format24bppRgb;
			}
		}

		/// <summary>
		/// Reads the whole stream from its start and puts the position back.
		/// </summary>
		internal static byte[] ReadAll(Stream stream)
		{
			long position = stream.Position;
			stream.Seek(0, SeekOrigin.Begin);
			MemoryStream data = new MemoryStream();
			stream.CopyTo(data);
			stream.Seek(position, SeekOrigin.Begin);
			return data.ToArray();
		}

		#endregion

		#region Fields

		private Bitmap m_Bitmap;
		private PixelFormat m_PixelFormat;

		#endregion
	}
	#endregion

	#region Workspace
	/// <summary>
	/// Holds the image being worked on.
	/// </summary>
	public class Workspace : IDisposable
	{
		#region Properties

		/// <summary>
		/// The current image.
		/// </summary>
		public AtalaImage Image
		{
			get { return m_Image; }
			set { m_Image = value; }
		}

		/// <summary>
		/// The images opened by Open.
		/// </summary>
		public List<AtalaImage> Images
		{
			get { return m_Images; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Opens one frame (page) of an image through the first registered decoder that reads the
		/// stream, or through System.Drawing when none does; it becomes the current image.
		/// </summary>
		public void Open(Stream stream, int frameIndex)
		{
			AtalaImage image = null;
			foreach (ImageDecoder decoder in RegisteredDecoders.Decoders)
			{
				if (decoder.IsValidFormat(stream))
				{
					image = decoder.Read(stream, frameIndex);
					break;
				}
			}
			if (image == null)
				image = new AtalaImage(stream);

			m_Images.Clear();
			m_Images.Add(image);
			m_Image = image;
		}

		/// <summary>
		/// Frees the images held.
		/// </summary>
		public void Dispose()
		{
			foreach (AtalaImage image in m_Images)
				image.Dispose();
			if (m_Image != null)
				m_Image.Dispose();
		}

		#endregion

		#region Fields

		private AtalaImage m_Image;
		private List<AtalaImage> m_Images = new List<AtalaImage>();

		#endregion
	}
	#endregion
}
