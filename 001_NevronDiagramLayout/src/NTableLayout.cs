using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Nevron.Dom;
using Nevron.Diagram;
using Nevron.Geometry;
using Nevron.Utility;

namespace Nevron.Diagram.Layout
{
	// Represents a table layout algorithm
	public class NTableLayout : NLayout
	{
		#region Construction
		/// <summary>
		/// Constructor
		/// </summary>
		public NTableLayout()
		{
			// Defaults exclude strokes and keep the current position rather than the old center.
			m_LayoutName = "Table layout";
			m_ApplyToStrokes = false;
			m_ApplyToShapes2DOnly = false;
			m_PreserveNodesCenter = false;
		}
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="document">NDocument instance with which the layout must be associated</param>
		public NTableLayout(NDocument document) : base(document)
		{
			m_LayoutName = "Table layout";
			m_ApplyToStrokes = false;
			m_ApplyToShapes2DOnly = false;
			m_PreserveNodesCenter = false;
		}
		#endregion

		#region Methods Public
		/// <summary>
		/// Calculates the complete layout of the nodes passed to it.
		/// </summary>
		/// <param name="nodes">An NNodeList instance that must be layout</param>
		/// <returns>A boolean value indicateing whether the layout succeeded.</returns>		
		public override bool Layout(NNodeList nodes)
		{			
			if (nodes == null)
				throw new ArgumentNullException("nodes");

			// Filter the nodes
			nodes = nodes.Filter(this.GetLayoutFilter());
			// An empty filtered list returns false before the transaction starts, leaving nothing
			// to commit or roll back.
			if (nodes.Count == 0)
				return false;

			Cursor oldCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			// Create the clusters
			this.CreateClusters(nodes);

			// Start transaction
			if (m_Document != null)
				m_Document.StartTransaction(NDLR.TransactionTableLayout); 

			bool success = false;
			try
			{
				PointF center = PointF.Empty;

                // The center is captured before arranging so the table can be shifted back onto it
                // afterwards.
                if (m_PreserveNodesCenter)
                    center = m_Clusters.ContentBounds.GetCenterPoint();

				// Layout the clusters
				m_ClusterLayout.Layout(m_Clusters);

                if (m_PreserveNodesCenter)
                {
                    // For example, an old center of (100, 50) and a new one of (40, 20) shifts
                    // every cluster by (60, 30).
                    PointF newCenter = m_Clusters.ContentBounds.GetCenterPoint();
                    m_Clusters.Translate(center.X - newCenter.X, center.Y - newCenter.Y);
                }

				// Update the nodes
				this.UpdateNodes();
				success = true;
			}
			catch (Exception ex)
			{
				// Errors are shown to the user and reported as false so the transaction below is
				// rolled back.
				MessageBox.Show("Table layout failed. Exception was: " + ex.Message);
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
        /// Gets a filter used to filter the nodes passed to the Layout method
        /// </summary>
        /// <returns>A filter</returns>
		public override NFilter GetLayoutFilter()
		{
			NAndFilter filter = base.GetLayoutFilter() as NAndFilter;
			// ApplyToShapes2DOnly wins; ApplyToStrokes is checked only when it is false.
			if (m_ApplyToShapes2DOnly)
                filter.Add(NFilters.TypeNShape2D);
			else if (!m_ApplyToStrokes)
				filter.Add(new NNotFilter(NFilters.TypeINStroke));

			return filter ;
		}
		#endregion

		#region Properties public
		/// <summary>
		/// Specifies whether the table layout must be applied to nodes of type INStroke or not. Taken
		/// into account only if the ApplyToShapes2DOnly property is set to false.
		/// </summary>
		[Category("Filter")]
		[Description("Specifies whether the table layout must be applied to nodes of type INStroke or not. Taken into account only if the ApplyToShapes2DOnly property is set to false.")]
		[DefaultValue(false)]
		public bool ApplyToStrokes
		{
			get
			{
				return m_ApplyToStrokes;
			}
			set
			{
				m_ApplyToStrokes = value ;
			}
		}
		/// <summary>
		/// Specifies whether the table layout must be applied only to nodes of type NShape2D 
		/// </summary>
		[Category("Filter")]
		[Description("Specifies whether the table layout must be applied only to nodes of type NShape2D ")]
		[DefaultValue(false)]
		public bool ApplyToShapes2DOnly
		{
			get
			{
				return m_ApplyToShapes2DOnly;
			}
			set
			{
				m_ApplyToShapes2DOnly = value;
			}
		}
		/// <summary>
		/// Specifies whether the table layout must preserve the center of nodes
		/// </summary>
		[Category("Position")]
		[Description("Specifies whether the table layout must preserve the center of nodes")]
		[DefaultValue(false)]
		public bool PreserveNodesCenter
		{
            get
            { 
                return m_PreserveNodesCenter; 
            }
            set
            { 
                m_PreserveNodesCenter = value;
            }
		}
		#endregion

		#region Fields
		internal bool m_PreserveNodesCenter;
		internal bool m_ApplyToStrokes;
		internal bool m_ApplyToShapes2DOnly;
		#endregion
	}
}
