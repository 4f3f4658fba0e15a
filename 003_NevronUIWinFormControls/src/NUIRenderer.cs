using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base of every renderer: owns the palette the controls copy into, and holds the drawing
	/// primitives the renderers share. Theme drawing goes through the managed visual style
	/// renderer and does nothing where no theme is available.
	/// </summary>
	public class NUIRenderer : NDisposableObject
	{
		#region Constructors
		/// <summary>
		/// Creates a renderer with a palette of the system colours.
		/// </summary>
		public NUIRenderer()
		{
			m_Palette = new NUIPalette();
			m_TextFormat = new StringFormat();
			m_TextFormat.Alignment = StringAlignment.Center;
			m_TextFormat.LineAlignment = StringAlignment.Center;
			m_TextFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;
		}
		#endregion

		#region Static Drawing
		/// <summary>
		/// Draws an image into the rectangle: disabled draws it grayed out, faded draws it
		/// half transparent.
		/// </summary>
		public static void DrawImage(Graphics g, Image image, Rectangle rect, bool disabled, bool faded)
		{
			if (image == null)
				return;

			if (disabled)
			{
				using (Bitmap bmp = new Bitmap(image, rect.Size))
					ControlPaint.DrawImageDisabled(g, bmp, rect.X, rect.Y, Color.Empty);
				return;
			}
			if (faded)
			{
				ColorMatrix matrix = new ColorMatrix();
				matrix.Matrix33 = 0.5f;
				using (ImageAttributes attributes = new ImageAttributes())
				{
					attributes.SetColorMatrix(matrix);
					g.DrawImage(image, rect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
				}
				return;
			}
			g.DrawImage(image, rect);
		}
		/// <summary>
		/// Draws a border of the specified style on the rectangle (right and bottom edges
		/// included). The 3-D edges are shades of baseColor; Flat draws one line of flatColor.
		/// </summary>
		public static void DrawBorder3D(Graphics g, Rectangle rect, BorderStyle3D style, Color baseColor, Color flatColor)
		{
			Color light = NColorHelper.LightLight(baseColor);
			Color lightInner = ControlPaint.Light(baseColor);
			Color dark = NColorHelper.Dark(baseColor);
			Color darkOuter = ControlPaint.DarkDark(baseColor);
			Rectangle inner = rect;
			inner.Inflate(-1, -1);

			switch (style)
			{
				case BorderStyle3D.None:
					break;
				case BorderStyle3D.Flat:
				case BorderStyle3D.UseDefault:
					SharedPen.Color = flatColor;
					g.DrawRectangle(SharedPen, rect);
					break;
				case BorderStyle3D.RaisedOuter:
					DrawEdge(g, rect, lightInner, darkOuter);
					break;
				case BorderStyle3D.RaisedInner:
					DrawEdge(g, rect, light, dark);
					break;
				case BorderStyle3D.Raised:
					DrawEdge(g, rect, lightInner, darkOuter);
					DrawEdge(g, inner, light, dark);
					break;
				case BorderStyle3D.SunkenOuter:
					DrawEdge(g, rect, dark, light);
					break;
				case BorderStyle3D.SunkenInner:
					DrawEdge(g, rect, darkOuter, lightInner);
					break;
				case BorderStyle3D.Sunken:
					DrawEdge(g, rect, dark, light);
					DrawEdge(g, inner, darkOuter, lightInner);
					break;
				case BorderStyle3D.Etched:
					DrawEdge(g, rect, dark, light);
					DrawEdge(g, inner, light, dark);
					break;
				case BorderStyle3D.Bump:
					DrawEdge(g, rect, light, dark);
					DrawEdge(g, inner, dark, light);
					break;
				case BorderStyle3D.RaisedFrame:
					DrawEdge(g, rect, lightInner, darkOuter);
					DrawEdge(g, inner, dark, light);
					break;
			}
		}
		/// <summary>
		/// Fills a triangle pointing in the direction inside the rectangle; not filled draws its
		/// outline.
		/// </summary>
		public static void DrawArrow(Graphics g, Rectangle rect, Direction direction, Color color, bool filled)
		{
			Point[] points;
			int midX = rect.Left + rect.Width / 2;
			int midY = rect.Top + rect.Height / 2;
			switch (direction)
			{
				case Direction.Left:
					points = new Point[] { new Point(rect.Right, rect.Top), new Point(rect.Right, rect.Bottom), new Point(rect.Left, midY) };
					break;
				case Direction.Right:
					points = new Point[] { new Point(rect.Left, rect.Top), new Point(rect.Left, rect.Bottom), new Point(rect.Right, midY) };
					break;
				case Direction.Top:
					points = new Point[] { new Point(rect.Left, rect.Bottom), new Point(rect.Right, rect.Bottom), new Point(midX, rect.Top) };
					break;
				case Direction.Bottom:
					points = new Point[] { new Point(rect.Left, rect.Top), new Point(rect.Right, rect.Top), new Point(midX, rect.Bottom) };
					break;
				default:
					return;
			}
			if (filled)
			{
				using (SolidBrush brush = new SolidBrush(color))
					g.FillPolygon(brush, points);
			}
			SharedPen.Color = color;
			g.DrawPolygon(SharedPen, points);
		}
		/// <summary>
		/// Draws the close cross of a caption button.
		/// </summary>
		public static void DrawX(Graphics g, Rectangle rect, Color color)
		{
			using (Pen pen = new Pen(color, 2f))
			{
				g.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Bottom);
				g.DrawLine(pen, rect.Left, rect.Bottom, rect.Right, rect.Top);
			}
		}
		/// <summary>
		/// Draws the minimise bar of a caption button.
		/// </summary>
		public static void DrawMinimize(Graphics g, Rectangle rect, Color color)
		{
			using (SolidBrush brush = new SolidBrush(color))
				g.FillRectangle(brush, rect.Left, rect.Bottom - 2, rect.Width, 2);
		}
		/// <summary>
		/// Draws the restore glyph of a caption button: two overlapping windows.
		/// </summary>
		public static void DrawRestore(Graphics g, Rectangle rect, Color color)
		{
			int size = Math.Max(4, rect.Width * 2 / 3);
			Rectangle back = new Rectangle(rect.Right - size, rect.Top, size, size);
			Rectangle front = new Rectangle(rect.Left, rect.Bottom - size, size, size);
			SharedPen.Color = color;
			using (SolidBrush brush = new SolidBrush(color))
			{
				g.DrawRectangle(SharedPen, back);
				g.FillRectangle(brush, back.Left, back.Top, back.Width, 2);
				g.DrawRectangle(SharedPen, front);
				g.FillRectangle(brush, front.Left, front.Top, front.Width, 2);
			}
		}
		/// <summary>
		/// Draws a size grip in the rectangle in shades of the colour.
		/// </summary>
		public static void DrawSizeGrip(Graphics g, Rectangle rect, Color color, GripperStyle style)
		{
			Color dark = NColorHelper.Dark(color);
			Color light = NColorHelper.LightLight(color);
			if (style == GripperStyle.WinClassicRectangular)
			{
				using (SolidBrush darkBrush = new SolidBrush(dark))
				using (SolidBrush lightBrush = new SolidBrush(light))
				{
					for (int row = 0; row < 3; row++)
					{
						for (int col = 2 - row; col < 3; col++)
						{
							int x = rect.Right - 4 - (2 - col) * 4;
							int y = rect.Bottom - 4 - (2 - row) * 4;
							g.FillRectangle(lightBrush, x + 1, y + 1, 2, 2);
							g.FillRectangle(darkBrush, x, y, 2, 2);
						}
					}
				}
				return;
			}
			for (int i = 0; i < 3; i++)
			{
				int offset = 4 * i + 2;
				SharedPen.Color = dark;
				g.DrawLine(SharedPen, rect.Right - offset, rect.Bottom - 1, rect.Right - 1, rect.Bottom - offset);
				SharedPen.Color = light;
				g.DrawLine(SharedPen, rect.Right - offset - 1, rect.Bottom - 1, rect.Right - 1, rect.Bottom - offset - 1);
			}
		}
		/// <summary>
		/// Paints the background of parent under the rectangle of child.
		/// </summary>
		public static void DrawTransparentBackground(Graphics g, Control parent, Control child, Rectangle rect)
		{
			if (parent == null)
				return;

			using (SolidBrush brush = new SolidBrush(parent.BackColor))
				g.FillRectangle(brush, rect);
		}
		/// <summary>
		/// Measures the text in the font and format, rounded up to whole pixels.
		/// </summary>
		public static Size MeasureText(Graphics g, string text, Font font, StringFormat format)
		{
			if (string.IsNullOrEmpty(text))
				return Size.Empty;

			SizeF size = g.MeasureString(text, font, new PointF(0, 0), format);
			return new Size((int)Math.Ceiling(size.Width), (int)Math.Ceiling(size.Height));
		}
		#endregion

		#region Theme Drawing
		/// <summary>
		/// Draws a part of a theme class; nothing where no theme is available.
		/// </summary>
		public static void DrawThemeBackground(IntPtr hwnd, string className, Graphics g, int part, int state, Rectangle rect)
		{
			VisualStyleRenderer renderer = GetThemeRenderer(className, part, state);
			if (renderer != null)
				renderer.DrawBackground(g, rect);
		}
		/// <summary>
		/// Draws the themed background of the parent of the window; nothing where no theme is
		/// available.
		/// </summary>
		public static void DrawThemeParentBackground(IntPtr hwnd, Graphics g, Rectangle rect)
		{
			Control control = Control.FromHandle(hwnd);
			if (control == null || !IsThemeAvailable())
				return;

			ButtonRenderer.DrawParentBackground(g, rect, control);
		}
		/// <summary>
		/// Returns the size of a theme part; the classic 13 x 13 size where no theme is available.
		/// </summary>
		public static Size GetThemePartSize(IntPtr hwnd, Graphics g, string className, int part, int state)
		{
			VisualStyleRenderer renderer = GetThemeRenderer(className, part, state);
			if (renderer == null)
				return new Size(13, 13);

			return renderer.GetPartSize(g, ThemeSizeType.True);
		}
		/// <summary>
		/// Returns a colour of a theme part; the control colour where no theme is available.
		/// </summary>
		public static Color GetThemeColor(IntPtr hwnd, string className, int part, int state, int property)
		{
			VisualStyleRenderer renderer = GetThemeRenderer(className, part, state);
			if (renderer == null)
				return SystemColors.Control;

			return renderer.GetColor((ColorProperty)property);
		}
		private static bool IsThemeAvailable()
		{
			try
			{
				return VisualStyleRenderer.IsSupported;
			}
			catch (Exception)
			{
				return false;
			}
		}
		private static VisualStyleRenderer GetThemeRenderer(string className, int part, int state)
		{
			if (!IsThemeAvailable())
				return null;

			VisualStyleElement element = VisualStyleElement.CreateElement(className, part, state);
			if (!VisualStyleRenderer.IsElementDefined(element))
				return null;

			return new VisualStyleRenderer(element);
		}
		#endregion

		#region Protected Fills
		/// <summary>
		/// Fills the background of a checked command.
		/// </summary>
		protected void FillCheck(Graphics g, Rectangle rect, LinearGradientMode mode)
		{
			using (SolidBrush brush = new SolidBrush(NColorHelper.InterpolateColors(m_Palette.m_ColorTable.m_HighlightBackColor.Color, m_Palette.m_ColorTable.m_LightLight.Color, 0.5f)))
				g.FillRectangle(brush, rect);
		}
		/// <summary>
		/// Fills the background of a pressed command.
		/// </summary>
		protected void FillPush(Graphics g, Rectangle rect, LinearGradientMode mode)
		{
			using (SolidBrush brush = new SolidBrush(m_Palette.m_ColorTable.m_HighlightBackPressed.Color))
				g.FillRectangle(brush, rect);
		}
		/// <summary>
		/// Fills the background of a hovered command.
		/// </summary>
		protected void FillHover(Graphics g, Rectangle rect, LinearGradientMode mode)
		{
			using (SolidBrush brush = new SolidBrush(m_Palette.m_ColorTable.m_HighlightBackColor.Color))
				g.FillRectangle(brush, rect);
		}
		/// <summary>
		/// Fills the rectangle with the background gradient of the palette.
		/// </summary>
		protected void FillDefault(Graphics g, Rectangle rect, LinearGradientMode mode)
		{
			if (rect.Width <= 0 || rect.Height <= 0)
				return;

			using (LinearGradientBrush brush = new LinearGradientBrush(rect, m_Palette.m_ColorTable.m_BackgroundStart.Color, m_Palette.m_ColorTable.m_BackgroundEnd.Color, mode))
				g.FillRectangle(brush, rect);
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Draws the top and left edges in one colour and the bottom and right edges in another.
		/// </summary>
		private static void DrawEdge(Graphics g, Rectangle rect, Color topLeft, Color bottomRight)
		{
			SharedPen.Color = topLeft;
			g.DrawLine(SharedPen, rect.Left, rect.Bottom, rect.Left, rect.Top);
			g.DrawLine(SharedPen, rect.Left, rect.Top, rect.Right, rect.Top);
			SharedPen.Color = bottomRight;
			g.DrawLine(SharedPen, rect.Right, rect.Top, rect.Right, rect.Bottom);
			g.DrawLine(SharedPen, rect.Right, rect.Bottom, rect.Left, rect.Bottom);
		}
		/// <summary>
		/// Releases the text format.
		/// </summary>
		protected override void PerformDispose()
		{
			m_TextFormat.Dispose();
			base.PerformDispose();
		}
		#endregion

		#region Fields
		/// <summary>
		/// A pen any renderer may use for a moment; set its colour before drawing.
		/// </summary>
		public static readonly Pen SharedPen = new Pen(Color.Black);
		/// <summary>
		/// The palette the renderer draws with.
		/// </summary>
		public NPalette m_Palette;
		/// <summary>
		/// The format of the text the renderer draws.
		/// </summary>
		protected internal StringFormat m_TextFormat;
		#endregion
	}
}
