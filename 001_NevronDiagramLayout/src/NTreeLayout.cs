using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Geometry;
using Nevron.Dom;
using Nevron.Diagram;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram.Layout
{
	// Represents a tree layout algorithm
	public class NTreeLayout : NLayout 
	{
		#region Construction
		/// <summary>
		/// Constructor
		/// </summary>
		public NTreeLayout()
		{
			// The scheme is loaded last so its alignment, resize and compression values set the
			// starting state.
			m_LayoutName = "Tree layout";
			m_Target = TreeLayoutTarget.EntireTree;
			m_LevelAlignment = TreeLayoutAlign.Center;
			m_SpanSpacing = 20f;
			m_ExpandSpacing = 30f;
			this.LoadScheme(TreeLayoutScheme.NormalCompressed);
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="document">A diagram instance with which the tree layout must be associated</param>
		public NTreeLayout(NDocument document) : base(document)
		{
			m_LayoutName = "Tree layout";
			m_Target = TreeLayoutTarget.EntireTree;
			m_LevelAlignment = TreeLayoutAlign.Center;
			m_SpanSpacing = 20f;
			m_ExpandSpacing = 30f;
			this.LoadScheme(TreeLayoutScheme.NormalCompressed);
		}
		#endregion

		#region Methods Public
		/// <summary>
		/// Calculates the complete layout of the nodes passed to it.
		/// </summary>
		/// <param name="nodes">An NNodeList instance that specifies the nodes to be layout</param>
		/// <returns>A boolean value indicateing whether the layout succeeded.</returns>
		public override bool Layout(NNodeList nodes)
		{			
			if (nodes == null)
				throw new ArgumentNullException("nodes");

			// Filter
			nodes = nodes.Filter(this.GetLayoutFilter());
			if (nodes.Count == 0)
				return false;

			Cursor oldCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			// First we create the layout area clusters
			this.CreateClusters(nodes);

			// Start transaction
			if (m_Document != null)
				m_Document.StartTransaction(NDLR.TransactionTreeLayout);

			// Stays false unless every step finished, choosing commit or rollback below.
			bool success = false;
			try
			{
				// Preserve roots positions, this is done by keeping the center points
				if (m_PreserveRootsPosition)
					this.StorePointsAndRects();
				
				// Iterate through the clusters and layout each one of them
				for (int i = 0; i < m_Clusters.Count; ++i)
					this.LayoutRoot(m_Clusters[i] as NTreeItemCluster);

				// Preserve roots positions, this is done by translating the roots to their original positions
				if (m_PreserveRootsPosition)
					this.ApplyStoredPointsAndRects();
				else
					m_ClusterLayout.Layout(m_Clusters);

				// Update the nodes
				this.UpdateNodes();

				success = true;
			}
			catch (Exception ex)
			{
				// Errors are shown to the user and reported as false so the whole run is rolled
				// back.
				MessageBox.Show("Tree layout failed. Exception was: " + ex.Message);
			}

			if (m_Document != null)
			{
				if (success)
					m_Document.Commit();
				else
					m_Document.Rollback();
			}
			
			Cursor.Current = oldCursor;
			return success;		
		}
        /// <summary>
        /// Returns a filter used by the layout bases when filtering the layouted nodes
        /// </summary>
        /// <returns>An NAndFilter used to filter the nodes passed to the layout</returns>
        public override NFilter GetLayoutFilter()
        {
			// Only graph vertices can form tree clusters, so other nodes are dropped first.
			NAndFilter filter = base.GetLayoutFilter() as NAndFilter;
            filter.Add(NFilters.TypeINGraphVertex);
            return filter;
        }
		/// <summary>
		/// Converts the layout properties and types from one measurement system to another
		/// </summary>
		/// <param name="converter">A converter object used to do the conversion</param>
		/// <param name="from">Measurement unit to convert from</param>
		/// <param name="to">Measurement unit to convert to</param>
		public override void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
		{
			base.ConvertMeasurementUnit(converter, from, to);

			// Expand spacing converts along X and span spacing along Y, matching the default
			// top-to-bottom direction.
			m_ExpandSpacing = converter.ConvertX(from , to, m_ExpandSpacing);
			m_SpanSpacing = converter.ConvertY(from , to, m_SpanSpacing);
		}
		#endregion

		#region Properties Public
		/// <summary>
		/// Defines the target of the tree layout
		/// </summary>
		[Category("General")]
		[Description("Defines the target of the tree layout")]
		[DefaultValue(TreeLayoutTarget.EntireTree)]
		public TreeLayoutTarget Target
		{
			get
			{
				return m_Target;
			}
			set
			{
				m_Target = value;
			}
		}
		/// <summary>
		/// Specifies the expand direction of the tree layout
		/// </summary>
		[Category("General")]
		[Description("Specifies the expand direction of the tree layout")]
		[DefaultValue(TreeLayoutExpand.TopToBottom)]
		public TreeLayoutExpand Expand
		{
			get
			{
				return m_Expand;
			}
			set
			{
				m_Expand = value;
			}
		}
		/// <summary>
		/// Indicates whether the tree layout must compress the tree in the span direction
		/// </summary>
		[Category("General")]
		[Description("Indicates whether the tree layout must compress the tree in the span direction")]
		[DefaultValue(true)]
		public bool CompressSpan
		{
			get
			{
				return m_CompressSpan;
			}
			set
			{
				m_CompressSpan = value;
			}
		}
		/// <summary>
		/// Specifies whether the tree layout must preserve the positions of the root vertices
		/// </summary>
		[Category("Position")]
		[Description("Specifies whether the tree layout must preserve the positions of the root vertices")]
		[DefaultValue(false)]
		public bool PreserveRootsPosition
		{
			get
			{
				return m_PreserveRootsPosition;
			}
			set
			{
				m_PreserveRootsPosition = value;
			}
		}
		/// <summary>
		/// Specifies the resize applied by the tree layout in the expand direction
		/// </summary>
		[Category("Resize")]
		[Description("Specifies the resize applied by the tree layout in the expand direction")]
		[DefaultValue(TreeLayoutExpandResize.DoNotResize)]
		public TreeLayoutExpandResize ExpandResize
		{
			get
			{
				return m_ExpandResize;
			}
			set
			{
				m_ExpandResize = value;
			}
		}
		/// <summary>
		/// Specifies the resize applied by the tree layout in the span direction
		/// </summary>
		[Category("Resize")]
		[Description("Specifies the resize applied by the tree layout in the span direction")]
		[DefaultValue(TreeLayoutSpanResize.DoNotResize)]
		public TreeLayoutSpanResize SpanResize
		{
			get
			{
				return m_SpanResize;
			}
			set
			{
				m_SpanResize = value;
			}
		}
		/// <summary>
		/// Specifies the origin relative to the parent span size to which children nodes must align
		/// </summary>
		[Category("Alignment")]
		[Description("Specifies the origin relative to the parent span size to which children nodes must align")]
		[DefaultValue(TreeLayoutAlign.Center)]
		public TreeLayoutAlign ParentAlignOrigin
		{
			get
			{
				return m_ParentAlignOrigin;
			}
			set
			{
				m_ParentAlignOrigin = value;
			}
		}
		/// <summary>
		/// Specifies the origin relative to the children span size to which parent nodes must align
		/// </summary>
		[Category("Alignment")]
		[Description("Specifies the origin relative to the children span size to which parent nodes must align")]
		[DefaultValue(TreeLayoutAlign.Center)]
		public TreeLayoutAlign ChildrenAlignOrigin
		{
			get
			{
				return m_ChildrenAlignOrigin;
			}
			set
			{
				m_ChildrenAlignOrigin = value;
			}
		}
		/// <summary>
		/// Specifies the origin relative to the level expand direction to which nodes in one level must be aligned
		/// </summary>
		[Category("Alignment")]
		[Description("Specifies the origin relative to the level expand direction to which nodes in one level must be aligned")]
		[DefaultValue(TreeLayoutAlign.Center)]
		public TreeLayoutAlign LevelAlignment
		{
			get
			{
				return m_LevelAlignment;
			}
			set
			{
				m_LevelAlignment = value;
			}
		}
		/// <summary>
		/// Gets/sets the spacing between the nodes in the span direction
		/// </summary>
		[Category("Spacing")]
		[Description("Gets/sets the spacing between the nodes in the span direction")]
		public float SpanSpacing
		{
			get
			{
				return m_SpanSpacing;
			}
			set
			{
				m_SpanSpacing = value;
			}
		}
		/// <summary>
		/// Gets/sets the spacing between the nodes (levels) in the expand direction
		/// </summary>
		[Category("Spacing")]
		[Description("Gets/sets the spacing between the nodes (levels) in the expand direction")]
		public float ExpandSpacing
		{
			get
			{
				return m_ExpandSpacing;
			}
			set
			{
				m_ExpandSpacing = value;
			}
		}
		/// <summary>
		/// Specifies the modification applied to the edges connecting the tree nodes
		/// </summary>
		[Category("Edges")]
		[Description("Specifies the modification applied to the edges connecting the tree nodes")]
		[DefaultValue(EdgeModifyMode.DoNotModify)]
		public EdgeModifyMode EdgeModifyMode
		{
			get
			{
				return m_EdgeModifyMode;
			}
			set
			{
				m_EdgeModifyMode = value;
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Loads a predefined alignment scheme
		/// </summary>
		/// <param name="scheme">The scheme to load</param>
		public virtual void LoadScheme(TreeLayoutScheme scheme)
		{	
			switch (scheme)
			{
				// Containment
				case TreeLayoutScheme.Containment:
					m_ParentAlignOrigin = TreeLayoutAlign.Center;
					m_ChildrenAlignOrigin = TreeLayoutAlign.Center;
					m_SpanResize = TreeLayoutSpanResize.EqualToChildrenSize;
					m_ExpandResize = TreeLayoutExpandResize.DoNotResize;
					break;
				// Explorer
				case TreeLayoutScheme.Explorer:
					m_ParentAlignOrigin = TreeLayoutAlign.Far;
					m_ChildrenAlignOrigin = TreeLayoutAlign.Near;
					m_SpanResize = TreeLayoutSpanResize.DoNotResize;
					m_ExpandResize = TreeLayoutExpandResize.DoNotResize;
					m_CompressSpan = false;
					break;
				// Normal
				case TreeLayoutScheme.Normal:
					m_ParentAlignOrigin = TreeLayoutAlign.Center;
					m_ChildrenAlignOrigin = TreeLayoutAlign.Center;
					m_SpanResize = TreeLayoutSpanResize.DoNotResize;
					m_ExpandResize = TreeLayoutExpandResize.DoNotResize;
					m_CompressSpan = false;
					break;
				// NormalCompressed
				case TreeLayoutScheme.NormalCompressed:
					m_ParentAlignOrigin = TreeLayoutAlign.Center;
					m_ChildrenAlignOrigin = TreeLayoutAlign.Center;
					m_SpanResize = TreeLayoutSpanResize.DoNotResize;
					m_ExpandResize = TreeLayoutExpandResize.DoNotResize;
					m_CompressSpan = true;
					break;
			}
		}
		#endregion

		#region Methods Protected
		/// <summary>
		/// Creates the clusters to be layout
		/// </summary>
		/// <param name="nodes">NNodeList instance that specifies the nodes to be layout</param>
		protected override void CreateClusters(NNodeList nodes)
		{
			m_Clusters = new NClusterCollection();

			switch (m_Target)
			{
				case (TreeLayoutTarget.SubTree):
					// Each pass removes at least nodes[0], so the loop always ends; a subtree root
					// also removes the vertices below it so they do not start clusters of their own,
					// and replaces the clusters of listed vertices below it made before.
					while (nodes.Count > 0)
					{
						INGraphVertex vertex = nodes[0] as INGraphVertex;

						// A vertex that does not root a subtree is dropped without a cluster.
						if (NGenericTree.IsVertexRootOfSubTree(vertex))
						{
							NTreeItemCluster item = new NTreeItemCluster(vertex, null);
							NNodeList subTree = new NNodeList();
							item.CollectNodes(subTree);
							for (int i = m_Clusters.Count - 1; i >= 0; i--)
							{
								if (subTree.Contains((m_Clusters[i] as NTreeItemCluster).Node))
									m_Clusters.RemoveAt(i);
							}
							m_Clusters.Add(item);
							// Remove all the vertices below this vertex from the nodes
							nodes.RemoveRange(subTree);
						}

						// Remove this vertex from the nodes
						nodes.Remove(vertex );
					}
					break;

				case (TreeLayoutTarget.EntireTree):
					// Components that do not form a tree get no cluster and are left unchanged.
					NGenericGraph[] graphs = NGenericGraph.FromVertices(nodes);
					foreach(NGenericGraph graph in graphs)
					{
						NGenericTree tree = graph.AsGenericTree();
						if (tree != null)
							m_Clusters.Add(new NTreeItemCluster(tree.RootVertex, null));
					}
					break;
			}

			m_Clusters.Update(false);
		}	
		/// <summary>
		/// Occurs when an animation frame is shown
		/// </summary>
		protected override void OnAnimationFrame()
		{
			// Update the edges
			for (int i = 0; i < m_Clusters.Count; ++i)
				(m_Clusters[i] as NTreeItemCluster).UpdateEdges(this);
		}
		/// <summary>
		/// Occurs when the nodes are updated
		/// </summary>
		protected override void OnNodesUpdated()
		{
			// Update the edges
			for (int i = 0; i < m_Clusters.Count; ++i)
				(m_Clusters[i] as NTreeItemCluster).UpdateEdges(this);
		}
		/// <summary>
		/// Performs the actual layout of a single tree
		/// </summary>
		/// <param name="root">NTreeItemCluster instance to be layout</param>
		protected virtual void LayoutRoot(NTreeItemCluster root)
		{
		    // Create a NTreeLayoutInfo instance
			NTreeLayoutInfo layoutInfo = new NTreeLayoutInfo(this, root);

			// This makes the first measure pass
			layoutInfo.ComputeMaxWidthAndHeight();
			// Level sizes must be known before expand resizing, and level centers are computed
			// after it, so this order must not change.
			layoutInfo.ComputeMaxLevelSizes();

			// Resize the vertices in the expand direction
			root.ExpandResize(this, layoutInfo);

			// Now compute levels centers
			layoutInfo.ComputeLevelCenters();

		    // Align the vertices in the expand direction
		    root.ExpandAlign(this, layoutInfo);

			// Distribute vertices in the span direction
		    root.SpanLayout(this, layoutInfo);
		}
		#endregion
		
		#region Private
		internal void StorePointsAndRects()
		{
			// One center per cluster, indexed in collection order; ApplyStoredPointsAndRects
			// relies on the collection keeping that order in between.
			int count = (int)m_Clusters.Count;
			m_CenterPoints = new PointF[count];
			for (int i = 0; i < count; i++)
			{
				NTreeItemCluster cluster = m_Clusters[i] as NTreeItemCluster;
				m_CenterPoints[i] = cluster.Bounds.GetCenterPoint();
			}
		}
		internal void ApplyStoredPointsAndRects()
		{
			int count = (int)m_Clusters.Count;
			for (int i = 0; i < count; i++)
			{
				NTreeItemCluster cluster = m_Clusters[i] as NTreeItemCluster;
				PointF oldCenter = m_CenterPoints[i];
				PointF newCenter = cluster.Bounds.GetCenterPoint();
				// For example, a stored center of (200, 100) and a new one of (150, 80) moves the
				// tree by (50, 20), bringing its center back.
				cluster.Translate(oldCenter.X - newCenter.X, oldCenter.Y - newCenter.Y);
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		private PointF[] m_CenterPoints;
		internal TreeLayoutTarget m_Target;
		internal TreeLayoutExpand m_Expand;
		internal bool m_CompressSpan;
		internal TreeLayoutExpandResize m_ExpandResize;
		internal TreeLayoutSpanResize m_SpanResize;
		internal bool m_PreserveRootsPosition;
		internal EdgeModifyMode m_EdgeModifyMode;
        internal TreeLayoutAlign m_ParentAlignOrigin;
		internal TreeLayoutAlign m_ChildrenAlignOrigin;
        internal TreeLayoutAlign m_LevelAlignment;
        internal float m_ExpandSpacing;
		internal float m_SpanSpacing;
		#endregion
	}
}
