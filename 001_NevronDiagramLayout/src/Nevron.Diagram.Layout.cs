using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Reflection;
using System.Xml.Serialization;

using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Geometry;
using Nevron.Utility;
using Nevron.Diagram;
using Nevron.Diagram.Shapes;
using Nevron.Diagram.Serialization;

namespace Nevron.Diagram.Layout
{
	#region NCluster
	public abstract class NCluster
	{
		#region Constructors
		public NCluster()
		{
		}
		#endregion

		#region Public Methods
		public abstract void Update(bool store);
		public abstract void Translate(float x, float y);
		public abstract void StartAnimation();
		public abstract void Animate(float percent);
		public abstract void EndAnimation();
		#endregion

		#region Public Methods
		/// <summary>
		/// Moves the content, not the cluster bounds, so that the content's bounding box sits at
		/// the requested anchor inside ClusterBounds. Alignment values not listed leave padding at
		/// the origin.
		/// </summary>
		public void AlignContentToClusterBounds(ContentAlignment alignment)
		{
			PointF padding = PointF.Empty;
			RectangleF contentBounds = ContentBounds;
			switch (alignment)
			{
				case ContentAlignment.BottomCenter:
					padding = new PointF(ClusterBounds.Left + (ClusterBounds.Width - contentBounds.Width) / 2, 
                                         ClusterBounds.Bottom - contentBounds.Height);
					break;
				case ContentAlignment.BottomLeft:
					padding = new PointF(ClusterBounds.Left, 
                                         ClusterBounds.Bottom - contentBounds.Height);
					break;
				case ContentAlignment.BottomRight:
					padding = new PointF(ClusterBounds.Right - contentBounds.Width, 
                                         ClusterBounds.Bottom - contentBounds.Height);
					break;
				case ContentAlignment.MiddleCenter:
					padding = new PointF(ClusterBounds.Left + (ClusterBounds.Width - contentBounds.Width) / 2, 
                                         ClusterBounds.Top + (ClusterBounds.Height - contentBounds.Height) / 2);
					break;
				case ContentAlignment.MiddleLeft:
					padding = new PointF(ClusterBounds.Left, 
                                         ClusterBounds.Top + (ClusterBounds.Height - contentBounds.Height) / 2);
					break;
				case ContentAlignment.MiddleRight:
					padding = new PointF(ClusterBounds.Right - contentBounds.Width, 
                                         ClusterBounds.Top + (ClusterBounds.Height - contentBounds.Height) / 2);
					break;
				case ContentAlignment.TopCenter:
					padding = new PointF(ClusterBounds.Left + (ClusterBounds.Width - contentBounds.Width) / 2, 
                                         ClusterBounds.Top);
					break;
				case ContentAlignment.TopLeft:
					padding = new PointF(ClusterBounds.Left, 
                                         ClusterBounds.Top );
					break;
				case ContentAlignment.TopRight:
					padding = new PointF(ClusterBounds.Right - contentBounds.Width,
                                         ClusterBounds.Top);
					break;
			}
			// The offset is relative to where the content is now, so calling this twice with the
			// same bounds does not move it further.
			Translate(padding.X - contentBounds.X, padding.Y - contentBounds.Y);
		}
		#endregion

	    #region Public Properties
		public RectangleF ClusterBounds;
		public abstract RectangleF ContentBounds{get;}
		#endregion
	}
	#endregion

