// Stand-in for outside code: the length, size and point values and the drawing enums of the
// outside Nevron.GraphicsCore namespace, written from what the project's code calls.
using System;
using System.Drawing;

namespace Nevron.GraphicsCore
{
	#region NLength

	/// <summary>
	/// A length with an optional measurement unit (null: the unit of the context it is used in).
	/// </summary>
	[Serializable]
	public partial struct NLength
	{
		/// <summary>
		/// Creates a length without a unit.
		/// </summary>
		public NLength(float value)
		{
			Value = value;
			MeasurementUnit = null;
		}
		/// <summary>
		/// Creates a length in the given unit.
		/// </summary>
		public NLength(float value, NMeasurementUnit unit)
		{
			Value = value;
			MeasurementUnit = unit;
		}

		/// <summary>
		/// Converts the length to another unit; a length without a unit is taken to be in
		/// <paramref name="contextUnit"/>.
		/// </summary>
		public float Convert(NMeasurementUnit contextUnit, NMeasurementUnit to, float dpi)
		{
			NMeasurementUnit from = MeasurementUnit != null ? MeasurementUnit : contextUnit;
			if (from == null || to == null)
				return Value;
			return new NMeasurementUnitConverter(dpi, dpi).ConvertX(from, to, Value);
		}

		/// <summary>
		/// The number as given.
		/// </summary>
		public float Value;
		/// <summary>
		/// The unit of the value, or null.
		/// </summary>
		public NMeasurementUnit MeasurementUnit;
	}

	#endregion

	#region NSize

	/// <summary>
	/// A width and height.
	/// </summary>
	[Serializable]
	public partial struct NSize
	{
		/// <summary>
		/// Creates a size.
		/// </summary>
		public NSize(float width, float height)
		{
			Width = width;
			Height = height;
		}

		/// <summary>
		/// The width.
		/// </summary>
		public float Width;
		/// <summary>
		/// The height.
		/// </summary>
		public float Height;
	}

	#endregion

	#region NPoint

	/// <summary>
	/// A point (used for offsets).
	/// </summary>
	[Serializable]
	public partial struct NPoint
	{
		/// <summary>
		/// Creates a point.
		/// </summary>
		public NPoint(float x, float y)
		{
			X = x;
			Y = y;
		}

		/// <summary>
		/// The X coordinate.
		/// </summary>
		public float X;
		/// <summary>
		/// The Y coordinate.
		/// </summary>
		public float Y;
	}

	#endregion

	#region Enums

	/// <summary>
	/// A 16-bit on/off dash mask of a stroke (bit 15 first).
	/// </summary>
	[Serializable]
	public enum LinePattern
	{
		/// <summary>Solid line.</summary>
		Solid = 0xFFFF,
		/// <summary>Dashes.</summary>
		Dash = 0xF0F0,
		/// <summary>Dots.</summary>
		Dot = 0xAAAA,
		/// <summary>Dash and dot.</summary>
		DashDot = 0xFE10,
		/// <summary>Long dashes.</summary>
		LongDash = 0xFF00
	}

	/// <summary>
	/// The kind of a fill style.
	/// </summary>
	[Serializable]
	public enum FillStyleType
	{
		/// <summary>A solid colour.</summary>
		Color,
		/// <summary>An image.</summary>
		Image
	}

	/// <summary>
	/// How an image is laid out in the filled area.
	/// </summary>
	[Serializable]
	public enum MapLayout
	{
		/// <summary>At its own size from the top-left corner.</summary>
		Original,
		/// <summary>At its own size in the centre.</summary>
		Centered,
		/// <summary>Stretched to the area.</summary>
		Stretched
	}

	/// <summary>
	/// How a texture is mapped onto a shape.
	/// </summary>
	[Serializable]
	public enum MapMode
	{
		/// <summary>Laid out per MapLayout.</summary>
		Tiled,
		/// <summary>Stretched to the shape.</summary>
		RubberSheet
	}

	#endregion
}
