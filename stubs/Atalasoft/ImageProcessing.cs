// Stand-in for the image commands of the outside Atalasoft imaging assembly, done with
// System.Drawing: resampling, pixel-format change and rotation by quarter turns.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Atalasoft.Imaging.ImageProcessing
{
	#region ResampleCommand
	/// <summary>
	/// Resampling method.
	/// </summary>
	public enum ResampleMethod
	{
		Bicubic
	}

	/// <summary>
	/// Interpolation used by transforms.
	/// </summary>
	public enum InterpolationMode
	{
		Bilinear
	}

	/// <summary>
	/// Scales part of an image to a new size.
	/// </summary>
	public class ResampleCommand
	{
		/// <summary>
		/// Creates a command that scales the source rectangle to the given size.
		/// </summary>
		public ResampleCommand(Rectangle sourceRect, Size destSize, ResampleMethod method)
		{
			m_SourceRect = sourceRect;
			m_DestSize = destSize;
			m_Method = method;
		}

		/// <summary>
		/// Returns a new 32bpp image: the source rectangle scaled bicubically to the size, at the
		/// source's resolution.
		/// </summary>
		public AtalaImage ApplyToImage(AtalaImage image)
		{
			Bitmap result = new Bitmap(m_DestSize.Width, m_DestSize.Height);
			result.SetResolution(image.Bitmap.HorizontalResolution, image.Bitmap.VerticalResolution);
			using (Graphics g = Graphics.FromImage(result))
			{
				g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
				g.PixelOffsetMode = PixelOffsetMode.HighQuality;
				g.DrawImage(image.Bitmap, new Rectangle(Point.Empty, m_DestSize), m_SourceRect, GraphicsUnit.Pixel);
			}
			return new AtalaImage(result);
		}

		private Rectangle m_SourceRect;
		private Size m_DestSize;
		private ResampleMethod m_Method;
	}
	#endregion

	#region ChangePixelFormatCommand
	/// <summary>
	/// Converts an image to another pixel format.
	/// </summary>
	public class ChangePixelFormatCommand
	{
		/// <summary>
		/// Creates a command converting to the given format.
		/// </summary>
		public ChangePixelFormatCommand(PixelFormat pixelFormat)
		{
			m_PixelFormat = pixelFormat;
		}

		/// <summary>
		/// Returns a copy of the image in the command's pixel format.
		/// </summary>
		public AtalaImage ApplyToImage(AtalaImage image)
		{
			Bitmap source = image.Bitmap;
			Bitmap result = source.Clone(new Rectangle(0, 0, source.Width, source.Height), AtalaImage.ToGdi(m_PixelFormat));
			result.SetResolution(source.HorizontalResolution, source.VerticalResolution);
			return new AtalaImage(result);
		}

		private PixelFormat m_PixelFormat;
	}
	#endregion
}

namespace Atalasoft.Imaging.ImageProcessing.Transforms
{
	#region RotateCommand
	/// <summary>
	/// Rotates an image clockwise.
	/// </summary>
	public class RotateCommand
	{
		/// <summary>
		/// Creates a command rotating by the angle in degrees. This stand-in turns by multiples of 90
		/// degrees, which cover the whole image, so the interpolation and fill colour are kept unused.
		/// </summary>
		public RotateCommand(int angle, InterpolationMode interpolation, Color fillColor)
		{
			m_Angle = angle;
			m_Interpolation = interpolation;
			m_FillColor = fillColor;
		}

		/// <summary>
		/// Returns a rotated copy of the image; a quarter turn swaps width and height.
		/// </summary>
		public AtalaImage ApplyToImage(AtalaImage image)
		{
			int degrees = ((m_Angle % 360) + 360) % 360;
			if (degrees % 90 != 0)
				throw new NotSupportedException("Only rotations by multiples of 90 degrees are supported.");

			Bitmap result = image.GetBitmap();
			result.RotateFlip(degrees == 90 ? RotateFlipType.Rotate90FlipNone : degrees == 180 ? RotateFlipType.Rotate180FlipNone : degrees == 270 ? RotateFlipType.Rotate270FlipNone : RotateFlipType.RotateNoneFlipNone);
			return new AtalaImage(result);
		}

		private int m_Angle;
		private InterpolationMode m_Interpolation;
		private Color m_FillColor;
	}
	#endregion
}
