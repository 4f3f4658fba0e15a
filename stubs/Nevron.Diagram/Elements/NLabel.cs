// Stand-in for outside code: the labels and label collections of the outside Nevron.Diagram
// namespace, written from what the project's code calls. The renderer asks every label for its
// layout through the virtual GetTextPaintInfo.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region PaintTextMode

	/// <summary>
	/// How a label text is laid out.
	/// </summary>
	[Serializable]
	public enum PaintTextMode
	{
		/// <summary>On one line centred at the origin.</summary>
		Normal,
		/// <summary>Wrapped into the size, centred at the origin.</summary>
		Fit
	}

	#endregion

	#region NTextPaintInfo

	/// <summary>
	/// The layout of a label text: mode, origin (centre of the text, scene), size (scene units)
	/// and orientation (degrees).
	/// </summary>
	[Serializable]
	public partial struct NTextPaintInfo
	{
		/// <summary>
		/// Gets or sets the layout mode.
		/// </summary>
		public PaintTextMode Mode
		{
			get
			{
				return m_Mode;
			}
			set
			{
				m_Mode = value;
			}
		}
		/// <summary>
		/// Gets or sets the centre of the text in the scene.
		/// </summary>
		public PointF Origin
		{
			get
			{
				return m_Origin;
			}
			set
			{
				m_Origin = value;
			}
		}
		/// <summary>
		/// Gets or sets the size of the text area in scene units.
		/// </summary>
		public SizeF Size
		{
			get
			{
				return m_Size;
			}
			set
			{
				m_Size = value;
			}
		}
		/// <summary>
		/// Gets or sets the orientation in degrees.
		/// </summary>
		public float Orientation
		{
			get
			{
				return m_Orientation;
			}
			set
			{
				m_Orientation = value;
			}
		}

		private PaintTextMode m_Mode;
		private PointF m_Origin;
		private SizeF m_Size;
		private float m_Orientation;
	}

	#endregion

	#region NLabel

	/// <summary>
	/// A text shown at its anchor shape.
	/// </summary>
	[Serializable]
	public partial class NLabel : NDiagramElement
	{
		#region Constructors

		/// <summary>
		/// An empty label.
		/// </summary>
		public NLabel()
		{
			m_Text = "";
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the text.
		/// </summary>
		public virtual string Text
		{
			get
			{
				return m_Text;
			}
			set
			{
				m_Text = value;
			}
		}
		/// <summary>
		/// Gets or sets the unique id of the shape the label belongs to.
		/// </summary>
		[Browsable(false)]
		public Guid AnchorUniqueId
		{
			get
			{
				return m_AnchorUniqueId;
			}
			set
			{
				m_AnchorUniqueId = value;
			}
		}
		/// <summary>
		/// Gets the shape the label belongs to: the shape whose label collection holds the label,
		/// else the anchor found in the document.
		/// </summary>
		[Browsable(false)]
		public NModel Anchor
		{
			get
			{
				INNode collection = ParentNode;
				NModel owner = collection == null ? null : collection.ParentNode as NModel;
				if (owner != null)
					return owner;
				NDrawingDocument document = Document;
				if (document != null && m_AnchorUniqueId != Guid.Empty)
					return document.GetElementFromUniqueId(m_AnchorUniqueId) as NModel;
				return null;
			}
		}
		/// <summary>
		/// Gets the event sink service of the document, or null.
		/// </summary>
		[Browsable(false)]
		public NDocumentEventSinkService EventSinkService
		{
			get
			{
				NDrawingDocument document = Document;
				return document == null ? null : document.EventSinkService;
			}
		}

		#endregion

		#region Layout

		/// <summary>
		/// The layout of the text: one line centred on the anchor's centre.
		/// </summary>
		public virtual bool GetTextPaintInfo(string text, ref NTextPaintInfo info)
		{
			NModel anchor = Anchor;
			if (anchor == null)
				return false;
			SizeF size = SizeF.Empty;
			MeasureStringInWorld(text, GetTextStyle(), ref size);
			info.Mode = PaintTextMode.Normal;
			info.Origin = anchor.Center;
			info.Size = size;
			info.Orientation = 0;
			return true;
		}
		/// <summary>
		/// The size of a text in the document's unit (millimetres without a document).
		/// </summary>
		public void MeasureStringInWorld(string text, NTextStyle textStyle, ref SizeF size)
		{
			NFontStyle fontStyle = textStyle != null && textStyle.FontStyle != null ? textStyle.FontStyle : new NFontStyle();
			using (Bitmap bitmap = new Bitmap(1, 1))
			using (System.Drawing.Graphics graphics = System.Drawing.Graphics.FromImage(bitmap))
			using (Font font = fontStyle.CreateFont(1))
			{
				graphics.PageUnit = GraphicsUnit.Point;
				SizeF points = graphics.MeasureString(string.IsNullOrEmpty(text) ? " " : text, font);
				NDrawingDocument document = Document;
				NMeasurementUnit unit = document != null && document.MeasurementUnit != null ? document.MeasurementUnit : NMetricUnit.Millimeter;
				size = new SizeF((float)unit.FromInches(points.Width / 72.0, 96), (float)unit.FromInches(points.Height / 72.0, 96));
			}
		}
		/// <summary>
		/// The text style of the label, else of its anchor, else of the document.
		/// </summary>
		protected NTextStyle GetTextStyle()
		{
			if (Style != null && Style.TextStyle != null)
				return Style.TextStyle;
			NModel anchor = Anchor;
			if (anchor != null && anchor.Style != null && anchor.Style.TextStyle != null)
				return anchor.Style.TextStyle;
			NDrawingDocument document = Document;
			if (document != null && document.Style != null)
				return document.Style.TextStyle;
			return null;
		}

		#endregion

		#region Editing and references

		/// <summary>
		/// Maps the anchor id.
		/// </summary>
		public override void ReplaceForeignUniqueIds(System.Collections.Hashtable mapUIds, bool makeNotFoundEmpty)
		{
			m_AnchorUniqueId = MapUniqueId(m_AnchorUniqueId, mapUIds, makeNotFoundEmpty);
		}
		/// <summary>
		/// Called by the view when in-place editing of the text ends.
		/// </summary>
		public virtual void OnEndInplaceEdit()
		{
			Invalidate();
		}
		/// <summary>
		/// The filter of the elements a reference property may point to (any element).
		/// </summary>
		public virtual NFilter GetFilterForReferenceProperty(string property)
		{
			return new NTrueFilter();
		}

		#endregion

		#region Painting

		/// <summary>
		/// Paints the text as GetTextPaintInfo lays it out.
		/// </summary>
		public virtual void Paint(NPaintContext context)
		{
			if (!Visible || string.IsNullOrEmpty(Text))
				return;
			NTextPaintInfo info = new NTextPaintInfo();
			if (GetTextPaintInfo(Text, ref info))
				context.PaintText(Text, info, Style);
		}

		#endregion

		#region Fields

		private string m_Text;
		private Guid m_AnchorUniqueId;

		#endregion
	}

	#endregion

	#region NLogicalLineLabel

	/// <summary>
	/// A label placed at a percentage of the length of its anchor's path.
	/// </summary>
	[Serializable]
	public partial class NLogicalLineLabel : NLabel
	{
		#region Constructors

		/// <summary>
		/// An empty label in the middle of its anchor.
		/// </summary>
		public NLogicalLineLabel()
		{
			m_Percent = 50;
		}
		/// <summary>
		/// A label with the text, anchored at the given shape, at a percentage of its path; the two
		/// flags are UseLineOrientation and AllowDownwardOrientation.
		/// </summary>
		public NLogicalLineLabel(string text, Guid anchorUniqueId, float percent, bool useLineOrientation, bool allowDownwardOrientation)
		{
			Text = text;
			AnchorUniqueId = anchorUniqueId;
			m_Percent = percent;
			m_UseLineOrientation = useLineOrientation;
			m_AllowDownwardOrientation = allowDownwardOrientation;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the place along the path in percent.
		/// </summary>
		public float Percent
		{
			get
			{
				return m_Percent;
			}
			set
			{
				m_Percent = value;
			}
		}
		/// <summary>
		/// Gets or sets whether the text follows the direction of the path.
		/// </summary>
		public bool UseLineOrientation
		{
			get
			{
				return m_UseLineOrientation;
			}
			set
			{
				m_UseLineOrientation = value;
			}
		}
		/// <summary>
		/// Gets or sets whether the text may read upside down.
		/// </summary>
		public bool AllowDownwardOrientation
		{
			get
			{
				return m_AllowDownwardOrientation;
			}
			set
			{
				m_AllowDownwardOrientation = value;
			}
		}

		#endregion

		#region Layout

		/// <summary>
		/// The text at Percent of the anchor's path (the centre of an anchor without points), turned
		/// along the path when UseLineOrientation is set.
		/// </summary>
		public override bool GetTextPaintInfo(string text, ref NTextPaintInfo info)
		{
			if (!base.GetTextPaintInfo(text, ref info))
				return false;
			NPrimitiveShape path = Anchor as NPrimitiveShape;
			PointF[] points = path != null ? path.Points : null;
			if (points == null || points.Length < 2)
				return true;
			double total = 0;
			for (int i = 1; i < points.Length; i++)
				total += NPrimitiveShape.Distance(points[i - 1], points[i]);
			double wanted = total * Math.Max(0, Math.Min(100, m_Percent)) / 100;
			for (int i = 1; i < points.Length; i++)
			{
				double segment = NPrimitiveShape.Distance(points[i - 1], points[i]);
				if (segment < wanted && i < points.Length - 1)
				{
					wanted -= segment;
					continue;
				}
				float t = segment == 0 ? 0 : (float)(wanted / segment);
				info.Origin = new PointF(points[i - 1].X + (points[i].X - points[i - 1].X) * t, points[i - 1].Y + (points[i].Y - points[i - 1].Y) * t);
				if (m_UseLineOrientation)
				{
					float angle = (float)(Math.Atan2(points[i].Y - points[i - 1].Y, points[i].X - points[i - 1].X) * 180 / Math.PI);
					if (!m_AllowDownwardOrientation && (angle > 90 || angle < -90))
						angle += 180;
					info.Orientation = angle;
				}
				break;
			}
			return true;
		}

		#endregion

		#region Fields

		private float m_Percent;
		private bool m_UseLineOrientation;
		private bool m_AllowDownwardOrientation;

		#endregion
	}

	#endregion

	#region NLabelCollection

	/// <summary>
	/// The labels of a shape; one of them is the default label behind the shape's Text.
	/// </summary>
	[Serializable]
	public partial class NLabelCollection : NDiagramElement, INElementComposite
	{
		/// <summary>
		/// An empty collection.
		/// </summary>
		public NLabelCollection()
		{
			CreateChildrenImpl();
		}

		/// <summary>
		/// Gets or sets the unique id of the default label.
		/// </summary>
		[Browsable(false)]
		public Guid DefaultLabelUniqueId
		{
			get
			{
				return m_DefaultLabelUniqueId;
			}
			set
			{
				m_DefaultLabelUniqueId = value;
			}
		}
		/// <summary>
		/// Gets the default label, or null.
		/// </summary>
		[Browsable(false)]
		public NLabel DefaultLabel
		{
			get
			{
				return GetChildFromUniqueId(m_DefaultLabelUniqueId) as NLabel;
			}
		}

		/// <summary>
		/// Maps the default label id.
		/// </summary>
		public override void ReplaceForeignUniqueIds(System.Collections.Hashtable mapUIds, bool makeNotFoundEmpty)
		{
			m_DefaultLabelUniqueId = MapUniqueId(m_DefaultLabelUniqueId, mapUIds, makeNotFoundEmpty);
		}

		private Guid m_DefaultLabelUniqueId;
	}

	#endregion
}
