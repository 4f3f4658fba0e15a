// Stand-in for outside code: the shape base of the outside Nevron.Diagram namespace (text, labels,
// ports, end points, mouse hook), written from what the project's code calls.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region NShape

	/// <summary>
	/// A model with labels and ports.
	/// </summary>
	[Serializable]
	public abstract partial class NShape : NModel
	{
		#region Constructors

		/// <summary>
		/// Empty label and port collections.
		/// </summary>
		protected NShape()
		{
			m_Labels = new NLabelCollection();
			m_Ports = new NPortCollection();
			m_Labels.UpdateReferences(this);
			m_Ports.UpdateReferences(this);
		}

		#endregion

		#region Labels and ports

		/// <summary>
		/// Gets the labels.
		/// </summary>
		[Browsable(false)]
		public NLabelCollection Labels
		{
			get
			{
				return m_Labels;
			}
		}
		/// <summary>
		/// Gets the ports.
		/// </summary>
		[Browsable(false)]
		public NPortCollection Ports
		{
			get
			{
				return m_Ports;
			}
		}
		/// <summary>
		/// Gets or sets the text of the default label (setting creates one when there is none).
		/// </summary>
		public virtual string Text
		{
			get
			{
				NLabel label = m_Labels.DefaultLabel;
				return label == null ? "" : label.Text;
			}
			set
			{
				if (!OnPropertyChanging("Text", value))
					return;
				NLabel label = m_Labels.DefaultLabel;
				if (label == null)
				{
					label = CreateDefaultLabel();
					m_Labels.AddChild(label);
					m_Labels.DefaultLabelUniqueId = label.UniqueId;
				}
				label.Text = value;
			}
		}
		/// <summary>
		/// A new default label for this shape.
		/// </summary>
		protected virtual NLabel CreateDefaultLabel()
		{
			NLabel label = new NLabel();
			label.AnchorUniqueId = UniqueId;
			return label;
		}
		/// <summary>
		/// The labels and ports belong to the shape.
		/// </summary>
		protected override NDiagramElement[] GetOwnedElements()
		{
			return new NDiagramElement[] { m_Labels, m_Ports };
		}
		/// <summary>
		/// Ports given in model space follow the model bounds.
		/// </summary>
		protected override void OnModelBoundsChanged(RectangleF oldModelBounds, RectangleF newModelBounds)
		{
			base.OnModelBoundsChanged(oldModelBounds, newModelBounds);
			foreach (INNode node in m_Ports.Children(null))
			{
				NPort port = node as NPort;
				if (port != null)
					port.MapModelPoint(oldModelBounds, newModelBounds);
			}
		}

		#endregion

		#region End points

		/// <summary>
		/// Gets or sets the start point in the scene (for 2D shapes the top-left model corner).
		/// </summary>
		public virtual PointF StartPoint
		{
			get
			{
				return Transform.TransformPoint(ModelBounds.Location);
			}
			set
			{
				Bounds = RectangleF.FromLTRB(value.X, value.Y, EndPoint.X, EndPoint.Y);
			}
		}
		/// <summary>
		/// Gets or sets the end point in the scene (for 2D shapes the bottom-right model corner).
		/// </summary>
		public virtual PointF EndPoint
		{
			get
			{
				RectangleF model = ModelBounds;
				return Transform.TransformPoint(new PointF(model.Right, model.Bottom));
			}
			set
			{
				Bounds = RectangleF.FromLTRB(StartPoint.X, StartPoint.Y, value.X, value.Y);
			}
		}

		#endregion

		#region Options

		/// <summary>
		/// Gets or sets whether the model bounds follow the geometry automatically.
		/// </summary>
		public bool AutoUpdateModelBounds
		{
			get
			{
				return m_AutoUpdateModelBounds;
			}
			set
			{
				m_AutoUpdateModelBounds = value;
			}
		}
		/// <summary>
		/// Gets or sets whether moving the shape moves the vertices its edges lead to.
		/// </summary>
		public bool TranslateDestinationVertices
		{
			get
			{
				return m_TranslateDestinationVertices;
			}
			set
			{
				m_TranslateDestinationVertices = value;
			}
		}

		#endregion

		#region Mouse

		/// <summary>
		/// Called by the view when the mouse goes down on the shape.
		/// </summary>
		public virtual void OnMouseDown(NMouseEventArgs e)
		{
		}

		#endregion

		#region Painting

		/// <summary>
		/// Paints the shape, then its labels.
		/// </summary>
		public override void Paint(NPaintContext context)
		{
			if (!Visible)
				return;
			PaintShape(context);
			context.PushStyle(Style);
			foreach (INNode node in m_Labels.Children(null))
			{
				NLabel label = node as NLabel;
				if (label != null)
					label.Paint(context);
			}
			context.PopStyle();
		}
		/// <summary>
		/// Paints the shape without its labels.
		/// </summary>
		protected virtual void PaintShape(NPaintContext context)
		{
			base.Paint(context);
		}

		#endregion

		#region Fields

		private NLabelCollection m_Labels;
		private NPortCollection m_Ports;
		private bool m_AutoUpdateModelBounds;
		private bool m_TranslateDestinationVertices;

		#endregion
	}

	#endregion
}
