/*
 * Base class for node layouts, holding the settings every layout shares: the cluster layout, the
 * measurement unit and resolution, the animation options and the target document. A subclass
 * implements Layout. CreateClusters wraps each node in a cluster, and UpdateNodes plays the
 * optional animation and then stores the clusters. CreateClusters must run first, because it is
 * the only place the cluster collection is created. CanLayout and GetLayoutFilter decide which
 * nodes qualify, and CLayoutClusterEditor supplies a modal dialog for editing a cluster layout
 * from a property grid.
 */
using System;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;

using Nevron.Editors;
using Nevron.Dom;
using Nevron.UI.WinForm.Controls;
using Nevron.Utility;
using Nevron.GraphicsCore;

namespace Nevron.Diagram.Layout
{
	//////////////////////////////////////////////////////////////////////////////
	// NLayout
	public abstract class NLayout : ICloneable, INLayout, INResolution, INMeasurementUnit, INMeasurements
	{
		#region Fields

		[Category("Position")]
		[Description("Gets/sets the cluster layout used for the final arrangement of the clusters")]
		public NClusterLayout ClusterLayout
		{
			get
			{
				return this.m_ClusterLayout;
			}
			set
			{
				// Null is rejected because ConvertMeasurementUnit dereferences the cluster layout
				// without a check.
				if (value == null)
					throw new System.ArgumentNullException();

				this.m_ClusterLayout = value;
			}
		}

		[Category("Animation")]
		[DefaultValue(false)]
		[Description("Specifies whether the algorithm effect on the layouted nodes must be animated")]
		public bool Animate
		{
			get
			{
				return this.m_Animate;
			}
			set
			{
				this.m_Animate = value;
			}
		}

		[Category("Animation")]
		[Description("Defines the animation frames count, if the Animate property is set to true")]
		[DefaultValue(20)]
		public uint AnimationFrames
		{
			get
			{
				return this.m_AnimationFrames;
			}
			set
			{
				// AnimationFrames is unsigned, so this makes 2 the minimum. UpdateNodes divides by
				// it and plays frames 1 through AnimationFrames minus 1.
				if (value <= 1)
					throw new Exception("Value needs to be larger than 1");

				this.m_AnimationFrames = value;
			}
		}

		protected NClusterCollection Clusters
		{
			get
			{
				return this.m_Clusters;
			}
		}

		#endregion

		#region Public Methods

		public NLayout()
		{
			this.m_Document = null;
			this.Initialize();
		}

		public NLayout(NDocument document)
		{
			this.m_Document = document;
			this.Initialize();
		}
		
		public object Clone()
		{
			// After the reflective deep copy, the clone is given this layout's own document
			// instance, so both layouts act on the same document.
			NLayout obj = (NLayout)NReflector.DeepClone(this, BindingFlags.DefaultForClone, BindingFlags.DefaultForCloneReferences);
			obj.m_Document = m_Document;
			return obj;
		}
		
		#endregion

		#region INResolution Implementation

		[Browsable(false)]
		public float Resolution
		{
			get
			{
				return this.m_Resolution;
			}
			set
			{
				// Only the stored value changes; unlike MeasurementUnit, a new resolution converts
				// no existing measurements.
				if (this.m_Resolution.Equals(value))
					return;

				this.m_Resolution = value;
			}
		}
		
		#endregion

		#region INMeasurementUnit Implementation
		
		[Browsable(false)]
		public NMeasurementUnit MeasurementUnit
		{
			get
			{
				return this.m_MeasurementUnit;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException();

				if (this.m_MeasurementUnit.Equals(value))
					return;

				// Values are converted while m_MeasurementUnit still holds the old unit, so the
				// assignment has to come last. The same resolution is passed for both axes.
				NMeasurementUnitConverter converter = new NMeasurementUnitConverter(this.m_Resolution, this.m_Resolution);
				this.ConvertMeasurementUnit(converter, this.m_MeasurementUnit, value);
				this.m_MeasurementUnit = value;
			}
		}
		
		#endregion

		#region INMeasurements Implementation

		public virtual void ConvertMeasurementUnit(NMeasurementUnitConverter converter, NMeasurementUnit from, NMeasurementUnit to)
		{
			this.m_ClusterLayout.ConvertMeasurementUnit(converter, from, to);
		}
		
		#endregion

		#region INLayout Implementation

		public abstract bool Layout(NNodeList nodes);

		public virtual bool ShowLayoutDialog(NNodeList nodes)
		{
            NLayoutForm dialog = new NLayoutForm(this, nodes);

			dialog.Text = this.m_LayoutName;
			dialog.StartPosition = FormStartPosition.CenterParent;
			// Returns true only when the dialog closes with OK.
			return dialog.ShowDialog() == DialogResult.OK;
		}
		
		public virtual bool CanLayout(NNodeList nodes)
		{
			// True when at least one node passes the layout filter.
			return nodes.FilterCount(this.GetLayoutFilter()) != 0;
		}
		
