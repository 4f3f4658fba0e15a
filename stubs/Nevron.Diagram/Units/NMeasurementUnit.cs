// Stand-in for outside code: the measurement units, measurement systems and the unit converter
// of the outside Nevron.GraphicsCore namespace, written from what the project's code calls.
using System;
using System.Drawing;

namespace Nevron.GraphicsCore
{
	#region NMeasurementUnit

	/// <summary>
	/// A unit of length. Units are compared by value, because a deserialized unit is a new instance.
	/// </summary>
	[Serializable]
	public abstract partial class NMeasurementUnit
	{
		#region Constructors

		/// <summary>
		/// Creates a unit with the given name, abbreviation and size in inches.
		/// </summary>
		protected NMeasurementUnit(string name, string abbreviation, double scaleToInch)
		{
			m_Name = name;
			m_Abbreviation = abbreviation;
			m_ScaleToInch = scaleToInch;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the name of the unit (e.g. "Millimeter").
		/// </summary>
		public string Name
		{
			get
			{
				return m_Name;
			}
		}
		/// <summary>
		/// Gets the abbreviation of the unit (e.g. "mm").
		/// </summary>
		public string Abbreviation
		{
			get
			{
				return m_Abbreviation;
			}
		}
		/// <summary>
		/// Gets how many inches one unit is.
		/// </summary>
		public double ScaleToInch
		{
			get
			{
				return m_ScaleToInch;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Converts a value in this unit to inches at the given resolution.
		/// </summary>
		public virtual double ToInches(double value, float dpi)
		{
			return value * m_ScaleToInch;
		}
		/// <summary>
		/// Converts a value in inches to this unit at the given resolution.
		/// </summary>
		public virtual double FromInches(double inches, float dpi)
		{
			return inches / m_ScaleToInch;
		}
		/// <summary>
		/// Units are equal when they are of the same kind, name and size.
		/// </summary>
		public override bool Equals(object obj)
		{
			NMeasurementUnit unit = obj as NMeasurementUnit;
			if (unit == null)
				return false;
			return unit.GetType() == GetType() && unit.m_Name == m_Name && unit.m_ScaleToInch == m_ScaleToInch;
		}
		/// <summary>
		/// Hash code of the unit name.
		/// </summary>
		public override int GetHashCode()
		{
			return m_Name == null ? 0 : m_Name.GetHashCode();
		}
		/// <summary>
		/// Returns the name of the unit.
		/// </summary>
		public override string ToString()
		{
			return m_Name;
		}

		#endregion

		#region Fields

		private string m_Name;
		private string m_Abbreviation;
		private double m_ScaleToInch;

		#endregion
	}

	#endregion

	#region NGraphicsUnit

	/// <summary>
	/// A device unit; the pixel size depends on the resolution of the conversion.
	/// </summary>
	[Serializable]
	public partial class NGraphicsUnit : NMeasurementUnit
	{
		/// <summary>
		/// Creates a graphics unit.
		/// </summary>
		public NGraphicsUnit(string name, string abbreviation)
			: base(name, abbreviation, 1.0 / 96.0)
		{
		}

		/// <summary>
		/// Pixels to inches at the given resolution.
		/// </summary>
		public override double ToInches(double value, float dpi)
		{
			return value / dpi;
		}
		/// <summary>
		/// Inches to pixels at the given resolution.
		/// </summary>
		public override double FromInches(double inches, float dpi)
		{
			return inches * dpi;
		}

		/// <summary>
		/// The pixel unit.
		/// </summary>
		public static readonly NGraphicsUnit Pixel = new NGraphicsUnit("Pixel", "px");
	}

	#endregion

	#region NMetricUnit

	/// <summary>
	/// A unit of the metric system.
	/// </summary>
	[Serializable]
	public partial class NMetricUnit : NMeasurementUnit
	{
		/// <summary>
		/// Creates a metric unit of the given size in millimetres.
		/// </summary>
		public NMetricUnit(string name, string abbreviation, double millimeters)
			: base(name, abbreviation, millimeters / 25.4)
		{
		}

		/// <summary>
		/// The micrometre.
		/// </summary>
		public static readonly NMetricUnit Micrometer = new NMetricUnit("Micrometer", "um", 0.001);
		/// <summary>
		/// The millimetre.
		/// </summary>
		public static readonly NMetricUnit Millimeter = new NMetricUnit("Millimeter", "mm", 1);
		/// <summary>
		/// The centimetre.
		/// </summary>
		public static readonly NMetricUnit Centimeter = new NMetricUnit("Centimeter", "cm", 10);
		/// <summary>
		/// The metre.
		/// </summary>
		public static readonly NMetricUnit Meter = new NMetricUnit("Meter", "m", 1000);
	}

	#endregion

	#region NEnglishUnit

	/// <summary>
	/// A unit of the English system.
	/// </summary>
	[Serializable]
	public partial class NEnglishUnit : NMeasurementUnit
	{
		/// <summary>
		/// Creates an English unit of the given size in inches.
		/// </summary>
		public NEnglishUnit(string name, string abbreviation, double inches)
			: base(name, abbreviation, inches)
		{
		}

		/// <summary>
		/// The inch.
		/// </summary>
		public static readonly NInchEnglishUnit Inch = new NInchEnglishUnit();
		/// <summary>
		/// The foot.
		/// </summary>
		public static readonly NEnglishUnit Foot = new NEnglishUnit("Foot", "ft", 12);
	}

	/// <summary>
	/// The inch.
	/// </summary>
	[Serializable]
	public partial class NInchEnglishUnit : NEnglishUnit
	{
		/// <summary>
		/// Creates the inch unit.
		/// </summary>
		public NInchEnglishUnit()
			: base("Inch", "in", 1)
		{
		}
	}

	#endregion

	#region NMeasurementSystem

	/// <summary>
	/// A named list of units ("Metric", "English").
	/// </summary>
	[Serializable]
	public partial class NMeasurementSystem
	{
		/// <summary>
		/// Creates a measurement system.
		/// </summary>
		public NMeasurementSystem(string name, NMeasurementUnit[] units)
		{
			m_Name = name;
			m_MeasurementUnits = units;
		}

		/// <summary>
		/// Gets the name of the system.
		/// </summary>
		public string Name
		{
			get
			{
				return m_Name;
			}
		}
		/// <summary>
		/// Gets the units of the system.
		/// </summary>
		public NMeasurementUnit[] MeasurementUnits
		{
			get
			{
				return m_MeasurementUnits;
			}
		}

		private string m_Name;
		private NMeasurementUnit[] m_MeasurementUnits;
	}

	#endregion

	#region NMeasurementSystemManager

	/// <summary>
	/// Holds the known measurement systems and the default unit.
	/// </summary>
	[Serializable]
	public partial class NMeasurementSystemManager
	{
		/// <summary>
		/// Creates a manager with the metric and English systems; the default unit is the millimetre.
		/// </summary>
		public NMeasurementSystemManager()
		{
			m_Systems = new NMeasurementSystem[]
			{
				new NMeasurementSystem("Metric", new NMeasurementUnit[] { NMetricUnit.Micrometer, NMetricUnit.Millimeter, NMetricUnit.Centimeter, NMetricUnit.Meter }),
				new NMeasurementSystem("English", new NMeasurementUnit[] { NEnglishUnit.Inch, NEnglishUnit.Foot })
			};
			m_DefaultMeasurementUnit = NMetricUnit.Millimeter;
		}

		/// <summary>
		/// Returns the system of that name (case-insensitive), or null.
		/// </summary>
		public NMeasurementSystem GetMeasurementSystemFromName(string name)
		{
			foreach (NMeasurementSystem system in m_Systems)
			{
				if (string.Equals(system.Name, name, StringComparison.OrdinalIgnoreCase))
					return system;
			}
			return null;
		}

		/// <summary>
		/// Gets or sets the default measurement unit.
		/// </summary>
		public NMeasurementUnit DefaultMeasurementUnit
		{
			get
			{
				return m_DefaultMeasurementUnit;
			}
			set
			{
				m_DefaultMeasurementUnit = value;
			}
		}

		/// <summary>
		/// The shared default manager.
		/// </summary>
		public static readonly NMeasurementSystemManager DefaultMeasurementSystemManager = new NMeasurementSystemManager();

		private NMeasurementSystem[] m_Systems;
		private NMeasurementUnit m_DefaultMeasurementUnit;
	}

	#endregion

	#region NMeasurementUnitConverter

	/// <summary>
	/// Converts values between units at a given horizontal and vertical resolution.
	/// </summary>
	public partial class NMeasurementUnitConverter
	{
		/// <summary>
		/// Creates a converter for the given resolution in dots per inch.
		/// </summary>
		public NMeasurementUnitConverter(float dpiX, float dpiY)
		{
			m_DpiX = dpiX;
			m_DpiY = dpiY;
		}

		/// <summary>
		/// Converts a horizontal value.
		/// </summary>
		public float ConvertX(NMeasurementUnit from, NMeasurementUnit to, float value)
		{
			return Convert(from, to, value, m_DpiX);
		}
		/// <summary>
		/// Converts a vertical value.
		/// </summary>
		public float ConvertY(NMeasurementUnit from, NMeasurementUnit to, float value)
		{
			return Convert(from, to, value, m_DpiY);
		}
		/// <summary>
		/// Converts a point (X horizontally, Y vertically).
		/// </summary>
		public PointF ConvertPoint(NMeasurementUnit from, NMeasurementUnit to, PointF point)
		{
			return new PointF(ConvertX(from, to, point.X), ConvertY(from, to, point.Y));
		}

		private static float Convert(NMeasurementUnit from, NMeasurementUnit to, float value, float dpi)
		{
			if (from == null || to == null)
				throw new ArgumentNullException(from == null ? "from" : "to");
			if (from.Equals(to))
				return value;
			return (float)to.FromInches(from.ToInches(value, dpi), dpi);
		}

		private float m_DpiX;
		private float m_DpiY;
	}

	#endregion

	#region Interfaces

	/// <summary>
	/// An object with a resolution in dots per inch.
	/// </summary>
	public interface INResolution
	{
		/// <summary>
		/// Gets or sets the resolution.
		/// </summary>
		float Resolution { get; set; }
	}

	/// <summary>
	/// An object whose values are in a measurement unit.
	/// </summary>
	public interface INMeasurementUnit
	{
		/// <summary>
		/// Gets or sets the measurement unit.
		/// </summary>
		NMeasurementUnit MeasurementUnit { get; set; }
	}

	/// <summary>
	/// An object whose lengths can be converted between units.
	/// </summary>
	public interface INMeasurements
	{
		/// <summary>
		/// Converts the lengths of the object from one unit to another.
		/// </summary>
		void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to);
	}

	#endregion
}
