// Stand-in for outside code: the graph interfaces, the generic graph and tree helpers and the node
// filters of the outside Nevron.Diagram namespace, written from what the layouts call.
using System;
using System.Collections;
using System.Drawing;
using Nevron.Dom;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region Interfaces

	/// <summary>
	/// A vertex of a graph.
	/// </summary>
	public interface INGraphVertex : INNode
	{
		/// <summary>
		/// Gets the distinct direct predecessors and successors.
		/// </summary>
		NNodeList NeighbourVertices { get; }
		/// <summary>
		/// Gets the distinct targets of the outgoing edges.
		/// </summary>
		NNodeList SuccessorVertices { get; }
	}

	/// <summary>
	/// An object with bounds that can be set.
	/// </summary>
	public interface INBoundable
	{
		/// <summary>
		/// Gets or sets the bounds; setting moves or resizes the object.
		/// </summary>
		RectangleF Bounds { get; set; }
	}

	/// <summary>
	/// An item whose connections follow automatic updates.
	/// </summary>
	public interface INEntityItem
	{
		/// <summary>
		/// Gets or sets whether automatic updates are suppressed.
		/// </summary>
		bool LockEntityUpdate { get; set; }
		/// <summary>
		/// Brings the item's connections up to date.
		/// </summary>
		void StartEntityUpdate(object context);
	}

	/// <summary>
	/// An item that can compute its route.
	/// </summary>
	public interface INRoute
	{
		/// <summary>
		/// Recomputes the route.
		/// </summary>
		void Reroute();
	}

	/// <summary>
	/// An item that can compute a self-loop route.
	/// </summary>
	public interface INReflexiveRoute
	{
		/// <summary>
		/// Recomputes the self-loop route.
		/// </summary>
		void RerouteReflexively();
	}

	/// <summary>
	/// Marks lines, curves and edges.
	/// </summary>
	public interface INStroke
	{
	}

	#endregion

	#region Strokes

	/// <summary>An edge is a stroke.</summary>
	public partial class NGraphEdge : INStroke { }
	/// <summary>A line is a stroke.</summary>
	public partial class NLine : INStroke { }
	/// <summary>A polyline is a stroke.</summary>
	public partial class NPolyline : INStroke { }
	/// <summary>A Bezier curve is a stroke.</summary>
	public partial class NBezierCurve : INStroke { }
	/// <summary>An arc is a stroke.</summary>
	public partial class NEllipticalArc : INStroke { }
	/// <summary>A stroke path is a stroke.</summary>
	public partial class NCustomStrokePath : INStroke { }

	#endregion

	#region NGenericGraph

	/// <summary>
	/// A connected set of vertices.
	/// </summary>
	public partial class NGenericGraph
	{
		/// <summary>
		/// A graph of the given vertices.
		/// </summary>
		public NGenericGraph(NNodeList vertices)
		{
			m_Vertices = vertices;
		}

		/// <summary>
		/// Gets the vertices.
		/// </summary>
		public NNodeList Vertices
		{
			get
			{
				return m_Vertices;
			}
		}

		/// <summary>
		/// The connected components (edges taken both ways) of the listed vertices; each also holds
		/// the vertices connected to them that are not in the list.
		/// </summary>
		public static NGenericGraph[] FromVertices(NNodeList vertices)
		{
			ArrayList graphs = new ArrayList();
			Hashtable placed = new Hashtable();
			foreach (INNode node in vertices)
			{
				INGraphVertex start = node as INGraphVertex;
				if (start == null || placed.ContainsKey(start))
					continue;
				NNodeList component = new NNodeList();
				Queue queue = new Queue();
				queue.Enqueue(start);
				placed[start] = true;
				while (queue.Count > 0)
				{
					INGraphVertex vertex = (INGraphVertex)queue.Dequeue();
					component.Add(vertex);
					foreach (INNode neighbour in vertex.NeighbourVertices)
					{
						if (neighbour is INGraphVertex && !placed.ContainsKey(neighbour))
						{
							placed[neighbour] = true;
							queue.Enqueue(neighbour);
						}
					}
				}
				graphs.Add(new NGenericGraph(component));
			}
			return (NGenericGraph[])graphs.ToArray(typeof(NGenericGraph));
		}
		/// <summary>
		/// The edges from a to b and from b to a (the self-loops when a is b).
		/// </summary>
		public static NNodeList GetEdgesBetweenVertices(INGraphVertex a, INGraphVertex b)
		{
			NNodeList list = new NNodeList();
			NGraphVertex vertex = a as NGraphVertex;
			if (vertex == null)
				return list;
			foreach (NGraphEdge edge in vertex.OutgoingEdges)
			{
				if (edge.ToVertex == b)
					list.Add(edge);
			}
			if (a != b)
			{
				foreach (NGraphEdge edge in vertex.IncomingEdges)
				{
					if (edge.FromVertex == b)
						list.Add(edge);
				}
			}
			return list;
		}
		/// <summary>
		/// The graph as a tree: one vertex without incoming edges from which every vertex is
		/// reached exactly once; otherwise null.
		/// </summary>
		public NGenericTree AsGenericTree()
		{
			INGraphVertex root = null;
			foreach (INNode node in m_Vertices)
			{
				NGraphVertex vertex = node as NGraphVertex;
				if (vertex == null)
					return null;
				if (vertex.IncomingEdges.Count == 0)
				{
					if (root != null)
						return null;
					root = vertex;
				}
			}
			if (root == null)
				return null;
			Hashtable reached = new Hashtable();
			if (!ReachesOnce(root, reached) || reached.Count != m_Vertices.Count)
				return null;
			return new NGenericTree(root, m_Vertices);
		}

		/// <summary>
		/// Walks the outgoing edges; false when a vertex is reached twice.
		/// </summary>
		internal static bool ReachesOnce(INGraphVertex start, Hashtable reached)
		{
			Stack stack = new Stack();
			stack.Push(start);
			reached[start] = true;
			while (stack.Count > 0)
			{
				NGraphVertex vertex = stack.Pop() as NGraphVertex;
				if (vertex == null)
					continue;
				foreach (NGraphEdge edge in vertex.OutgoingEdges)
				{
					INGraphVertex target = edge.ToVertex;
					if (target == null)
						continue;
					if (reached.ContainsKey(target))
						return false;
					reached[target] = true;
					stack.Push(target);
				}
			}
			return true;
		}

		private NNodeList m_Vertices;
	}

	#endregion

	#region NGenericTree

	/// <summary>
	/// A graph that is a directed tree.
	/// </summary>
	public partial class NGenericTree : NGenericGraph
	{
		/// <summary>
		/// A tree of the given root and vertices.
		/// </summary>
		public NGenericTree(INGraphVertex root, NNodeList vertices)
			: base(vertices)
		{
			m_RootVertex = root;
		}

		/// <summary>
		/// Gets the root.
		/// </summary>
		public INGraphVertex RootVertex
		{
			get
			{
				return m_RootVertex;
			}
		}
		/// <summary>
		/// Whether walking the outgoing edges from the vertex reaches no vertex twice.
		/// </summary>
		public static bool IsVertexRootOfSubTree(INGraphVertex vertex)
		{
			return vertex != null && ReachesOnce(vertex, new Hashtable());
		}

		private INGraphVertex m_RootVertex;
	}

	#endregion

	#region NFilters

	/// <summary>
	/// The node filters the layouts and labels use.
	/// </summary>
	public static partial class NFilters
	{
		/// <summary>
		/// INBoundable with finite, non-negative bounds.
		/// </summary>
		public static readonly NFilter ValidBounds = new NPredicateFilter(delegate (object obj)
		{
			INBoundable boundable = obj as INBoundable;
			if (boundable == null)
				return false;
			RectangleF bounds = boundable.Bounds;
			return IsFinite(bounds.X) && IsFinite(bounds.Y) && IsFinite(bounds.Width) && IsFinite(bounds.Height)
				&& bounds.Width >= 0 && bounds.Height >= 0;
		});
		/// <summary>
		/// Models that may move horizontally.
		/// </summary>
		public static readonly NFilter PermissionsXMoveable = new NPredicateFilter(delegate (object obj)
		{
			NModel model = obj as NModel;
			return model != null && (model.Permissions == null || model.Permissions.AllowXMove);
		});
		/// <summary>
		/// Models that may move vertically.
		/// </summary>
		public static readonly NFilter PermissionsYMoveable = new NPredicateFilter(delegate (object obj)
		{
			NModel model = obj as NModel;
			return model != null && (model.Permissions == null || model.Permissions.AllowYMove);
		});
		/// <summary>
		/// Graph vertices.
		/// </summary>
		public static readonly NFilter TypeINGraphVertex = new NPredicateFilter(delegate (object obj) { return obj is INGraphVertex; });
		/// <summary>
		/// 2D shapes.
		/// </summary>
		public static readonly NFilter TypeNShape2D = new NPredicateFilter(delegate (object obj) { return obj is NShape2D; });
		/// <summary>
		/// Strokes.
		/// </summary>
		public static readonly NFilter TypeINStroke = new NPredicateFilter(delegate (object obj) { return obj is INStroke; });
		/// <summary>
		/// Labels.
		/// </summary>
		public static readonly NFilter TypeNLabel = new NPredicateFilter(delegate (object obj) { return obj is NLabel; });

		private static bool IsFinite(float value)
		{
			return !float.IsNaN(value) && !float.IsInfinity(value);
		}
	}

	/// <summary>
	/// A filter of a predicate.
	/// </summary>
	[Serializable]
	internal class NPredicateFilter : NFilter
	{
		public NPredicateFilter(Predicate<object> predicate)
		{
			m_Predicate = predicate;
		}
		public override bool Filter(object obj)
		{
			return m_Predicate(obj);
		}

		private Predicate<object> m_Predicate;
	}

	#endregion
}
