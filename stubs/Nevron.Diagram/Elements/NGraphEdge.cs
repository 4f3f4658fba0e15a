// Stand-in for outside code: the graph edges of the outside Nevron.Diagram namespace, written from
// what the project's code calls. An edge is a polyline that may join two vertices; it re-glues
// its ends to their centres and reroutes as a straight line (a loop for self-loops).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.Dom;

namespace Nevron.Diagram
{
	#region Enums

	/// <summary>
	/// The route of a routable edge.
	/// </summary>
	[Serializable]
	public enum RoutableEdgeType
	{
		/// <summary>Straight segments.</summary>
		Polyline,
		/// <summary>Horizontal and vertical segments.</summary>
		PolylineManhattan
	}

	/// <summary>
	/// When a routable edge is rerouted.
	/// </summary>
	[Serializable]
	public enum RerouteMode
	{
		/// <summary>Never automatically.</summary>
		Never,
		/// <summary>As the document says.</summary>
		ByDocument,
		/// <summary>Always.</summary>
		Always
	}

	/// <summary>
	/// What an edge draws bridges over.
	/// </summary>
	[Serializable]
	public enum BridgeTargets
	{
		/// <summary>No bridges.</summary>
		None,
		/// <summary>Over other edges.</summary>
		Edges
	}

	#endregion

	#region NGraphEdge

	/// <summary>
	/// A polyline edge that may join a start vertex and an end vertex.
	/// </summary>
	[Serializable]
	public partial class NGraphEdge : NPrimitiveShape, INRoute, INReflexiveRoute, INEntityItem
	{
		#region Constructors

		/// <summary>
		/// An unconnected edge without points.
		/// </summary>
		public NGraphEdge()
			: base(null)
		{
		}

		#endregion

		#region Connection

		/// <summary>
		/// Gets or sets the vertex the edge starts from (null: none).
		/// </summary>
		[Browsable(false)]
		public NGraphVertex FromVertex
		{
			get
			{
				return m_FromVertex;
			}
			set
			{
				NGraphVertex old = m_FromVertex;
				m_FromVertex = value;
				if (old != null)
					old.DetachEdge(this);
				if (value != null)
					value.AttachEdge(this);
				if (!m_LockEntityUpdate)
					StartEntityUpdate(null);
			}
		}
		/// <summary>
		/// Gets or sets the vertex the edge ends at (null: none).
		/// </summary>
		[Browsable(false)]
		public NGraphVertex ToVertex
		{
			get
			{
				return m_ToVertex;
			}
			set
			{
				NGraphVertex old = m_ToVertex;
				m_ToVertex = value;
				if (old != null)
					old.DetachEdge(this);
				if (value != null)
					value.AttachEdge(this);
				if (!m_LockEntityUpdate)
					StartEntityUpdate(null);
			}
		}
		/// <summary>
		/// Gets or sets whether vertex moves leave the edge alone.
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
		/// Glues the ends to the centres of the joined vertices (a self-loop is rerouted).
		/// </summary>
		public void StartEntityUpdate(object context)
		{
			if (m_FromVertex != null && m_FromVertex == m_ToVertex)
			{
				RerouteReflexively();
				return;
			}
			if (m_FromVertex != null)
				StartPoint = m_FromVertex.Center;
			if (m_ToVertex != null)
				EndPoint = m_ToVertex.Center;
		}
		/// <summary>
		/// Makes the edge a straight line between its ends.
		/// </summary>
		public void Reroute()
		{
			PointF start = m_FromVertex != null ? m_FromVertex.Center : StartPoint;
			PointF end = m_ToVertex != null ? m_ToVertex.Center : EndPoint;
			if (m_FromVertex != null && m_FromVertex == m_ToVertex)
			{
				RerouteReflexively();
				return;
			}
			Points = new PointF[] { start, end };
		}
		/// <summary>
		/// Makes the edge a loop over the top-right corner of its vertex.
		/// </summary>
		public void RerouteReflexively()
		{
			NGraphVertex vertex = m_FromVertex != null ? m_FromVertex : m_ToVertex;
			if (vertex == null)
				return;
			RectangleF bounds = vertex.Bounds;
			float size = Math.Max(Math.Min(bounds.Width, bounds.Height) / 2, 1);
			PointF top = new PointF(bounds.X + bounds.Width * 0.75f, bounds.Top);
			PointF right = new PointF(bounds.Right, bounds.Y + bounds.Height * 0.25f);
			Points = new PointF[] { top, new PointF(top.X, top.Y - size), new PointF(right.X + size, top.Y - size), new PointF(right.X + size, right.Y), right };
		}

		#endregion

		#region Geometry

		/// <summary>
		/// The polyline.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			if (m_ModelPoints.Length == 1)
				path.AddLine(m_ModelPoints[0], m_ModelPoints[0]);
			else
				path.AddLines(m_ModelPoints);
		}
		/// <summary>
		/// An edge's default label sits in the middle of the edge.
		/// </summary>
		protected override NLabel CreateDefaultLabel()
		{
			return new NLogicalLineLabel("", UniqueId, 50, true, false);
		}

		#endregion

		#region Fields

		[NonSerialized]
		private NGraphVertex m_FromVertex;
		[NonSerialized]
		private NGraphVertex m_ToVertex;
		private bool m_LockEntityUpdate;

		#endregion
	}

	#endregion

	#region NRoutableGraphEdge

	/// <summary>
	/// An edge with a route type and reroute mode.
	/// </summary>
	[Serializable]
	public partial class NRoutableGraphEdge : NGraphEdge
	{
		/// <summary>
		/// A polyline edge that is never rerouted automatically.
		/// </summary>
		public NRoutableGraphEdge()
			: this(RoutableEdgeType.Polyline, RerouteMode.Never)
		{
		}
		/// <summary>
		/// An edge of the given route type and reroute mode.
		/// </summary>
		public NRoutableGraphEdge(RoutableEdgeType type, RerouteMode rerouteMode)
		{
			m_RoutableEdgeType = type;
			m_RerouteMode = rerouteMode;
			m_BridgeTargets = BridgeTargets.None;
		}

		/// <summary>
		/// Gets or sets the route type.
		/// </summary>
		public RoutableEdgeType RoutableEdgeType
		{
			get
			{
				return m_RoutableEdgeType;
			}
			set
			{
				m_RoutableEdgeType = value;
			}
		}
		/// <summary>
		/// Gets or sets when the edge is rerouted.
		/// </summary>
		public RerouteMode RerouteMode
		{
			get
			{
				return m_RerouteMode;
			}
			set
			{
				m_RerouteMode = value;
			}
		}
		/// <summary>
		/// Gets or sets what the edge draws bridges over.
		/// </summary>
		public BridgeTargets BridgeTargets
		{
			get
			{
				return m_BridgeTargets;
			}
			set
			{
				m_BridgeTargets = value;
			}
		}

		private RoutableEdgeType m_RoutableEdgeType;
		private RerouteMode m_RerouteMode;
		private BridgeTargets m_BridgeTargets;
	}

	#endregion
}
