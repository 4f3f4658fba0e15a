// Stand-in for the codec types of the outside Atalasoft imaging assembly: the shared decoder
// list, the encoder and decoder bases, and a BMP encoder that writes through System.Drawing.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace Atalasoft.Imaging.Codec
{
	#region ImageDecoder
	/// <summary>
	/// Reads images of one file format.
	/// </summary>
	public abstract class ImageDecoder
	{
		/// <summary>
		/// Whether the stream holds this decoder's format; the stream keeps its position.
		/// </summary>
		public abstract bool IsValidFormat(Stream stream);

		/// <summary>
		/// Reads one frame (page) of the stream.
		/// </summary>
		public abstract AtalaImage Read(Stream stream, int frameIndex);
	}
	#endregion

	#region ImageEncoder
	/// <summary>
	/// Writes images in one file format.
	/// </summary>
	public abstract class ImageEncoder
	{
		/// <summary>
		/// Writes the image to the stream.
		/// </summary>
		public abstract void Save(Stream stream, AtalaImage image, ProgressEventHandler progress);
	}
	#endregion

	#region RegisteredDecoders
	/// <summary>
	/// The decoders Workspace.Open tries, in order.
	/// </summary>
	public static class RegisteredDecoders
	{
		/// <summary>
		/// The shared list of decoders.
		/// </summary>
		public static List<ImageDecoder> Decoders
		{
			get { return m_Decoders; }
		}

		private static List<ImageDecoder> m_Decoders = new List<ImageDecoder>();
	}
	#endregion

	#region ImageInfo
	/// <summary>
	/// What a decoder tells of an image before reading it.
	/// </summary>
	public class ImageInfo
	{
		/// <summary>
		/// Creates the information of an image of the given pixel size, bits per pixel and resolution.
		/// </summary>
		public ImageInfo(Size size, int colorDepth, Dpi resolution)
		{
			m_Size = size;
			m_ColorDepth = colorDepth;
			m_Resolution = resolution;
		}

		/// <summary>
		/// The size in pixels.
		/// </summary>
		public Size Size
		{
			get { return m_Size; }
		}

		/// <summary>
		/// The bits per pixel.
		/// </summary>
		public int ColorDepth
		{
			get { return m_ColorDepth; }
		}

		/// <summary>
		/// The resolution.
		/// </summary>
		public Dpi Resolution
		{
			get { return m_Resolution; }
		}

		private Size m_Size;
		private int m_ColorDepth;
		private Dpi m_Resolution;
	}
	#endregion

	#region BmpEncoder
	/// <summary>
	/// BMP compression.
	/// </summary>
	public enum BmpCompression
	{
		None
	}

	/// <summary>
	/// Writes an image as an uncompressed BMP.
	/// </summary>
	public class BmpEncoder : ImageEncoder
	{
		/// <summary>
		/// Creates an encoder with the given compression (only None: uncompressed).
		/// </summary>
		public BmpEncoder(BmpCompression compression)
		{
			m_Compression = compression;
		}

		/// <summary>
		/// Writes the image as a BMP file.
		/// </summary>
		public override void Save(Stream stream, AtalaImage image, ProgressEventHandler progress)
		{
			image.Bitmap.Save(stream, ImageFormat.Bmp);
			if (progress != null)
				progress(this, new ProgressEventArgs(1, 1));
		}

		private BmpCompression m_Compression;
	}
	#endregion
}