	#region NGraphCluster
	public class NGraphCluster : NCluster
	{
		#region Constructors
		public NGraphCluster(NGenericGraph graph)
		{
			// VertexCount is captured once, so vertices added to the graph later are not seen by
			// any loop here.
			VertexCount = graph.Vertices.Count;
			Vertices = new NVertexClusterCollection();

			INGraphVertex vertex;
			for (int i = 0; i < VertexCount; i++)
			{
				// add a vertex cluster for every vertex
				vertex = graph.Vertices[i] as INGraphVertex;
				Vertices.Add(new NVertexCluster(vertex));
			}

			// Neighbours are resolved in a second pass because every vertex cluster must exist
			// before GetVertexByNode can find it.
			for (int i = 0; i < VertexCount; i++)
			{
		    	NVertexCluster vc = Vertices[i];
				vertex = vc.Node as INGraphVertex;

				// for the current vertex cluster iterate through the vertice's neighbours
				NNodeList vertices = vertex.NeighbourVertices;
				for(int j = 0; j < vertices.Count; j++)
				{
					// don't add this vertex as its own neighbour
					if(vertex != vertices[j])
					{
						NVertexCluster neighbourCluster = GetVertexByNode(vertices[j] as INGraphVertex);
						vc.Neighbours.Add(neighbourCluster);
					}
				}
				// NeighboursCount is cached and used as the loop bound elsewhere, so Neighbours
				// must not change without updating it.
				vc.NeighboursCount = vc.Neighbours.Count;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Linear search by reference; returns null when the node is not part of this cluster.
		/// </summary>
		public NVertexCluster GetVertexByNode(INGraphVertex node)
		{
		    for (int i = 0; i < VertexCount; i++)
		    {
		        if (Vertices[i].Node == node)
		        {
		            return Vertices[i];
		        }
		    }
			return null;
		}
		/// <summary>
		/// Each unlocked vertex center is moved to a random point in [randomArea/2, randomArea*1.5)
		/// on both axes, in 1% steps. Locked vertices keep their position.
		/// </summary>
		public void RandomizePositions(float randomArea)
		{
			Random random = new Random();

			for(int i = 0; i < VertexCount; i++)
			{
				NVertexCluster vc = Vertices[i];
				if(!vc.Locked)
				{
					float x = random.Next(100) * randomArea / 100 + randomArea / 2;
					float y = random.Next(100) * randomArea / 100 + randomArea / 2;
					vc.Translate(x - vc.Center.X, y - vc.Center.Y);
				}
			}
		}
		#endregion

		#region Public Properties
		public override RectangleF ContentBounds
		{
			get
			{
				// Empty when there are no vertices; otherwise the union of all vertex bounds,
				// starting from the first so the empty rectangle at the origin is not included.
				RectangleF bounds = RectangleF.Empty;
				for(int i = 0; i < VertexCount; i++)
				{
					if(i == 0)
						bounds = Vertices[0].Bounds;
                    else
						bounds = RectangleF.Union(bounds, Vertices[i].Bounds);
				}
				return bounds;
			}
		}
		#endregion

		#region Public Methods
		public override void Update(bool store)
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].Update(store);
		}

