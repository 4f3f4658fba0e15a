// Stand-in for outside code: the element style and arrowhead style of the outside Nevron.Diagram
// namespace, written from what the project's code calls.
using System;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region ArrowheadShape

	/// <summary>
	/// The shape of an arrowhead; None (0) draws nothing.
	/// </summary>
	[Serializable]
	public enum ArrowheadShape
	{
		/// <summary>No arrowhead.</summary>
		None = 0,
		/// <summary>A filled triangle.</summary>
		Triangle,
		/// <summary>A closed arrow.</summary>
		ClosedArrow,
		/// <summary>An open arrow.</summary>
		OpenArrow,
		/// <summary>A circle.</summary>
		Circle,
		/// <summary>A square.</summary>
		Square
	}

	#endregion

	#region NStyle

	/// <summary>
	/// The style of an element. Parts left null are taken from the parent or document style when
	/// drawing; setters keep the given instance.
	/// </summary>
	[Serializable]
	public partial class NStyle : NAttribute
	{
		#region Constructors

		/// <summary>
		/// A style with no parts set.
		/// </summary>
		public NStyle()
		{
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the stroke.
		/// </summary>
		public NStrokeStyle StrokeStyle
		{
			get
			{
				return m_StrokeStyle;
			}
			set
			{
				m_StrokeStyle = value;
				Attach(value);
			}
		}
		/// <summary>
		/// Gets or sets the fill.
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
				Attach(value);
			}
		}
		/// <summary>
		/// Gets or sets the text style.
		/// </summary>
		public NTextStyle TextStyle
		{
			get
			{
				return m_TextStyle;
			}
			set
			{
				m_TextStyle = value;
				Attach(value);
			}
		}
		/// <summary>
		/// Gets or sets the arrowhead at the start of open paths.
		/// </summary>
		public NArrowheadStyle StartArrowheadStyle
		{
			get
			{
				return m_StartArrowheadStyle;
			}
			set
			{
				m_StartArrowheadStyle = value;
				Attach(value);
			}
		}
		/// <summary>
		/// Gets or sets the arrowhead at the end of open paths.
		/// </summary>
		public NArrowheadStyle EndArrowheadStyle
		{
			get
			{
				return m_EndArrowheadStyle;
			}
			set
			{
				m_EndArrowheadStyle = value;
				Attach(value);
			}
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Passes the provider on to the parts.
		/// </summary>
		public override void UpdateReferences(INReferenceProvider provider)
		{
			base.UpdateReferences(provider);
			Attach(m_StrokeStyle);
			Attach(m_FillStyle);
			Attach(m_TextStyle);
			Attach(m_StartArrowheadStyle);
			Attach(m_EndArrowheadStyle);
		}

		#endregion

		#region Implementation

		private void Attach(NAttribute part)
		{
			if (part != null && GetReferenceProvider() != null)
				part.UpdateReferences(this);
		}

		#endregion

		#region Fields

		private NStrokeStyle m_StrokeStyle;
		private NFillStyle m_FillStyle;
		private NTextStyle m_TextStyle;
		private NArrowheadStyle m_StartArrowheadStyle;
		private NArrowheadStyle m_EndArrowheadStyle;

		#endregion
	}

	#endregion

	#region NArrowheadStyle

	/// <summary>
	/// An arrowhead: shape (or the name of a custom stencil shape), size, fill and stroke.
	/// </summary>
	[Serializable]
	public partial class NArrowheadStyle : NAttribute
	{
		#region Constructors

		/// <summary>
		/// No arrowhead.
		/// </summary>
		public NArrowheadStyle()
			: this(ArrowheadShape.None, "", new NSize(5, 5), null, null)
		{
		}
		/// <summary>
		/// An arrowhead of the given shape, name, size, fill and stroke (instances are kept).
		/// </summary>
		public NArrowheadStyle(ArrowheadShape shape, string name, NSize size, NFillStyle fillStyle, NStrokeStyle strokeStyle)
		{
			m_Shape = shape;
			m_Name = name;
			m_Size = size;
			m_FillStyle = fillStyle;
			m_StrokeStyle = strokeStyle;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the shape.
		/// </summary>
		public ArrowheadShape Shape
		{
			get
			{
				return m_Shape;
			}
			set
			{
				m_Shape = value;
			}
		}
		/// <summary>
		/// Gets or sets the name of a custom arrowhead shape in the document's arrowhead stencil.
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
		/// Gets or sets the size.
		/// </summary>
		public NSize Size
		{
			get
			{
				return m_Size;
			}
			set
			{
				m_Size = value;
			}
		}
		/// <summary>
		/// Gets or sets the fill.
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
		/// Gets or sets the stroke.
		/// </summary>
		public NStrokeStyle StrokeStyle
		{
			get
			{
				return m_StrokeStyle;
			}
			set
			{
				m_StrokeStyle = value;
			}
		}

		#endregion

		#region Fields

		private ArrowheadShape m_Shape;
		private string m_Name;
		private NSize m_Size;
		private NFillStyle m_FillStyle;
		private NStrokeStyle m_StrokeStyle;

		#endregion
	}

	#endregion
}
