using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;

using Nevron.Editors;
using Nevron.Diagram;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Constants that specify the mode in which the cluster layout expansion is constrained (used if the ExpandMode is set to Horizontal)
	/// </summary>
	public enum ClusterLayoutConstrainMode
	{
		/// <summary>
		/// Constrain the cluster layout expansion in terms of the max layout width or height
		/// </summary>
		Expand,

		/// <summary>
		/// Constrain the cluster layout expansion in terms of the max layout row or column count
		/// </summary>
		Dimension
	}

	/// <summary>
	/// Constants that specify the mode in which the cluster bounds size is determined
	/// </summary>
	public enum ClusterLayoutSizeMode
	{
		/// <summary>
		/// Each cluster has its own size which is the minimal size sufficient to arrange its nodes in its own table
		/// </summary>
		MinimalTable,

		/// <summary>
		/// All clusters have the size of the largest cluster and all nodes are arranged in equal size tables
		/// </summary>
		EqualToMaxCluster,

		/// <summary>
		/// Each cluster has its own size which is the minimal size sufficient to arrange its nodes in an optimized grid
		/// </summary>
		Minimal
	}

	/// <summary>
	/// Constants that specify the cluster layout expand direction
	/// </summary>
	public enum ClusterLayoutExpandMode
	{
		/// <summary>
		/// Clusters expand horizontally
		/// </summary>
		Horizontal,

		/// <summary>
		/// Clusters expand vertically
		/// </summary>
		Vertical
	}

	[TypeConverter(typeof(ExpandableObjectConverter))]
	[Editor(typeof(CLayoutClusterEditor), typeof(UITypeEditor))]
	[Serializable]
	public class NClusterLayout : ICloneable, INMeasurements
	{
		#region Constructors & initializers
		/// <summary>
		/// Constructor: a horizontal minimal table constrained by its width, contents centred in their cells
		/// </summary>
		public NClusterLayout()
		{
			m_PrimaryCellsOrigin = new PointF(0, 0);
			m_HorizontalSpacing = 20f;
			m_VerticalSpacing = 20f;
			m_ConstrainMode = ClusterLayoutConstrainMode.Expand;
			m_MaxWidth = 1000f;
			m_MaxHeight = 1000f;
			m_MaxColumnCount = 4;
			m_nMaxRowCount = 4;
			m_ExpandMode = ClusterLayoutExpandMode.Horizontal;
			m_SizeMode = ClusterLayoutSizeMode.MinimalTable;
			m_ClusterContentAlignment = ContentAlignment.MiddleCenter;
		}

		/// <summary>
		/// Clones this object
		/// </summary>
		/// <returns>A copy of this object</returns>
		public object Clone()
		{
			// The deep clone copies every field, so a copy shares no mutable state with the
			// original.
			return (NClusterLayout)NReflector.DeepClone(this);
		}

		public virtual void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
		{
			// Every length field must be converted here; a new distance field left out would keep
			// its old unit while the rest change.
			m_PrimaryCellsOrigin = converter.ConvertPoint(from, to, m_PrimaryCellsOrigin);
			// Horizontal lengths go through ConvertX and vertical ones through ConvertY, since the
			// converter may scale the two axes differently.
			m_HorizontalSpacing = converter.ConvertX(from, to, m_HorizontalSpacing);
			m_VerticalSpacing = converter.ConvertY(from, to, m_VerticalSpacing);
			m_MaxWidth = converter.ConvertX(from, to, m_MaxWidth);
			m_MaxHeight = converter.ConvertY(from, to, m_MaxHeight);
		}
		#endregion

		#region Properties

		/// <summary>
		/// Gets/sets the cluster layout origin (in layout measurement unit)
		/// </summary>
		[Category("Position")]
		[Description("Gets/sets the cluster layout origin (in layout measurement unit)")]
		[Editor(typeof(PointFEditor), typeof(UITypeEditor))]
		public PointF Origin
		{
			get
			{
				return this.m_PrimaryCellsOrigin;
			}
			set
			{
				this.m_PrimaryCellsOrigin = value;
			}
		}

		/// <summary>
		/// Gets/sets the cluster layout expand direction
		/// </summary>
		[DefaultValue(ClusterLayoutExpandMode.Horizontal)]
		[Category("Cells")]
        [Description("Gets/sets the cluster layout expand direction")]
        public ClusterLayoutExpandMode ExpandMode
		{
			get
			{
				return this.m_ExpandMode;
			}
			set
			{
				this.m_ExpandMode = value;
			}
		}

		/// <summary>
		/// Gets/sets the alignment of the cluster content relative to the cluster bounds
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the alignment of the cluster content relative to the cluster bounds")]
		[DefaultValue(ContentAlignment.MiddleCenter)]
		public ContentAlignment ClusterContentAlignment 
		{
			get
			{
				return m_ClusterContentAlignment;
			}
			set
			{
				m_ClusterContentAlignment = value;
			}
		}

		/// <summary>
		/// Gets/sets the mode in which the cluster bounds size is determined
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the mode in which the cluster bounds size is determined")]
		[DefaultValue(ClusterLayoutSizeMode.MinimalTable)]
		public ClusterLayoutSizeMode SizeMode 
		{
			get
			{
				return m_SizeMode;
			}
			set
			{
				m_SizeMode = value;
			}
		}

		/// <summary>
		/// Gets/sets the horizontal spacing between the clusters
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the horizontal spacing between the clusters")]
		public float HorizontalSpacing
		{
			get
			{
				return this.m_HorizontalSpacing;
			}
			set
			{
				this.m_HorizontalSpacing = value;
			}
		}

		/// <summary>
		/// Gets/sets the vertical spacing between the clusters
		/// </summary>
		[Category("Cells")]
		[Description("Gets/sets the vertical spacing between the clusters")]
		public float VerticalSpacing
		{
			get
			{
				return this.m_VerticalSpacing;
			}
			set
			{
				this.m_VerticalSpacing = value;
			}
		}

		/// <summary>
		/// Specifies the mode in which the cluster layout expansion is constrained
		/// </summary>
		[Category("Constrains")]
		[Description("Specifies the mode in which the cluster layout expansion is constrained")]
		[DefaultValue(ClusterLayoutConstrainMode.Expand)]
		public ClusterLayoutConstrainMode ConstrainMode 
		{
			get
			{
				return m_ConstrainMode;
			}
			set
			{
				m_ConstrainMode = value;
			}
		}
		/// <summary>
		/// Gets/sets the maximum width expand of the cluster layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Expand)
		/// </summary>
		[Category("Constrains")]
		[Description("Gets/sets the maximum width expand of the cluster layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Expand)")]
		public float MaxWidth
		{
			get
			{
				return this.m_MaxWidth;
			}
			set
			{
				this.m_MaxWidth = value;
			}
		}
		
		/// <summary>
		/// Gets/sets the maximum height expand of the cluster layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Expand)
		/// </summary>
		[Category("Constrains")]
		[Description("Gets/sets the maximum width expand of the cluster layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Expand)")]
		public float MaxHeight
		{
			get
			{
				return this.m_MaxHeight;
			}
			set
			{
				this.m_MaxHeight = value;
			}
		}

		/// <summary>
		/// Gets/sets the maximum column count of the cluster layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Dimenision)
		/// </summary>
		[Category("Constrains")]
		[Description("Gets/sets the maximum column count of the cluster layout (used if the ExpandMode is set to Horizontal and the ConstrainMode is set to Dimenision)")]
		[DefaultValue(4L)]
		public uint MaxColumnCount
		{
			get
			{
				return this.m_MaxColumnCount;
			}
			set
			{
				this.m_MaxColumnCount = value;
			}
		}
		
		/// <summary>
		/// Gets/sets the maximum row count of the cluster layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Dimenision)
		/// </summary>
		[Category("Constrains")]
		[Description("Gets/sets the maximum row count of the cluster layout (used if the ExpandMode is set to Vertical and the ConstrainMode is set to Dimenision)")]
		[DefaultValue(4L)]
		public uint MaxRowCount
		{
			get
			{
				return this.m_nMaxRowCount;
			}
			set
			{
				this.m_nMaxRowCount = value;
			}
		}
		
		#endregion
		
		/// <summary>
		/// Performs clusters layout
		/// </summary>
		public virtual void Layout(NClusterCollection clusters)
		{
			// Cluster bounds are reset before an iterator is chosen, so every size mode starts
			// from fresh bounds.
			clusters.InitializeClusterBounds();

			NClusterLayoutIterator cellIterator = null;
			switch (this.m_SizeMode)
			{
				case ClusterLayoutSizeMode.MinimalTable:
					cellIterator = new NMinimalTableClusterLayoutIterator(this, clusters);
					break;
				case ClusterLayoutSizeMode.EqualToMaxCluster:
					// In this mode every cluster gets the size of the largest one, so the maximum
					// is measured once here and handed to the iterator.
					cellIterator = new NEqualSizeClusterLayoutIterator(this, clusters, clusters.GetMaxClusterSize());
					break;
				case ClusterLayoutSizeMode.Minimal:
					// Minimal mode uses the base iterator; the other two modes use subclasses of
					// it.
					cellIterator = new NClusterLayoutIterator(this, clusters);
					break;
			}
			// If m_SizeMode holds a value outside the three named modes, cellIterator stays null
			// and this call throws.
			cellIterator.DoLayout();
		}
		
		#region Fields
		/// <summary>
		/// The Origin property reads and writes this field.
		/// </summary>
		internal PointF m_PrimaryCellsOrigin;
		internal float m_HorizontalSpacing;
		internal float m_VerticalSpacing;

		internal ClusterLayoutConstrainMode m_ConstrainMode;
		internal float m_MaxWidth;
		internal float m_MaxHeight;
		/// <summary>
		/// MaxColumnCount and MaxRowCount are unsigned, so negative counts cannot be stored.
		/// </summary>
		internal uint m_MaxColumnCount;
		internal uint m_nMaxRowCount;

		internal ClusterLayoutExpandMode m_ExpandMode;
		internal ClusterLayoutSizeMode m_SizeMode;
		internal ContentAlignment m_ClusterContentAlignment;
	
		#endregion
    }
}