		public override void Translate(float x, float y)
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].Translate(x, y);
		}

		public override void Animate(float percent)
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].Animate(percent);
		}

		public override void StartAnimation()
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].StartAnimation();
		}

		public override void EndAnimation()
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].EndAnimation();
		}

		public virtual void ComputeForces(NForceDirectedLayout layout)
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].ComputeForce(layout, this);
		}

		/// <summary>
		/// Largest force magnitude on each axis, whichever way the forces point.
		/// </summary>
		public virtual PointF ComputeMaxForce()
		{
			PointF maxForce = new PointF();
			for(int i = 0; i < VertexCount; i++)
			{
				PointF force = Vertices[i].CurrentForce;
				if(Math.Abs(force.X) > maxForce.X)
					maxForce.X = Math.Abs(force.X);
				if(Math.Abs(force.Y) > maxForce.Y)
					maxForce.Y = Math.Abs(force.Y);
			}

			return maxForce;
		}

		public virtual void ApplyForces(NForceDirectedLayout layout)
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].ApplyForce(layout);
		}

		public virtual void UpdateEdges(NForceDirectedLayout layout)
		{
			for(int i = 0; i < VertexCount; i++)
				Vertices[i].UpdateEdges(layout);
		}
		#endregion

		#region Public Data
		public NVertexClusterCollection Vertices;
		public int VertexCount;
		#endregion
	}
	#endregion

	#region NNodeCluster
	public class NNodeCluster : NCluster
	{
		#region Constructors
		public NNodeCluster(INNode node)
		{
			this.Node = node;
		}
		#endregion

	    #region Public Properties
		public override RectangleF ContentBounds
		{
			get {return Bounds;}
		}
	    #endregion

		#region Public Methods
		/// <summary>
		/// true writes the cached bounds to the node; false reads the node's bounds into the cache.
		/// Translate and layout work only on the cache until Update(true) or Animate.
		/// </summary>
		public override void Update(bool store)
		{
			if(store)
				(Node as INBoundable).Bounds = Bounds;
			else
				Bounds = (Node as INBoundable).Bounds;
		}

		public override void Translate(float x, float y)
		{
			Bounds.Offset(x, y);
		}

		/// <summary>
		/// Linear interpolation from the bounds captured by StartAnimation to the target Bounds:
		/// percent 0 gives the start and 1 gives the target. Example: X from 10 to 50 at 0.25 gives
		/// 20.
		/// </summary>
		public override void Animate(float percent)
		{
			RectangleF cur = RectangleF.Empty;
			cur.X = StartNodeBounds.X + (float)(Bounds.X - StartNodeBounds.X) * percent;
			cur.Y = StartNodeBounds.Y + (float)(Bounds.Y - StartNodeBounds.Y) * percent;
			cur.Width = StartNodeBounds.Width + (float)(Bounds.Width - StartNodeBounds.Width) * percent;
			cur.Height = StartNodeBounds.Height + (float)(Bounds.Height - StartNodeBounds.Height) * percent;
			(Node as INBoundable).Bounds = cur;
		}

		/// <summary>
		/// Entity updates stay locked from StartAnimation until EndAnimation, so the two must be
		/// paired.
		/// </summary>
		public override void StartAnimation()
		{
			StartNodeBounds = (Node as INBoundable).Bounds;
			INEntityItem entityItem = Node as INEntityItem;
			if(entityItem != null)
				entityItem.LockEntityUpdate = true;
		}

		public override void EndAnimation()
		{
			INEntityItem entityItem = Node as INEntityItem;
			if(entityItem != null)
				entityItem.LockEntityUpdate = false;
		}

		protected virtual void UpdateEdge(object edge, EdgeModifyMode mode)
		{
			switch(mode)
			{				
				case EdgeModifyMode.DoNotModify:
				{
					INEntityItem entityItem = edge as INEntityItem;
					if(entityItem != null)
						entityItem.StartEntityUpdate(null);
				}
				break;

				case EdgeModifyMode.Reroute:
				{
					INRoute entityItem = edge as INRoute;
					if(entityItem != null)
						entityItem.Reroute();
				}
				break;
			}
		}
		#endregion

		#region Public Data
		public INNode Node;
		public RectangleF Bounds;
		public RectangleF StartNodeBounds;
		#endregion
	}
	#endregion

	#region NVertexCluster
	public class NVertexCluster : NNodeCluster
	{
		#region Constructors
		public NVertexCluster(INGraphVertex vertex) : base(vertex)
		{
			Neighbours = new NVertexClusterCollection();
			Locked = false;
		}
		#endregion

		#region Public Properties
		public PointF Center
		{
			get { return Bounds.GetCenterPoint(); }
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// The step is scaled by ForceMagnitudeFactor and clamped only from above by MaxForce. The force
		/// is cleared afterwards so the next iteration sums from zero.
		/// </summary>
		public virtual void ApplyForce(NForceDirectedLayout layout)
		{
			if(Locked)
				return;

			float dx = CurrentForce.X * layout.ForceMagnitudeFactor;
			float dy = CurrentForce.Y * layout.ForceMagnitudeFactor;
			if(dx > layout.MaxForce.X)
				dx = layout.MaxForce.X;
			if(dy > layout.MaxForce.Y)
				dy = layout.MaxForce.Y;
			Translate(dx, dy);

			CurrentForce = new PointF();
		}
		/// <summary>
		/// Sets CurrentForce to this iteration's spring plus electrical force. A locked vertex does
		/// not move, so it reports no force to the stop test.
		/// </summary>
		public virtual void ComputeForce(NForceDirectedLayout layout, NGraphCluster graph)
		{
			if(Locked)
			{
				CurrentForce = new PointF();
				return;
			}

			PointF spring = ComputeSpringForce(layout);
			PointF electrical = ComputeElectricalForce(layout, graph);
			CurrentForce = new PointF(spring.X + electrical.X, spring.Y + electrical.Y);
		}
		/// <summary>
		/// Pulls toward neighbours when they are farther than SpringLength and pushes away when
		/// closer. With the log option the force is Stiffness*ln(d/ideal), which is zero at d ==
		/// ideal. The coincident case replaces a zero vector with (MinDelta, MinDelta) so the
		/// direction division is defined.
		/// </summary>
		public virtual PointF ComputeSpringForce(NForceDirectedLayout layout)
		{
			PointF force = new PointF(0, 0);
			PointF currentCenter = Center;
			PointF neighbourCenter = new PointF();
			float optimalEdgeLength = layout.SpringLength;
			float dx, dy, force_magnitude, fs;

			for(int i = 0; i < NeighboursCount; i++)
			{
				neighbourCenter = Neighbours[i].Center;
				dx = neighbourCenter.X - currentCenter.X;
				dy = neighbourCenter.Y - currentCenter.Y;
				if(dx == 0 && dy == 0)
				{
					// push coincident vertices apart by the minimal distance
					dx = layout.MinDelta;
					dy = layout.MinDelta;
				}

				force_magnitude = (float)Math.Sqrt(dx * dx + dy * dy);
				
				if(layout.LogarithmicSprings)
				{
					fs = layout.SpringStiffness * (float)Math.Log((force_magnitude / optimalEdgeLength));
					force.X += fs * (dx / force_magnitude);
					force.Y += fs * (dy / force_magnitude);
				}
				else
				{
					fs = layout.SpringStiffness * (force_magnitude - optimalEdgeLength);
					force.X += fs * (dx / force_magnitude);
					force.Y += fs * (dy / force_magnitude);
				}
			}

			return force;
		}

		/// <summary>
		/// Repulsion from every other vertex falls off as 1/d². Each axis difference below
		/// MinDelta in magnitude is raised to MinDelta keeping its sign, which prevents division
		/// by zero; coincident vertices are pushed apart, the earlier listed one positive.
		/// </summary>
		public virtual PointF ComputeElectricalForce(NForceDirectedLayout layout, NGraphCluster graph)
		{
			PointF force = new PointF(0, 0);
			PointF currentCenter = Center;
			PointF vertexCenter = new PointF();
			float optimalEdgeLength = layout.MinDelta;
			float dx, dy, force_magnitude;
			int self = graph.Vertices.IndexOf(this);

			for (int i = 0; i < graph.VertexCount; i++)
			{
				NVertexCluster vertex = graph.Vertices[i];
				if(vertex != this)
				{
					vertexCenter = vertex.Center;
					dx = currentCenter.X - vertexCenter.X;
					dy = currentCenter.Y - vertexCenter.Y;
					float push = (dx == 0 && dy == 0 && i < self) ? -optimalEdgeLength : optimalEdgeLength;
					if(Math.Abs(dx) < optimalEdgeLength)
						dx = dx < 0 ? -optimalEdgeLength : push;
					if(Math.Abs(dy) < optimalEdgeLength)
						dy = dy < 0 ? -optimalEdgeLength : push;
					force_magnitude = (float)Math.Sqrt(dx * dx + dy * dy);
					float absForce = force_magnitude * force_magnitude * force_magnitude;
					force.X += layout.ElectricalRepulsion * dx / absForce;
					force.Y += layout.ElectricalRepulsion * dy / absForce;
				}
			}

			return force;
		}

		/// <summary>
		/// Updates edges to each neighbour using the layout's mode. Edges with both ends on this
		/// vertex are handled separately, and only those implementing INReflexiveRoute are
		/// rerouted.
		/// </summary>
		public virtual void UpdateEdges(NForceDirectedLayout layout)
		{
			NNodeList edges;
			for (int i=0; i < NeighboursCount; i++)
			{	
				edges = NGenericGraph.GetEdgesBetweenVertices(Node as INGraphVertex, 
				    Neighbours[i].Node as INGraphVertex);
				for(int j = 0; j < edges.Count; j++)
					UpdateEdge(edges[j], layout.EdgeModifyMode);
			}

			// reroute the reflexive links
			if (layout.RerouteReflexiveEdges)
			{
				edges = NGenericGraph.GetEdgesBetweenVertices(Node as INGraphVertex, 
					Node as INGraphVertex);
				int nCount = edges.Count;
				for (int i = 0; i < nCount; i++)
				{
					INReflexiveRoute route = edges[i] as INReflexiveRoute;
					if (route != null)
					{
						route.RerouteReflexively();
					}
				}
			}
		}
		#endregion

		#region Public Data
		public NVertexClusterCollection Neighbours;
		public int NeighboursCount;
		public PointF CurrentForce;
		public bool Locked;
		#endregion
	}
	#endregion

	#region NVertexClusterCollection
	public class NVertexClusterCollection : System.Collections.CollectionBase
	{
		#region Constructors
		public NVertexClusterCollection()
		{		
		}
		#endregion

		#region Public Methods
		public int Add(NVertexCluster vertex)
		{
			return List.Add(vertex);
		}
		public NVertexCluster this[int index]
		{
			get
			{ 
				return (NVertexCluster)List[index]; 
			}

			set
			{ 
				List[index] = value; 
			}
		}
		public int IndexOf(NVertexCluster vertex)
		{
			return List.IndexOf(vertex);
		}
		public void Insert(int index, NVertexCluster vertex)
		{
			List.Insert(index, vertex);
		}
		public void Remove(NVertexCluster vertex)
		{
			List.Remove(vertex);
		}
		public bool Contains(NVertexCluster vertex)
		{
			return List.Contains(vertex);
		}
		#endregion

		#region Overrides
		/// <summary>
		/// These type checks make the untyped CollectionBase list hold only NVertexCluster, so
		/// indexer casts cannot fail.
		/// </summary>
		protected override void OnInsert(int index, Object obj)
		{
			if (!typeof(NVertexCluster).IsInstanceOfType(obj))
				throw new ArgumentException("obj must be of type NVertexCluster.", "obj");
		}

		protected override void OnRemove(int index, Object obj)
		{
			if (!typeof(NVertexCluster).IsInstanceOfType(obj))
				throw new ArgumentException("obj must be of type NVertexCluster.", "obj");
		}

		protected override void OnSet(int index, Object oldobj, Object newobj)
		{
			if (!typeof(NVertexCluster).IsInstanceOfType(newobj))
				throw new ArgumentException("newobj must be of type NVertexCluster.", "newobj");
		}

		protected override void OnValidate(Object obj)
		{
			if (!typeof(NVertexCluster).IsInstanceOfType(obj))
				throw new ArgumentException("obj must be of type NVertexCluster.", "obj");
		}
		#endregion
	}
	#endregion
	
	#region NClusterLayoutIterator
	public partial class NClusterLayoutIterator
	{
		#region Constructors
		public NClusterLayoutIterator(NClusterLayout clusterLayout, NClusterCollection clusters)
		{
			ClusterLayout = clusterLayout;
			Clusters = clusters;

			// Horizontal expansion fills rows up to MaxWidth, with MaxIndex as the column count.
			// Vertical expansion fills columns up to MaxHeight, with MaxIndex as the row count.
			// MaxExpand is an absolute coordinate, because it includes the origin.
			HorzExpand = clusterLayout.ExpandMode == ClusterLayoutExpandMode.Horizontal;

			if(HorzExpand)
			{
				// use the specified num columns
				MaxIndex = (int)clusterLayout.MaxColumnCount;
				MaxExpand = clusterLayout.MaxWidth + clusterLayout.Origin.X;
				CurAlign = clusterLayout.Origin.Y;
			}
			else
			{
				// use the specified num rows
				MaxIndex = (int)clusterLayout.m_nMaxRowCount;
				MaxExpand = clusterLayout.MaxHeight + clusterLayout.Origin.Y;
				CurAlign = clusterLayout.Origin.X;
			}

			NextLocation = clusterLayout.Origin;
			PrevIndex = -1;
			CurClusterIndex = 0;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Resets the cursor state before each run, so DoLayout can be called repeatedly. Each
		/// cluster gets its cell from the step methods and then moves its content into that cell
		/// using the layout's ContentAlignment.
		/// </summary>
		public virtual void DoLayout()
		{
			NextLocation = ClusterLayout.Origin;
			PrevIndex = -1;
			CurClusterIndex = 0;

			while (CurClusterIndex < Clusters.Count)
			{
				RectangleF clusterBounds;
                SizeF clusterSize = GetCurrentClusterSize();

				if (HorzExpand)
                    clusterBounds = StepHorizontal(clusterSize);
				else
                    clusterBounds = StepVertical(clusterSize);

				Clusters[CurClusterIndex].ClusterBounds = clusterBounds;
				Clusters[CurClusterIndex].AlignContentToClusterBounds(ClusterLayout.ClusterContentAlignment);

				CurClusterIndex++;
			}
		}
		/// <summary>
		/// Default cell size is the cluster's own current bounds size, so ClusterBounds must be set
		/// before DoLayout.
		/// </summary>
		public virtual SizeF GetCurrentClusterSize()
		{
			return Clusters[CurClusterIndex].ClusterBounds.Size;
		}
		#endregion

		#region Public Data
		public bool HorzExpand;
		public PointF NextLocation;
		public float CurAlign, MaxExpand;
		public int PrevIndex;
		public int MaxIndex, CurClusterIndex;
		public NClusterLayout ClusterLayout;
		public NClusterCollection Clusters;
		#endregion
	}
	#endregion

	#region NEqualSizeClusterLayoutIterator
	/// <summary>
	/// Gives every cluster the same cell size instead of its own ClusterBounds size.
	/// </summary>
	public class NEqualSizeClusterLayoutIterator : NClusterLayoutIterator
	{
		#region Constructors
		public NEqualSizeClusterLayoutIterator(NClusterLayout clusterLayout, 
		                                       NClusterCollection clusters, 
		                                       SizeF clusterSize) : 
			base(clusterLayout, clusters)
		{
		    m_clusterSize = clusterSize;
		}
		#endregion

        #region Public Methods
        public override SizeF GetCurrentClusterSize()
        {
            return m_clusterSize;
        }
        #endregion

        #region Data
        private SizeF m_clusterSize;
        #endregion
	}
	#endregion

	#region NMinimalTableClusterLayoutIterator
	/// <summary>
	/// Lays clusters out in a table whose column widths and row heights are the maxima of their
	/// members. In Dimension mode the given row or column count is used; otherwise the table is
	/// grown one column (or row) at a time while it fits within MaxExpand.
	/// </summary>
	public class NMinimalTableClusterLayoutIterator : NClusterLayoutIterator
	{
		#region Constructors
		public NMinimalTableClusterLayoutIterator(NClusterLayout clusterLayout, NClusterCollection clusters) : 
			base(clusterLayout, clusters)
		{
			MaxColWidths = new ArrayList();
			MaxRowHeights = new ArrayList();

            float maxExpand = MaxExpand;

            uint newRowCount, newColCount, rowCount, colCount;

			int count = clusters.Count;
			if(clusterLayout.ConstrainMode == ClusterLayoutConstrainMode.Dimension)
			{
				if(HorzExpand)
				{
					colCount = clusterLayout.MaxColumnCount;
					// Rows are rounded up so every cluster gets a cell, e.g. 7 clusters in 3
					// columns need 3 rows. The count setters refuse 0.
					rowCount = (uint)Math.Ceiling(((float)count / (float)colCount));
				}
				else
				{
                    rowCount = clusterLayout.m_nMaxRowCount;
					colCount = (uint)Math.Ceiling(((float)count / (float)rowCount));
				}

				CalculateColWidthsAndRowHeights(rowCount, colCount);
			}
			else
			{
				if(HorzExpand)
				{
					colCount = newColCount = 1;
					rowCount = newRowCount = (uint)Math.Ceiling(((float)count / (float)colCount));

					CalculateColWidthsAndRowHeights(rowCount, colCount);

					// add columns while the table still fits in the maximum expand, up to one per cluster
					while(GetExpand() < maxExpand && colCount <= count)
					{
						newRowCount = rowCount;
						newColCount = colCount;
						colCount ++;

						rowCount = (uint)Math.Ceiling(((float)count / (float)colCount));

						CalculateColWidthsAndRowHeights(rowCount, colCount);
					}

					// Restores the last fitting shape, since the loop exits only after a shape
					// that reached maxExpand. If the single-column table already reaches
					// maxExpand, the loop never runs and the one-column shape stays.
					CalculateColWidthsAndRowHeights(newRowCount, newColCount);
					// MaxExpand is narrowed to the real extent of the chosen table, not the
					// configured limit.
					MaxExpand = GetExpand();
				}
				else
				{
					rowCount = newRowCount = 1;
					colCount = newColCount = (uint)Math.Ceiling(((float)count / (float)rowCount));

					CalculateColWidthsAndRowHeights(rowCount, colCount);

					// add rows while the table still fits in the maximum expand, up to one per cluster
					while(GetExpand() < maxExpand && rowCount <= count)
					{
						newRowCount = rowCount;
						newColCount = colCount;
						rowCount ++;

						colCount = (uint)Math.Ceiling(((float)count / (float)rowCount));

						CalculateColWidthsAndRowHeights(rowCount, colCount);
					}

					CalculateColWidthsAndRowHeights(newRowCount, newColCount);
					MaxExpand = GetExpand();
				}
			}
		}
		#endregion

		#region Public Methods
		public override SizeF GetCurrentClusterSize()
		{
			int rowIndex, colIndex;
			if(HorzExpand)
			{
				// Index to cell mapping matches GetBounds: row-major when expanding horizontally,
				// column-major otherwise. Example: with 3 columns, cluster 7 sits in row 2, column
				// 1.
				rowIndex = (int)Math.Floor((float)CurClusterIndex / (float)MaxColWidths.Count);
				colIndex = CurClusterIndex % MaxColWidths.Count;
			}
			else
			{
				colIndex = (int)Math.Floor((float)CurClusterIndex /  (float)MaxRowHeights.Count);
				rowIndex = CurClusterIndex % MaxRowHeights.Count;
			}
			// Every cluster in a column shares its widest width, and every cluster in a row shares
			// its tallest height, which aligns the table.
			return new SizeF((float)MaxColWidths[colIndex], (float)MaxRowHeights[rowIndex]);
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Rebuilds both lists from scratch for the given table shape; empty cells past the last
		/// cluster count as zero, so a row or column with no clusters gets width or height 0.
		/// </summary>
		internal void CalculateColWidthsAndRowHeights(uint rowCount, uint colCount)
		{
			MaxColWidths.Clear();
			MaxRowHeights.Clear();

            float maxWidth = 0;

			for(uint col = 0; col < colCount; col ++)
			{
				maxWidth = 0;
				for(uint row = 0; row < rowCount; row ++)
				{
					RectangleF bounds = GetBounds(row, col, rowCount, colCount);
					if(!bounds.IsEmpty)
					{
						float curWidth = bounds.Width;
						if(curWidth > maxWidth)
							maxWidth = curWidth;
					}
				}
				MaxColWidths.Add(maxWidth);
			}

			for(uint row = 0; row < rowCount; row ++)
			{
				float maxHeight = 0;
				for(uint col = 0; col < colCount; col ++)
				{
					RectangleF bounds = GetBounds(row, col, rowCount, colCount);
					if(!bounds.IsEmpty)
					{
						float curHeight = bounds.Height;
						if(curHeight > maxHeight)
							maxHeight = curHeight;
					}
				}
				MaxRowHeights.Add(maxHeight);
			}
		}

		/// <summary>
		/// Total extent along the expand axis: the sum of column widths (or row heights), plus
		/// spacing between them, plus the origin, so it compares directly with MaxExpand. Example:
		/// widths 40 and 60, spacing 10, origin 5 give 115.
		/// </summary>
		internal float GetExpand()
		{
			float expand = 0;
			int i, count;
			if(HorzExpand)
			{
				count = MaxColWidths.Count;
				for(i = 0; i < count; i++)
					expand += (float)MaxColWidths[i];

				expand += (count - 1) * ClusterLayout.HorizontalSpacing;
				expand += ClusterLayout.Origin.X;
			}
			else
			{
				count = MaxRowHeights.Count;
				for(i = 0; i < count; i++)
					expand += (float)MaxRowHeights[i];

				expand += (count - 1) * ClusterLayout.VerticalSpacing;
				expand += ClusterLayout.Origin.Y;
			}

			return expand;
		}
		/// <summary>
		/// Maps a table cell to a cluster index: row-major when expanding horizontally,
		/// column-major otherwise. Cells at or past Clusters.Count return an empty rectangle, e.g.
		/// 5 clusters in 2 columns leave cell (2,1) empty.
		/// </summary>
		internal RectangleF GetBounds(uint row, uint col, uint rowCount, uint colCount)
		{
			int index;
			if(HorzExpand)
				index = (int)(row * colCount + col);
			else
				index = (int)(col * rowCount + row);

			if(index >= Clusters.Count)
				return RectangleF.Empty;

			return Clusters[index].ClusterBounds;
		}
		#endregion

		#region Data
		internal ArrayList MaxColWidths, MaxRowHeights;
		#endregion
	}
	#endregion	
}
