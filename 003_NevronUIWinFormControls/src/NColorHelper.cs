using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Colour arithmetic.
	/// </summary>
	public static class NColorHelper
	{
		/// <summary>
		/// Blends two colours: alpha 0 gives the first, 255 the second.
		/// </summary>
		public static Color CalculateColor(Color front, Color back, int alpha)
		{
			alpha = Math.Max(0, Math.Min(255, alpha));
			return Color.FromArgb(
				(front.R * (255 - alpha) + back.R * alpha) / 255,
				(front.G * (255 - alpha) + back.G * alpha) / 255,
				(front.B * (255 - alpha) + back.B * alpha) / 255);
		}
		/// <summary>
		/// Interpolates between two colours: 0 gives the first, 1 the second.
		/// </summary>
		public static Color InterpolateColors(Color color1, Color color2, float ratio)
		{
			ratio = Math.Max(0f, Math.Min(1f, ratio));
			return Color.FromArgb(
				(int)(color1.A + (color2.A - color1.A) * ratio),
				(int)(color1.R + (color2.R - color1.R) * ratio),
				(int)(color1.G + (color2.G - color1.G) * ratio),
				(int)(color1.B + (color2.B - color1.B) * ratio));
		}
		/// <summary>
		/// Returns a dark shade of the colour.
		/// </summary>
		public static Color Dark(Color color)
		{
			return ControlPaint.Dark(color);
		}
		/// <summary>
		/// Returns the lightest shade of the colour.
		/// </summary>
		public static Color LightLight(Color color)
		{
			return ControlPaint.LightLight(color);
		}
		/// <summary>
		/// Adds the amount to each colour channel, within 0 and 255.
		/// </summary>
		public static Color IncreaseBrightness(Color color, int amount)
		{
			return Color.FromArgb(color.A,
				Math.Max(0, Math.Min(255, color.R + amount)),
				Math.Max(0, Math.Min(255, color.G + amount)),
				Math.Max(0, Math.Min(255, color.B + amount)));
		}
		/// <summary>
		/// Compares the channels of two colours, the alpha channel too when asked.
		/// </summary>
		public static bool AreEqual(Color color1, Color color2, bool withAlpha)
		{
			if (withAlpha && color1.A != color2.A)
				return false;
			return color1.R == color2.R && color1.G == color2.G && color1.B == color2.B;
		}
	}
}
