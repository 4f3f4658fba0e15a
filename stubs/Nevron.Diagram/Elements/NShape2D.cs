// Stand-in for outside code: the 2D shape and the graph vertex of the outside Nevron.Diagram
// namespace, written from what the project's code calls. A 2D shape wraps a geometry (any model)
// and draws it scaled into its model bounds.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region PredefinedShape2D

	/// <summary>
	/// The built-in geometries of a 2D shape.
	/// </summary>
	[Serializable]
	public enum PredefinedShape2D
	{
		/// <summary>A rectangle.</summary>
		Rectangle,
		/// <summary>A rectangle.</summary>
		Rectangle2D,
		/// <summary>An ellipse.</summary>
		Ellipse
	}

	#endregion

	#region NShape2D

	/// <summary>
	/// A shape that draws its geometry scaled into its model bounds.
	/// </summary>
	[Serializable]
	public partial class NShape2D : NShape
	{
		#region Constructors

		/// <summary>
		/// A 2D shape without a geometry, with unit model bounds.
		/// </summary>
		public NShape2D()
		{
			m_ModelRect = new RectangleF(0, 0, 1, 1);
		}
		/// <summary>
		/// A 2D shape of the given geometry, placed where the geometry is.
		/// </summary>
		public NShape2D(NModel geometry)
		{
			m_ModelRect = new RectangleF(0, 0, 1, 1);
			SetGeometry(geometry);
		}

		#endregion

		#region Geometry

		/// <summary>
		/// Gets the geometry (the same instance that was given).
		/// </summary>
		[Browsable(false)]
		public NModel Geometry
		{
			get
			{
				return m_Geometry;
			}
		}
		/// <summary>
		/// Replaces the geometry; the shape takes the new geometry's own place and size.
		/// </summary>
		public void ReplaceGeometry(NModel geometry)
		{
			SetGeometry(geometry);
			OnBoundsChanged();
		}

		private void SetGeometry(NModel geometry)
		{
			m_Geometry = geometry;
			if (geometry != null)
			{
				geometry.UpdateReferences(this);
				RectangleF bounds = geometry.Bounds;
				if (!bounds.IsEmpty || bounds.Location != PointF.Empty)
					m_ModelRect = bounds;
			}
		}
		/// <summary>
		/// The transform from the geometry's own coordinates to this shape's model space.
		/// </summary>
		protected NTransform GetGeometryTransform()
		{
			RectangleF from = m_Geometry != null ? m_Geometry.Bounds : m_ModelRect;
			float sx = from.Width == 0 ? 1 : m_ModelRect.Width / from.Width;
			float sy = from.Height == 0 ? 1 : m_ModelRect.Height / from.Height;
			float dx = from.Width == 0 ? m_ModelRect.X + m_ModelRect.Width / 2 - from.X : m_ModelRect.X - from.X * sx;
			float dy = from.Height == 0 ? m_ModelRect.Y + m_ModelRect.Height / 2 - from.Y : m_ModelRect.Y - from.Y * sy;
			return new NTransform(sx, 0, 0, sy, dx, dy);
		}
		/// <summary>
		/// Gets the points of the geometry in the scene (the corners of the model bounds when the
		/// geometry has no points).
		/// </summary>
		public virtual PointF[] Points
		{
			get
			{
				PointF[] points = PointsOf(m_Geometry);
				if (points == null)
					points = Corners(m_ModelRect);
				else
					points = GetGeometryTransform().TransformPoints(points);
				return Transform.TransformPoints(points);
			}
		}

		private static PointF[] PointsOf(NModel model)
		{
			if (model is NPrimitiveShape)
				return ((NPrimitiveShape)model).Points;
			if (model is NShape2D)
				return ((NShape2D)model).Points;
			NGeometryComposite composite = model as NGeometryComposite;
			if (composite == null || composite.ChildrenCount(null) == 0)
				return null;
			ArrayList points = new ArrayList();
			foreach (INNode child in composite.Children(null))
			{
				PointF[] childPoints = child is NModel ? PointsOf((NModel)child) : null;
				if (childPoints != null)
					points.AddRange(childPoints);
			}
			return composite.Transform.TransformPoints((PointF[])points.ToArray(typeof(PointF)));
		}

		#endregion

		#region Model bounds

		/// <summary>
		/// Gets the unrotated bounds of the shape.
		/// </summary>
		public override RectangleF ModelBounds
		{
			get
			{
				return m_ModelRect;
			}
		}
		/// <summary>
		/// Sets the unrotated bounds of the shape.
		/// </summary>
		protected override void SetModelBounds(RectangleF bounds)
		{
			m_ModelRect = bounds;
		}

		#endregion

		#region Painting and hit testing

		/// <summary>
		/// The geometry's outline in the scene (the rotated model bounds without a geometry).
		/// </summary>
		public override GraphicsPath GetScenePath()
		{
			if (m_Geometry == null)
				return base.GetScenePath();
			GraphicsPath path = m_Geometry.GetScenePath();
			NTransform transform = GetGeometryTransform();
			transform.Append(Transform);
			using (Matrix matrix = transform.ToMatrix())
				path.Transform(matrix);
			return path;
		}
		/// <summary>
		/// Inside the rotated model bounds.
		/// </summary>
		public override bool HitTest(PointF point, float tolerance)
		{
			using (GraphicsPath path = base.GetScenePath())
			{
				using (Pen pen = new Pen(Color.Black, Math.Max(tolerance * 2, 0.01f)))
					return path.IsVisible(point) || path.IsOutlineVisible(point, pen);
			}
		}
		/// <summary>
		/// Paints the geometry through this shape's transform, with this style as its fallback.
		/// </summary>
		protected override void PaintShape(NPaintContext context)
		{
			if (m_Geometry == null)
			{
				base.PaintShape(context);
				return;
			}
			context.PushTransform(Transform);
			context.PushTransform(GetGeometryTransform());
			context.PushStyle(Style);
			try
			{
				m_Geometry.Paint(context);
			}
			finally
			{
				context.PopStyle();
				context.PopTransform();
				context.PopTransform();
			}
		}

		#endregion

		#region Overrides

		/// <summary>
		/// The geometry belongs to the shape too.
		/// </summary>
		protected override NDiagramElement[] GetOwnedElements()
		{
			NDiagramElement[] owned = base.GetOwnedElements();
			if (m_Geometry == null)
				return owned;
			NDiagramElement[] all = new NDiagramElement[owned.Length + 1];
			owned.CopyTo(all, 0);
			all[owned.Length] = m_Geometry;
			return all;
		}

		#endregion

		#region Fields

		private RectangleF m_ModelRect;
		private NModel m_Geometry;

		#endregion
	}

	#endregion

	#region NGraphVertex

	/// <summary>
	/// A 2D shape that edges can connect; it starts with one default label.
	/// </summary>
	[Serializable]
	public partial class NGraphVertex : NShape2D, INGraphVertex, INEntityItem
	{
		#region Constructors

		/// <summary>
		/// A rectangle.
		/// </summary>
		public NGraphVertex()
			: this(PredefinedShape2D.Rectangle)
		{
		}
		/// <summary>
		/// A built-in geometry (unit size at the origin) with a centre port and four rotated-bounds
		/// ports (1 top, 2 right, 3 bottom, 4 left) and one default label.
		/// </summary>
		public NGraphVertex(PredefinedShape2D shape)
			: base(CreatePredefinedGeometry(shape))
		{
			Ports.AddChild(new NRotatedBoundsPort(0.5f, 0.5f));
			Ports.AddChild(new NRotatedBoundsPort(0.5f, 0f));
			Ports.AddChild(new NRotatedBoundsPort(1f, 0.5f));
			Ports.AddChild(new NRotatedBoundsPort(0.5f, 1f));
			Ports.AddChild(new NRotatedBoundsPort(0f, 0.5f));
			AddDefaultLabel();
		}
		/// <summary>
		/// A vertex of the given geometry, placed where the geometry is, with one default label.
		/// </summary>
		public NGraphVertex(NModel geometry)
			: base(geometry)
		{
			AddDefaultLabel();
		}

		private void AddDefaultLabel()
		{
			NLabel label = CreateDefaultLabel();
			Labels.AddChild(label);
			Labels.DefaultLabelUniqueId = label.UniqueId;
		}
		private static NModel CreatePredefinedGeometry(PredefinedShape2D shape)
		{
			if (shape == PredefinedShape2D.Ellipse)
			{
				using (GraphicsPath path = new GraphicsPath())
				{
					path.AddEllipse(0, 0, 1, 1);
					return new NCustomFilledPath(path);
				}
			}
			return new NRectangle(0, 0, 1, 1);
		}

		#endregion

		#region Graph

		/// <summary>
		/// Gets the edges that start here.
		/// </summary>
		[Browsable(false)]
		public NNodeList OutgoingEdges
		{
			get
			{
				return EdgesWhere(true);
			}
		}
		/// <summary>
		/// Gets the edges that end here.
		/// </summary>
		[Browsable(false)]
		public NNodeList IncomingEdges
		{
			get
			{
				return EdgesWhere(false);
			}
		}
		/// <summary>
		/// Gets the distinct targets of the outgoing edges.
		/// </summary>
		[Browsable(false)]
		public NNodeList SuccessorVertices
		{
			get
			{
				NNodeList list = new NNodeList();
				foreach (NGraphEdge edge in OutgoingEdges)
				{
					if (edge.ToVertex != null)
						list.AddNoDublicates(edge.ToVertex);
				}
				return list;
			}
		}
		/// <summary>
		/// Gets the distinct sources of the incoming edges.
		/// </summary>
		[Browsable(false)]
		public NNodeList PredecessorVertices
		{
			get
			{
				NNodeList list = new NNodeList();
				foreach (NGraphEdge edge in IncomingEdges)
				{
					if (edge.FromVertex != null)
						list.AddNoDublicates(edge.FromVertex);
				}
				return list;
			}
		}
		/// <summary>
		/// Gets the distinct predecessors and successors.
		/// </summary>
		[Browsable(false)]
		public NNodeList NeighbourVertices
		{
			get
			{
				NNodeList list = PredecessorVertices;
				list.AddRangeNoDublicates(SuccessorVertices);
				return list;
			}
		}

		private NNodeList EdgesWhere(bool outgoing)
		{
			NNodeList list = new NNodeList();
			if (m_Edges == null)
				return list;
			foreach (NGraphEdge edge in m_Edges)
			{
				if ((outgoing ? edge.FromVertex : edge.ToVertex) == this)
					list.Add(edge);
			}
			return list;
		}
		internal void AttachEdge(NGraphEdge edge)
		{
			if (m_Edges == null)
				m_Edges = new ArrayList();
			if (!m_Edges.Contains(edge))
				m_Edges.Add(edge);
		}
		internal void DetachEdge(NGraphEdge edge)
		{
			if (m_Edges != null && edge.FromVertex != this && edge.ToVertex != this)
				m_Edges.Remove(edge);
		}

		#endregion

		#region INEntityItem

		/// <summary>
		/// Gets or sets whether moving the vertex leaves its edges alone.
		/// </summary>
		[Browsable(false)]
		public bool LockEntityUpdate
		{
			get
			{
				return m_LockEntityUpdate;
			}
			set
			{
				m_LockEntityUpdate = value;
			}
		}
		/// <summary>
		/// Re-glues the edges of the vertex.
		/// </summary>
		public void StartEntityUpdate(object context)
		{
			foreach (NGraphEdge edge in OutgoingEdges)
				edge.StartEntityUpdate(context);
			foreach (NGraphEdge edge in IncomingEdges)
				edge.StartEntityUpdate(context);
		}
		/// <summary>
		/// The edges follow a moved vertex unless LockEntityUpdate is set.
		/// </summary>
		protected override void OnModelBoundsChanged(RectangleF oldModelBounds, RectangleF newModelBounds)
		{
			base.OnModelBoundsChanged(oldModelBounds, newModelBounds);
			if (!m_LockEntityUpdate)
				StartEntityUpdate(null);
		}

		#endregion

		#region Fields

		private ArrayList m_Edges;
		private bool m_LockEntityUpdate;

		#endregion
	}

	#endregion
}
