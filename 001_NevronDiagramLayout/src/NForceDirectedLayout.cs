using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Nevron.Geometry;
using Nevron.UI.WinForm.Controls;
using Nevron.Dom;
using Nevron.Diagram;
using Nevron.Editors;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram.Layout
{
	// Represents a force directed layout algorithm
	public class NForceDirectedLayout : NLayout
	{
		#region Construction
		/// <summary>
		/// Constructor
		/// </summary>
		public NForceDirectedLayout()
		{
			this.SetDefaults();
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="document">NDocument instance with which the layout must be associated</param>
		public NForceDirectedLayout(NDocument document) : base(document)
		{
			this.SetDefaults();
		}
		/// <summary>
		/// Sets the defaults of the force model (lengths in pixels)
		/// </summary>
		private void SetDefaults()
		{
			m_LayoutName = "Force directed layout";
			m_SpringLength = 100f;
			m_SpringStiffness = 1f;
			m_ElectricalRepulsion = 100000f;
			m_ForceMagnitudeFactor = 0.05f;
			m_LogarithmicSprings = false;
			m_MaxForce = new PointF(50f, 50f);
			m_StopForce = new PointF(1f, 1f);
			m_MaxIterations = 500;
			m_RandomizePositions = false;
			m_RandomizeFactor = 500f;
			m_PreserveNodesPositions = false;
			m_MinDelta = 10f;
			m_EdgeModifyMode = EdgeModifyMode.DoNotModify;
			m_RerouteReflexiveEdges = true;
		}
		#endregion

		#region Methods Public

		/// <summary>
		/// Performs the actual layout
		/// </summary>
		/// <param name="nodes">Specifies the nodes to be layout by the layout</param>
		/// <returns>A boolean value indicateing whether the layout succeeded.</returns>
		public override bool Layout(NNodeList nodes)
		{
			// A null list is a caller error, while a list that filters down to nothing is a normal
			// outcome reported by returning false without touching the diagram.
			if (nodes == null)
				throw new ArgumentNullException("nodes");

			// Filter the nodes
			nodes = nodes.Filter(this.GetLayoutFilter());
			if (nodes.Count == 0)
				return false;

			// The old cursor is restored only on the normal path; an exception from CreateClusters
			// escapes before the try and leaves the wait cursor showing.
			Cursor oldCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			// Build the layout area clusters
			this.CreateClusters(nodes);

			// Start transaction
			if (m_Document != null)
				m_Document.StartTransaction(NDLR.TransactionForceDirectedLayout); 
		
			// Stays false unless every step in the try finished, so the transaction below is
			// committed only for a complete layout and rolled back otherwise.
			bool success = false;
			try
			{
				// Iterate through the layout area clusters and layout each one of them
				for (int i = 0; i < m_Clusters.Count; ++i )
					this.LayoutGraph(m_Clusters[i] as NGraphCluster);

				// Layout the isolated vertices
				if (!m_PreserveNodesPositions)
					m_ClusterLayout.Layout(m_Clusters);

				// Update the nodes
				this.UpdateNodes();

				success = true;
			}
			catch (Exception ex)
			{
				// Errors are shown to the user and turned into a false result instead of being
				// rethrown, so callers see only the return value.
				MessageBox.Show("Force directed layout failed. Exception was: " + ex.Message);
			}

			// Commit or rollback happens after the catch so the whole run is undone as one step on
			// failure; without a diagram there is no transaction to close.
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
		/// Gets a filter used to filter the nodes passed to the Layout method
		/// </summary>
		/// <returns>A filter</returns>
		public override NFilter GetLayoutFilter()
		{
			// Narrows the base filter to graph vertices only, since clusters are built from
			// INGraphVertex instances.
			NAndFilter filter = base.GetLayoutFilter() as NAndFilter;
			filter.Add(NFilters.TypeINGraphVertex);
			return filter ;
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

			// Every length-like setting is rescaled together so the force model keeps the same
			// proportions after the unit change; MaxForce and StopForce are points and convert per
			// axis.
			m_SpringLength = converter.ConvertX(from , to, m_SpringLength);
			m_ElectricalRepulsion = converter.ConvertX(from , to, m_ElectricalRepulsion);
			m_MinDelta = converter.ConvertX(from , to, m_MinDelta);
			m_StopForce = converter.ConvertPoint(from , to, m_StopForce);
			m_MaxForce = converter.ConvertPoint(from , to, m_MaxForce);
			m_RandomizeFactor = converter.ConvertX(from , to, m_RandomizeFactor);
		}
		#endregion
		
		#region Methods Protected
		/// <summary>
		/// Creates the clusters to be layout
		/// </summary>
		/// <param name="nodes">NNodeList instance that specifies the nodes to be layout</param>
		protected override void CreateClusters(NNodeList nodes)
		{
			// A fresh collection per run, so clusters from an earlier layout never leak into this
			// one.
			m_Clusters = new NClusterCollection();

			// One cluster per connected graph, so each component is laid out independently.
			NGenericGraph[] graphs = NGenericGraph.FromVertices(nodes);
			
			// Create a cluster for each graph
			for (int i = 0; i < graphs.Length; ++i)
				m_Clusters.Add(new NGraphCluster(graphs[i]));

			// In case preserver nodes positions is set, lock all clusters
			if (m_PreserveNodesPositions)
			{
				// Each node is searched for across all clusters; every filtered node is expected
				// to belong to one, otherwise cluster stays null at the Locked assignment.
				for (int i = 0; i < nodes.Count; ++i)
				{
					NVertexCluster cluster = null;
					for (int j = 0; j < m_Clusters.Count; ++j)
					{
						NGraphCluster graph = m_Clusters[j] as NGraphCluster;
						cluster = graph.GetVertexByNode(nodes[i] as INGraphVertex);
						if (cluster != null)
							break;
					}
					cluster.Locked = true;
				}
			}

			// Update the cluster collection
			m_Clusters.Update(false);
			
			// Randomize positions
			if (m_RandomizePositions)
			{
				// Randomizing runs after Update so it starts from the clusters' current state.
				for (int i = 0 ; i < m_Clusters.Count; i++)
				{
					NGraphCluster cluster = m_Clusters[i] as NGraphCluster;
					cluster.RandomizePositions(m_RandomizeFactor);
				}
			}
		}		
		/// <summary>
		/// Occurs when an animation frame is shown
		/// </summary>
		protected override void OnAnimationFrame()
		{
			// Update the edges
			for (int i = 0; i < m_Clusters.Count; ++i)
				(m_Clusters[i] as NGraphCluster).UpdateEdges(this);
		}
		/// <summary>
		/// Occurs when the nodes are updated
		/// </summary>
		protected override void OnNodesUpdated()
		{
			// Update the edges
			for (int i = 0; i < m_Clusters.Count; ++i)
				(m_Clusters[i] as NGraphCluster).UpdateEdges(this);
		}
		/// <summary>
		/// Performs the actual layout of a single graph
		/// </summary>
		/// <param name="graph">NGraphCluster instance to be layout</param>
		protected virtual void LayoutGraph(NGraphCluster graph)
		{
			// Stops early once both axes of the largest force fall below StopForce; with
			// MaxIterations of 500 an unsettled graph still ends after 500 passes.
			for (int i = 0; i < m_MaxIterations; ++i)
			{
				graph.ComputeForces(this);
				PointF max = graph.ComputeMaxForce();
				// Both components must be below the threshold, so a large force on either axis
				// keeps the iteration going.
				if (max.X < m_StopForce.X && max.Y < m_StopForce.Y)
					break;
				// Forces are applied only after the stop test, so the final pass that meets the
				// threshold moves nothing.
				graph.ApplyForces(this);
			}
		}
		#endregion

		#region Properties public
		/// <summary>
		/// Gets/sets the spring length
		/// </summary>
		[Category("Force model")]
		[Description("Gets/sets the spring length")]
		public float SpringLength
		{
			get
			{
				return m_SpringLength;
			}
			set
			{
				m_SpringLength = value;
			}
		}
		/// <summary>
		/// Gets/sets the spring stiffness
		/// </summary>
		[Category("Force model")]
		[Description("Gets/sets the spring stiffness")]
		[DefaultValue(1)]
		public float SpringStiffness
		{
			get
			{
				return m_SpringStiffness;
			}
			set
			{
				m_SpringStiffness = value;
			}
		}
		/// <summary>
		/// Gets/sets the electrical repulsion
		/// </summary>
		[Category("Force model")]
		[Description("Gets/sets the electrical repulsion")]
		public float ElectricalRepulsion
		{
			get
			{
				return m_ElectricalRepulsion;
			}
			set
			{
				m_ElectricalRepulsion = value;
			}
		}
		/// <summary>
		/// Gets/sets the force magnitude factor
		/// </summary>
		[Category("Force model")]
		[Description("Gets/sets the force magnitude factor")]
		[DefaultValue(0.05f)]
		public float ForceMagnitudeFactor
		{
			get
			{
				return m_ForceMagnitudeFactor;
			}
			set
			{
				m_ForceMagnitudeFactor = value;
			}
		}
		/// <summary>
		/// Specifies whether the spring force is logarithmic
		/// </summary>
		[Category("Force model")]
		[Description("Specifies whether the spring force is logarithmic")]
		[DefaultValue(false)]
		public bool LogarithmicSprings
		{
			get
			{
				return m_LogarithmicSprings;
			}
			set
			{
				m_LogarithmicSprings = value;
			}
		}
		/// <summary>
		/// Gets/sets the max force
		/// </summary>
		[Category("Force model")]
		[Description("Gets/sets the max force")]
		[Editor(typeof(NPointFEditor), typeof(UITypeEditor))]		
		public PointF MaxForce
		{
			get
			{
				return m_MaxForce;
			}
			set
			{
				m_MaxForce = value;
			}
		}
		/// <summary>
		/// Specifies whether the vertex positions must be randomized before the force directed layout is applied
		/// </summary>
		[Category("Position")]
		[Description("Specifies whether the vertex positions must be randomized before the force directed layout is applied")]
		[DefaultValue(false)]
		public bool RandomizePositions
		{
			get
			{
				return m_RandomizePositions;
			}
			set
			{
				m_RandomizePositions = value;
			}
		}
		/// <summary>
		/// Specifies whether the nodes passed to the layout must remain on their current positions
		/// </summary>
		[Category("Position")]
		[Description("Specifies whether the nodes passed to the layout must remain on their current positions")]
		[DefaultValue(false)]
		public bool PreserveNodesPositions
		{
			get
			{
				return m_PreserveNodesPositions;
			}
			set
			{
				m_PreserveNodesPositions = value;
			}
		}
		/// <summary>
		/// Gets/sets the minimal allowed distance between vertices
		/// </summary>
		[Category("Position")]
		[Description("Gets/sets the minimal allowed distance between vertices")]
		public float MinDelta
		{
			get
			{
				return m_MinDelta;
			}
			set
			{
				// Zero or negative values are refused because MinDelta is the smallest distance
				// kept between vertices.
				if (value <= 0)
					throw new ArgumentException("The min delta cannot be negative or 0");

				m_MinDelta = value;
			}
		}
		/// <summary>
		/// Gets/sets the maximum iterations in which the layout must try to reach equilibrium
		/// </summary>
		[Category("Stop")]
		[Description("Gets/sets the maximum iterations in which the layout must try to reach equilibrium")]
		[DefaultValue(500)]
		public int MaxIterations
		{
			get
			{
				return m_MaxIterations;
			}
			set
			{
				m_MaxIterations = value;
			}
		}
		/// <summary>
		/// Gets/sets the stop force 
		/// </summary>
		[Category("Stop")]
		[Description("Gets/sets the stop force ")]
		[Editor(typeof(NPointFEditor), typeof(UITypeEditor))]
		public PointF StopForce
		{
			get
			{
				return m_StopForce;
			}
			set
			{
				m_StopForce = value;
			}
		}
		/// <summary>
		/// Specifies the modification applied to the edges connecting the layouted vertices
		/// </summary>
		[Category("Edges")]
		[Description("Specifies the modification applied to the edges connecting the layouted vertices")]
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
		/// <summary>
		/// Indicates whether reflexive edges must be rerouted
		/// </summary>
		[Category("Edges")]
		[Description("Indicates whether reflexive edges must be rerouted")]
		[DefaultValue(true)]
		public bool RerouteReflexiveEdges
		{
			get
			{
				return m_RerouteReflexiveEdges ;
			}
			set
			{
				m_RerouteReflexiveEdges = value;
			}
		}
		#endregion
					
		#region Fields
		internal float m_SpringLength;
		internal float m_SpringStiffness;
		internal float m_ElectricalRepulsion;
		internal float m_ForceMagnitudeFactor;
		internal bool m_LogarithmicSprings;
		internal PointF m_MaxForce;
		internal PointF m_StopForce;
		internal int m_MaxIterations;
		internal bool m_RandomizePositions;
		internal float m_RandomizeFactor;
		internal bool m_PreserveNodesPositions;
		internal float m_MinDelta;
		internal EdgeModifyMode m_EdgeModifyMode;
		internal bool m_RerouteReflexiveEdges;
		#endregion
	}
}