		public virtual NFilter GetLayoutFilter()
		{
            // A node qualifies only if it has valid bounds and may move along both X and Y.
            NAndFilter andFilter = new NAndFilter();

            andFilter.Add(NFilters.ValidBounds);
            andFilter.Add(NFilters.PermissionsXMoveable);
            andFilter.Add(NFilters.PermissionsYMoveable);

            return andFilter;
		}
		
		#endregion

		#region Layout Helper Methods

		[Browsable(false)]
		public string Name
		{
			get
			{
				return this.m_LayoutName;
			}
			set
			{
				this.m_LayoutName = value;
			}
		}

		[Browsable(false)]
		public NDocument Document
		{
			get
			{
				return this.m_Document;
			}
			set
			{
				this.m_Document = value;
			}
		}

		protected virtual void CreateClusters(NNodeList nodes)
		{
			// Replaces any previous clusters with a fresh collection holding one NNodeCluster per
			// node, in node order, then updates them with store set to false.
			this.m_Clusters = new NClusterCollection();

			int count = nodes.Count;
			for (int i = 0; i < count; ++i)
			{
				this.m_Clusters.Add(new NNodeCluster(nodes[i]));
			}

			this.m_Clusters.Update(false);
		}

		protected virtual void UpdateNodes()
		{
			NDocumentHistoryService historyService = null;
			NDocumentEventSinkService eventSinkService = null;

			if (this.m_Document != null)
			{
				historyService = this.m_Document.HistoryService;
				eventSinkService = this.m_Document.EventSinkService;
			}

			// When animating, document events are paused for the whole playback. With 20 frames
			// the loop applies percentages 0.05 to 0.95 and refreshes all views after each frame.
			// History is paused only after the first frame has been applied and OnAnimationFrame
			// has run, and it is resumed before the events.
			if (this.m_Animate)
			{
				if (eventSinkService != null)
					eventSinkService.Pause();

				this.m_Clusters.StartAnimation();
				for (uint frame = 1; frame < this.m_AnimationFrames; ++frame)
				{
					float percentage = (float)frame/this.m_AnimationFrames;
					this.m_Clusters.Animate(percentage);

					this.OnAnimationFrame();

					if (frame == 1 && historyService != null)
						historyService.Pause();

					if (this.m_Document != null)
						this.m_Document.RefreshAllViews();
				}
				this.m_Clusters.EndAnimation();

				if (historyService != null)
					historyService.Resume();

				if (eventSinkService != null)
					eventSinkService.Resume();
			}

			// Runs whether or not animation played, and before OnNodesUpdated, which subclasses
			// can override.
			this.m_Clusters.Update(true);

			this.OnNodesUpdated();
		}

		protected virtual void OnAnimationFrame()
		{
		}

		protected virtual void OnNodesUpdated()
		{
		}
		#endregion

		#region Implementation

		/// <summary>
		/// Initializes this instance.
		/// </summary>
		private void Initialize()
		{
			// Layout
			this.m_ClusterLayout = new NClusterLayout();

			// MeasurementUnit
			this.m_MeasurementUnit = NGraphicsUnit.Pixel;
			this.m_Resolution = 96;

			// Animation
			this.m_Animate = false;
			// Matches the DefaultValue(20) attribute on AnimationFrames, just as the false above
			// matches the default for Animate; keep them in step.
			this.m_AnimationFrames = 20;

			// License
			NLicenseManager.Instance.Diagram.RequestTypeInstantiationPermission(typeof(NLayout), PlatformType.All, EditionType.Enterprise);
		}
		#endregion

		#region Fields

		/// <summary>
		/// Holds the cluster layout object
		/// </summary>
		internal NClusterLayout m_ClusterLayout;
	
		[NonSerialized]
		[NReferenceField]
		internal NDocument m_Document;
	
		/// <summary>
		/// Layout measurement unit
		/// </summary>
		internal NMeasurementUnit m_MeasurementUnit;

		/// <summary>
		/// Layout resolution
		/// </summary>
		internal float m_Resolution;
		
		/// <summary>
		/// Show layout animation
		/// </summary>
		internal bool m_Animate;
		
		/// <summary>
		/// Number of animation frames
		/// </summary>
		internal uint m_AnimationFrames;

		/// <summary>
		/// Layout name
		/// </summary>
		internal string m_LayoutName;

		/// <summary>
		/// Clusters
		/// </summary>
		[NonSerialized]
		internal NClusterCollection m_Clusters;
		
		#endregion
	}

	#region Class UITypeEditor

	/// <summary>
	/// Modal property-grid editor for a cluster layout. Cancel returns the incoming value
	/// unchanged, and any other dialog result returns the dialog's m_ObjectOut.
	/// </summary>
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class CLayoutClusterEditor : UITypeEditor
	{
		#region Public Methods

		// GetEditStyle
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		// EditValue
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object inObj)
		{
			CClusterLayoutEditor dlg = new CClusterLayoutEditor(true);

			dlg.Text = "Cluster Layout Editor";
			dlg.m_ObjectIn = inObj;
			dlg.StartPosition = FormStartPosition.CenterParent;

			if (dlg.ShowDialog() == DialogResult.Cancel)
				return inObj;

			return dlg.m_ObjectOut;
		}
		#endregion
	}
	#endregion
}
