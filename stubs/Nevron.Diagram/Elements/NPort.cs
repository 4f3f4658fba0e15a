// Stand-in for outside code: the ports and port collections of the outside Nevron.Diagram
// namespace, written from what the project's code calls. A port is a point of its shape that
// follows the shape when it moves, scales or rotates.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Dom;

namespace Nevron.Diagram
{
	#region NPort

	/// <summary>
	/// A point of a shape, given in the shape's model space.
	/// </summary>
	[Serializable]
	public partial class NPort : NDiagramElement
	{
		/// <summary>
		/// A port at (0,0).
		/// </summary>
		public NPort()
		{
		}
		/// <summary>
		/// A port at a point of the shape's model space (the space of Center and ModelBounds).
		/// </summary>
		public NPort(PointF point)
		{
			m_ModelPoint = point;
		}

		/// <summary>
		/// Gets the shape the port belongs to, or null.
		/// </summary>
		[Browsable(false)]
		public NModel Shape
		{
			get
			{
				INNode collection = ParentNode;
				return collection == null ? null : collection.ParentNode as NModel;
			}
		}
		/// <summary>
		/// Gets or sets the point in the shape's model space.
		/// </summary>
		public PointF ModelPoint
		{
			get
			{
				return m_ModelPoint;
			}
			set
			{
				m_ModelPoint = value;
			}
		}
		/// <summary>
		/// Gets the current position in the scene.
		/// </summary>
		[Browsable(false)]
		public PointF Center
		{
			get
			{
				NModel shape = Shape;
				PointF point = GetModelPoint(shape);
				return shape == null ? point : shape.Transform.TransformPoint(point);
			}
		}
		/// <summary>
		/// The point in the model space of the shape.
		/// </summary>
		protected virtual PointF GetModelPoint(NModel shape)
		{
			return m_ModelPoint;
		}
		/// <summary>
		/// Moves the point with the shape's model bounds.
		/// </summary>
		internal virtual void MapModelPoint(RectangleF oldModelBounds, RectangleF newModelBounds)
		{
			m_ModelPoint = NModel.MapPoint(m_ModelPoint, oldModelBounds, newModelBounds);
		}

		private PointF m_ModelPoint;
	}

	#endregion

	#region NRotatedBoundsPort

	/// <summary>
	/// A port at a fixed place of the shape's model bounds (fractions of its width and height), so
	/// it follows the rotated bounds.
	/// </summary>
	[Serializable]
	public partial class NRotatedBoundsPort : NPort
	{
		/// <summary>
		/// A port in the centre.
		/// </summary>
		public NRotatedBoundsPort()
			: this(0.5f, 0.5f)
		{
		}
		/// <summary>
		/// A port at the given fractions of the model bounds (0,0 = top-left).
		/// </summary>
		public NRotatedBoundsPort(float fractionX, float fractionY)
		{
			m_FractionX = fractionX;
			m_FractionY = fractionY;
		}

		/// <summary>
		/// The place in the model bounds.
		/// </summary>
		protected override PointF GetModelPoint(NModel shape)
		{
			if (shape == null)
				return base.GetModelPoint(shape);
			RectangleF bounds = shape.ModelBounds;
			return new PointF(bounds.X + bounds.Width * m_FractionX, bounds.Y + bounds.Height * m_FractionY);
		}
		/// <summary>
		/// Nothing to move: the place follows the model bounds.
		/// </summary>
		internal override void MapModelPoint(RectangleF oldModelBounds, RectangleF newModelBounds)
		{
		}

		private float m_FractionX;
		private float m_FractionY;
	}

	#endregion

	#region NClosedFigurePort

	/// <summary>
	/// A port on the outline of a model, identified by the model's unique id.
	/// </summary>
	[Serializable]
	public partial class NClosedFigurePort : NPort
	{
		/// <summary>
		/// A port of the given model at a point; the flags say whether the point is absolute and
		/// whether the port accepts inbound connections.
		/// </summary>
		public NClosedFigurePort(Guid modelUniqueId, bool isAbsolute, bool isInbound, PointF point)
			: base(point)
		{
			m_ModelUniqueId = modelUniqueId;
			m_IsAbsolute = isAbsolute;
			m_IsInbound = isInbound;
		}

		/// <summary>
		/// Gets the unique id of the model the port is on.
		/// </summary>
		public Guid ModelUniqueId
		{
			get
			{
				return m_ModelUniqueId;
			}
		}
		/// <summary>
		/// Gets whether the point is absolute.
		/// </summary>
		public bool IsAbsolute
		{
			get
			{
				return m_IsAbsolute;
			}
		}
		/// <summary>
		/// Gets whether the port accepts inbound connections.
		/// </summary>
		public bool IsInbound
		{
			get
			{
				return m_IsInbound;
			}
		}

		private Guid m_ModelUniqueId;
		private bool m_IsAbsolute;
		private bool m_IsInbound;
	}

	#endregion

	#region NPortCollection

	/// <summary>
	/// The ports of a shape.
	/// </summary>
	[Serializable]
	public partial class NPortCollection : NDiagramElement, INElementComposite
	{
		/// <summary>
		/// An empty collection.
		/// </summary>
		public NPortCollection()
		{
			CreateChildrenImpl();
		}

		/// <summary>
		/// Gets a new list of the ports.
		/// </summary>
		[Browsable(false)]
		public NNodeList Nodes
		{
			get
			{
				return Children(null);
			}
		}
	}

	#endregion
}
