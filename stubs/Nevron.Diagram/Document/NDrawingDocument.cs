// Stand-in for outside code: the drawing document of the outside Nevron.Diagram namespace, written from
// what the project's code calls: layers and the active layer, page bounds, resolution, measurement
// units, the arrowhead stencil and the settings holders the designer sets.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region NDrawingDocument

	/// <summary>
	/// A drawing document: a page of the given bounds in its measurement unit, with layers.
	/// </summary>
	public partial class NDrawingDocument : NDocument
	{
		#region Constructors

		/// <summary>
		/// A document with one active layer, a millimetre page unit and a default style.
		/// </summary>
		public NDrawingDocument()
		{
			m_Resolution = 96f;
			m_MeasurementUnit = NMetricUnit.Millimeter;
			m_CustomWorldMeasurementUnit = NMetricUnit.Millimeter;
			m_CustomScale = 1f;
			m_Bounds = new RectangleF(0, 0, 210, 297);
			m_AutoBoundsPadding = new NMargins();
			m_GraphicsSettings = new NGraphicsSettings();
			m_HitTestSettings = new NHitTestSettings();
			m_ConnectionContainer = new NConnectionContainer();
			m_RoutingManager = new NRoutingManager();
			m_Settings = new NDrawingSettings();

			Style.StrokeStyle = new NStrokeStyle(1, Color.Black);
			Style.FillStyle = new NColorFillStyle(Color.White);
			Style.TextStyle = new NTextStyle();

			m_Layers = new NLayerCollection();
			m_ArrowheadShapeStencil = new NStencil();
			AddChild(m_Layers);
			AddChild(m_ArrowheadShapeStencil);
			NLayer layer = new NLayer();
			m_Layers.AddChild(layer);
			m_ActiveLayerUniqueId = layer.UniqueId;

			StartServices();
		}

		#endregion

		#region Layers

		/// <summary>
		/// Gets the layers, drawn in order.
		/// </summary>
		[Browsable(false)]
		public NLayerCollection Layers
		{
			get
			{
				return m_Layers;
			}
		}
		/// <summary>
		/// Gets the layer new shapes go to, or null when it was removed.
		/// </summary>
		[Browsable(false)]
		public NLayer ActiveLayer
		{
			get
			{
				return m_Layers.GetChildFromUniqueId(m_ActiveLayerUniqueId) as NLayer;
			}
		}
		/// <summary>
		/// Gets or sets the unique id of the active layer.
		/// </summary>
		[Browsable(false)]
		public Guid ActiveLayerUniqueId
		{
			get
			{
				return m_ActiveLayerUniqueId;
			}
			set
			{
				m_ActiveLayerUniqueId = value;
			}
		}
		/// <summary>
		/// Gets the stencil of custom arrowheads (looked up by name).
		/// </summary>
		[Browsable(false)]
		public NStencil ArrowheadShapeStencil
		{
			get
			{
				return m_ArrowheadShapeStencil;
			}
		}

		#endregion

		#region Page

		/// <summary>
		/// Gets or sets the page rectangle, in the measurement unit.
		/// </summary>
		public RectangleF Bounds
		{
			get
			{
				return m_Bounds;
			}
			set
			{
				m_Bounds = value;
				SmartRefreshAllViews();
			}
		}
		/// <summary>
		/// Gets or sets the top-left corner of the page.
		/// </summary>
		public PointF Location
		{
			get
			{
				return m_Bounds.Location;
			}
			set
			{
				Bounds = new RectangleF(value, m_Bounds.Size);
			}
		}
		/// <summary>
		/// Gets or sets the page width (the location stays).
		/// </summary>
		public float Width
		{
			get
			{
				return m_Bounds.Width;
			}
			set
			{
				Bounds = new RectangleF(m_Bounds.X, m_Bounds.Y, value, m_Bounds.Height);
			}
		}
		/// <summary>
		/// Gets or sets the page height (the location stays).
		/// </summary>
		public float Height
		{
			get
			{
				return m_Bounds.Height;
			}
			set
			{
				Bounds = new RectangleF(m_Bounds.X, m_Bounds.Y, m_Bounds.Width, value);
			}
		}
		/// <summary>
		/// Gets or sets the resolution (dots per inch) used to turn document units into pixels.
		/// </summary>
		public float Resolution
		{
			get
			{
				return m_Resolution;
			}
			set
			{
				m_Resolution = value;
			}
		}
		/// <summary>
		/// Gets or sets the unit of all coordinates (null keeps the current one).
		/// </summary>
		public NMeasurementUnit MeasurementUnit
		{
			get
			{
				return m_MeasurementUnit;
			}
			set
			{
				if (value != null)
					m_MeasurementUnit = value;
			}
		}
		/// <summary>
		/// Gets or sets the unit lengths are shown in (null keeps the current one).
		/// </summary>
		public NMeasurementUnit CustomWorldMeasurementUnit
		{
			get
			{
				return m_CustomWorldMeasurementUnit;
			}
			set
			{
				if (value != null)
					m_CustomWorldMeasurementUnit = value;
			}
		}
		/// <summary>
		/// Gets or sets the drawing scale.
		/// </summary>
		public float CustomScale
		{
			get
			{
				return m_CustomScale;
			}
			set
			{
				m_CustomScale = value;
			}
		}
		/// <summary>
		/// Gets or sets how the drawing scale is applied (kept).
		/// </summary>
		public DrawingScaleMode DrawingScaleMode
		{
			get
			{
				return m_DrawingScaleMode;
			}
			set
			{
				m_DrawingScaleMode = value;
			}
		}
		/// <summary>
		/// Gets or sets the automatic page sizing (kept; the page never resizes by itself).
		/// </summary>
		public AutoBoundsMode AutoBoundsMode
		{
			get
			{
				return m_AutoBoundsMode;
			}
			set
			{
				m_AutoBoundsMode = value;
			}
		}
		/// <summary>
		/// Gets or sets the smallest automatic page size (kept).
		/// </summary>
		public SizeF AutoBoundsMinSize
		{
			get
			{
				return m_AutoBoundsMinSize;
			}
			set
			{
				m_AutoBoundsMinSize = value;
			}
		}
		/// <summary>
		/// Gets or sets the automatic page padding (null keeps the current one).
		/// </summary>
		public NMargins AutoBoundsPadding
		{
			get
			{
				return m_AutoBoundsPadding;
			}
			set
			{
				if (value != null)
					m_AutoBoundsPadding = value;
			}
		}
		/// <summary>
		/// Gets the measurement systems known to the document.
		/// </summary>
		[Browsable(false)]
		public NMeasurementSystemManager MeasurementSystemManager
		{
			get
			{
				return NMeasurementSystemManager.DefaultMeasurementSystemManager;
			}
		}

		#endregion

		#region Settings holders

		/// <summary>
		/// Gets or sets the graphics settings (null keeps the current ones).
		/// </summary>
		public NGraphicsSettings GraphicsSettings
		{
			get
			{
				return m_GraphicsSettings;
			}
			set
			{
				if (value != null)
					m_GraphicsSettings = value;
			}
		}
		/// <summary>
		/// Gets or sets the hit test settings (null keeps the current ones).
		/// </summary>
		public NHitTestSettings HitTestSettings
		{
			get
			{
				return m_HitTestSettings;
			}
			set
			{
				if (value != null)
					m_HitTestSettings = value;
			}
		}
		/// <summary>
		/// Gets or sets the connection container (null keeps the current one).
		/// </summary>
		public NConnectionContainer ConnectionContainer
		{
			get
			{
				return m_ConnectionContainer;
			}
			set
			{
				if (value != null)
					m_ConnectionContainer = value;
			}
		}
		/// <summary>
		/// Gets or sets the routing manager (null keeps the current one).
		/// </summary>
		public NRoutingManager RoutingManager
		{
			get
			{
				return m_RoutingManager;
			}
			set
			{
				if (value != null)
					m_RoutingManager = value;
			}
		}
		/// <summary>
		/// Gets or sets the drawing settings (null keeps the current ones).
		/// </summary>
		public NDrawingSettings Settings
		{
			get
			{
				return m_Settings;
			}
			set
			{
				if (value != null)
					m_Settings = value;
			}
		}

		#endregion

		#region Fields

		private NLayerCollection m_Layers;
		private NStencil m_ArrowheadShapeStencil;
		private Guid m_ActiveLayerUniqueId;
		private RectangleF m_Bounds;
		private float m_Resolution;
		private NMeasurementUnit m_MeasurementUnit;
		private NMeasurementUnit m_CustomWorldMeasurementUnit;
		private float m_CustomScale;
		private DrawingScaleMode m_DrawingScaleMode;
		private AutoBoundsMode m_AutoBoundsMode;
		private SizeF m_AutoBoundsMinSize;
		private NMargins m_AutoBoundsPadding;
		private NGraphicsSettings m_GraphicsSettings;
		private NHitTestSettings m_HitTestSettings;
		private NConnectionContainer m_ConnectionContainer;
		private NRoutingManager m_RoutingManager;
		private NDrawingSettings m_Settings;

		#endregion
	}

	#endregion
}
