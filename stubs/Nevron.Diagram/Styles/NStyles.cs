// Stand-in for outside code: the stroke, fill, text, font, background, shadow and texture mapping
// styles of the outside Nevron.GraphicsCore namespace, written from what the project's code calls.
// Each style keeps what is set and builds the GDI+ pen, brush or font it describes.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using Nevron.Dom;

namespace Nevron.GraphicsCore
{
	#region NStrokeStyle

	/// <summary>
	/// Colour, width and dash pattern of a stroke.
	/// </summary>
	[Serializable]
	public partial class NStrokeStyle : NAttribute
	{
		#region Constructors

		/// <summary>
		/// A black stroke of width 1.
		/// </summary>
		public NStrokeStyle()
			: this(1, Color.Black)
		{
		}
		/// <summary>
		/// A stroke of width 1 in the given colour.
		/// </summary>
		public NStrokeStyle(Color color)
			: this(1, color)
		{
		}
		/// <summary>
		/// A stroke of the given width (no unit) and colour.
		/// </summary>
		public NStrokeStyle(float width, Color color)
		{
			m_Width = new NLength(width);
			m_Color = color;
			m_Pattern = LinePattern.Solid;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the colour.
		/// </summary>
		public Color Color
		{
			get
			{
				return m_Color;
			}
			set
			{
				m_Color = value;
			}
		}
		/// <summary>
		/// Gets or sets the width.
		/// </summary>
		public NLength Width
		{
			get
			{
				return m_Width;
			}
			set
			{
				m_Width = value;
			}
		}
		/// <summary>
		/// Gets or sets the dash pattern.
		/// </summary>
		public LinePattern Pattern
		{
			get
			{
				return m_Pattern;
			}
			set
			{
				m_Pattern = value;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Creates the pen this stroke describes, with the given width in device units.
		/// </summary>
		public Pen CreatePen(float width)
		{
			Pen pen = new Pen(m_Color, Math.Max(width, 0f));
			float[] dashes = GetDashPattern(m_Pattern);
			if (dashes != null)
				pen.DashPattern = dashes;
			return pen;
		}
		/// <summary>
		/// Turns a 16-bit on/off mask into GDI+ dash lengths (in pen widths); null for a solid line.
		/// </summary>
		public static float[] GetDashPattern(LinePattern pattern)
		{
			int mask = (int)pattern & 0xFFFF;
			if (mask == 0xFFFF || mask == 0)
				return null;
			// start at an "on" bit so that the array begins with a dash
			int start = 15;
			while (((mask >> start) & 1) == 0)
				start--;
			System.Collections.ArrayList runs = new System.Collections.ArrayList();
			bool on = true;
			int run = 0;
			for (int i = 0; i < 16; i++)
			{
				int bit = (mask >> ((start - i + 16) % 16)) & 1;
				if ((bit == 1) == on)
				{
					run++;
				}
				else
				{
					runs.Add((float)run);
					on = !on;
					run = 1;
				}
			}
			runs.Add((float)run);
			if (runs.Count % 2 == 1)
				runs.Add(1f);
			return (float[])runs.ToArray(typeof(float));
		}

		#endregion

		#region Fields

		private Color m_Color;
		private NLength m_Width;
		private LinePattern m_Pattern;

		#endregion
	}

	#endregion

	#region NFillStyle

	/// <summary>
	/// Base of the fill styles.
	/// </summary>
	[Serializable]
	public abstract partial class NFillStyle : NAttribute
	{
		/// <summary>
		/// Gets the kind of the fill.
		/// </summary>
		public abstract FillStyleType FillStyleType
		{
			get;
		}
		/// <summary>
		/// Gets the main colour of the fill.
		/// </summary>
		public abstract Color GetPrimaryColor();
		/// <summary>
		/// Creates the brush this fill describes for an area.
		/// </summary>
		public abstract Brush CreateBrush(RectangleF area);
		/// <summary>
		/// Paints the fill into an area.
		/// </summary>
		public virtual void Paint(System.Drawing.Graphics graphics, RectangleF area)
		{
			using (Brush brush = CreateBrush(area))
				graphics.FillRectangle(brush, area);
		}
		/// <summary>
		/// Renders the fill into a new bitmap of the given size and format.
		/// </summary>
		public Bitmap GetBitmap(Size size, PixelFormat format)
		{
			Bitmap bitmap = new Bitmap(Math.Max(size.Width, 1), Math.Max(size.Height, 1), format);
			using (System.Drawing.Graphics graphics = Graphics.FromImage(bitmap))
				Paint(graphics, new RectangleF(0, 0, bitmap.Width, bitmap.Height));
			return bitmap;
		}
	}

	#endregion

	#region NColorFillStyle

	/// <summary>
	/// A solid colour fill.
	/// </summary>
	[Serializable]
	public partial class NColorFillStyle : NFillStyle
	{
		/// <summary>
		/// Creates a fill of the given colour.
		/// </summary>
		public NColorFillStyle(Color color)
		{
			m_Color = color;
		}

		/// <summary>
		/// Gets or sets the colour.
		/// </summary>
		public Color Color
		{
			get
			{
				return m_Color;
			}
			set
			{
				m_Color = value;
			}
		}
		/// <summary>
		/// Color.
		/// </summary>
		public override FillStyleType FillStyleType
		{
			get
			{
				return FillStyleType.Color;
			}
		}
		/// <summary>
		/// Returns the colour.
		/// </summary>
		public override Color GetPrimaryColor()
		{
			return m_Color;
		}
		/// <summary>
		/// A solid brush of the colour.
		/// </summary>
		public override Brush CreateBrush(RectangleF area)
		{
			return new SolidBrush(m_Color);
		}

		private Color m_Color;
	}

	#endregion

	#region NImageFillStyle

	/// <summary>
	/// An image fill.
	/// </summary>
	[Serializable]
	public partial class NImageFillStyle : NFillStyle
	{
		#region Constructors

		/// <summary>
		/// An image fill without an image.
		/// </summary>
		public NImageFillStyle()
		{
			m_TextureMappingStyle = new NTextureMappingStyle();
		}
		/// <summary>
		/// An image fill with the image loaded from a file.
		/// </summary>
		public NImageFillStyle(string path)
			: this()
		{
			// a copy, so that the file is not kept locked and the image can be drawn into
			using (Bitmap file = new Bitmap(path))
				m_Bitmap = new Bitmap(file);
		}
		/// <summary>
		/// An image fill with the given bitmap.
		/// </summary>
		public NImageFillStyle(Bitmap bitmap)
			: this()
		{
			m_Bitmap = bitmap;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the image.
		/// </summary>
		public Bitmap Bitmap
		{
			get
			{
				return m_Bitmap;
			}
			set
			{
				m_Bitmap = value;
			}
		}
		/// <summary>
		/// Gets or sets how the image is mapped.
		/// </summary>
		public NTextureMappingStyle TextureMappingStyle
		{
			get
			{
				return m_TextureMappingStyle;
			}
			set
			{
				m_TextureMappingStyle = value;
			}
		}
		/// <summary>
		/// Image.
		/// </summary>
		public override FillStyleType FillStyleType
		{
			get
			{
				return FillStyleType.Image;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// White (an image has no single colour).
		/// </summary>
		public override Color GetPrimaryColor()
		{
			return Color.White;
		}
		/// <summary>
		/// A texture brush of the image, stretched to the area.
		/// </summary>
		public override Brush CreateBrush(RectangleF area)
		{
			if (m_Bitmap == null || area.Width <= 0 || area.Height <= 0)
				return new SolidBrush(Color.Transparent);
			TextureBrush brush = new TextureBrush(m_Bitmap, WrapMode.Clamp);
			RectangleF target = GetImageRectangle(area);
			brush.TranslateTransform(target.X, target.Y);
			brush.ScaleTransform(target.Width / m_Bitmap.Width, target.Height / m_Bitmap.Height);
			return brush;
		}
		/// <summary>
		/// Draws the image into the area as the texture mapping says.
		/// </summary>
		public override void Paint(System.Drawing.Graphics graphics, RectangleF area)
		{
			if (m_Bitmap == null)
				return;
			graphics.DrawImage(m_Bitmap, GetImageRectangle(area));
		}
		/// <summary>
		/// Where the image goes in the area: stretched (RubberSheet or Stretched), at its own size
		/// at the top-left (Original) or in the centre (Centered).
		/// </summary>
		public RectangleF GetImageRectangle(RectangleF area)
		{
			NTextureMappingStyle mapping = m_TextureMappingStyle != null ? m_TextureMappingStyle : new NTextureMappingStyle();
			if (mapping.MapMode == MapMode.RubberSheet || mapping.MapLayout == MapLayout.Stretched)
				return area;
			SizeF size = new SizeF(m_Bitmap.Width, m_Bitmap.Height);
			if (mapping.MapLayout == MapLayout.Centered)
				return new RectangleF(area.X + (area.Width - size.Width) / 2, area.Y + (area.Height - size.Height) / 2, size.Width, size.Height);
			return new RectangleF(area.Location, size);
		}

		#endregion

		#region Fields

		private Bitmap m_Bitmap;
		private NTextureMappingStyle m_TextureMappingStyle;

		#endregion
	}

	#endregion

	#region NTextureMappingStyle

	/// <summary>
	/// How an image fill is mapped onto its area.
	/// </summary>
	[Serializable]
	public partial class NTextureMappingStyle : NAttribute
	{
		/// <summary>
		/// Stretched to the area.
		/// </summary>
		public NTextureMappingStyle()
		{
			m_MapLayout = MapLayout.Stretched;
			m_MapMode = MapMode.Tiled;
		}

		/// <summary>
		/// Gets or sets the layout of the image.
		/// </summary>
		public MapLayout MapLayout
		{
			get
			{
				return m_MapLayout;
			}
			set
			{
				m_MapLayout = value;
			}
		}
		/// <summary>
		/// Gets or sets the mapping mode.
		/// </summary>
		public MapMode MapMode
		{
			get
			{
				return m_MapMode;
			}
			set
			{
				m_MapMode = value;
			}
		}

		private MapLayout m_MapLayout;
		private MapMode m_MapMode;
	}

	#endregion

	#region NFontStyle

	/// <summary>
	/// Name, size and style of a font.
	/// </summary>
	[Serializable]
	public partial class NFontStyle : NAttribute
	{
		/// <summary>
		/// Arial 9 pt.
		/// </summary>
		public NFontStyle()
			: this("Arial", 9, System.Drawing.FontStyle.Regular)
		{
		}
		/// <summary>
		/// The given font (size in points).
		/// </summary>
		public NFontStyle(string name, float emSizeInPoints, FontStyle style)
		{
			m_Name = name;
			m_EmSize = new NLength(emSizeInPoints);
			m_Style = style;
		}

		/// <summary>
		/// Gets or sets the font family name.
		/// </summary>
		public string Name
		{
			get
			{
				return m_Name;
			}
			set
			{
				m_Name = value;
			}
		}
		/// <summary>
		/// Gets or sets the size; Value is in points.
		/// </summary>
		public NLength EmSize
		{
			get
			{
				return m_EmSize;
			}
			set
			{
				m_EmSize = value;
			}
		}
		/// <summary>
		/// Gets or sets the font style (bold, italic ...).
		/// </summary>
		public FontStyle Style
		{
			get
			{
				return m_Style;
			}
			set
			{
				m_Style = value;
			}
		}

		/// <summary>
		/// Creates the font scaled by a factor (1 = its size in points).
		/// </summary>
		public Font CreateFont(float scale)
		{
			float size = m_EmSize.Value * scale;
			if (!(size > 0))
				size = 0.1f;
			return new Font(m_Name, size, m_Style, GraphicsUnit.Point);
		}

		private string m_Name;
		private NLength m_EmSize;
		private FontStyle m_Style;
	}

	#endregion

	#region NTextStyle

	/// <summary>
	/// Font, fill and offset of a text.
	/// </summary>
	[Serializable]
	public partial class NTextStyle : NAttribute
	{
		#region Constructors

		/// <summary>
		/// Default font, black.
		/// </summary>
		public NTextStyle()
		{
			m_FontStyle = new NFontStyle();
			m_FillStyle = new NColorFillStyle(Color.Black);
		}
		/// <summary>
		/// The given font, black.
		/// </summary>
		public NTextStyle(Font font)
			: this(font, Color.Black)
		{
		}
		/// <summary>
		/// The given font and colour.
		/// </summary>
		public NTextStyle(Font font, Color color)
		{
			m_FontStyle = new NFontStyle(font.Name, font.SizeInPoints, font.Style);
			m_FillStyle = new NColorFillStyle(color);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the font.
		/// </summary>
		public NFontStyle FontStyle
		{
			get
			{
				return m_FontStyle;
			}
			set
			{
				m_FontStyle = value;
			}
		}
		/// <summary>
		/// Gets or sets the fill of the text.
		/// </summary>
		public NFillStyle FillStyle
		{
			get
			{
				return m_FillStyle;
			}
			set
			{
				m_FillStyle = value;
			}
		}
		/// <summary>
		/// Gets or sets the offset of the text from its anchor.
		/// </summary>
		public NPoint Offset
		{
			get
			{
				return m_Offset;
			}
			set
			{
				m_Offset = value;
			}
		}

		#endregion

		#region Fields

		private NFontStyle m_FontStyle;
		private NFillStyle m_FillStyle;
		private NPoint m_Offset;

		#endregion
	}

	#endregion

	#region NBackgroundStyle

	/// <summary>
	/// The background of a document.
	/// </summary>
	[Serializable]
	public partial class NBackgroundStyle : NAttribute
	{
		/// <summary>
		/// A white background.
		/// </summary>
		public NBackgroundStyle()
		{
			m_FillStyle = new NColorFillStyle(Color.White);
		}

		/// <summary>
		/// Gets or sets the fill of the background.
		/// </summary>
		public NFillStyle FillStyle
		{
			get
			{
				return m_FillStyle;
			}
			set
			{
				m_FillStyle = value;
			}
		}

		private NFillStyle m_FillStyle;
	}

	#endregion

	#region NShadowStyle

	/// <summary>
	/// A shadow (kept, not drawn).
	/// </summary>
	[Serializable]
	public partial class NShadowStyle : NAttribute
	{
	}

	#endregion
}
