// Stand-in for outside code: the node, transformable and model bases of the outside Nevron.Diagram
// namespace, written from what the project's code calls. A model keeps its geometry in model space
// (its unrotated place in the scene) and a live transform from model space to the scene.
using System;
using System.ComponentModel;
using System.Drawing;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region NDiagramNode

	/// <summary>
	/// A node of the drawing.
	/// </summary>
	[Serializable]
	public abstract partial class NDiagramNode : NDiagramElement
	{
	}

	#endregion

	#region NTransformable

	/// <summary>
	/// A node with a transform from its model space to the scene.
	/// </summary>
	[Serializable]
	public abstract partial class NTransformable : NDiagramNode
	{
		#region Constructors

		/// <summary>
		/// The identity transform.
		/// </summary>
		protected NTransformable()
		{
			m_Transform = new NTransform();
			m_AppliedTransform = new NTransform();
		}

		#endregion

		#region Transform

		/// <summary>
		/// Gets the live transform (callers change it and pass it to StencilTransform).
		/// </summary>
		[Browsable(false)]
		public NTransform Transform
		{
			get
			{
				return m_Transform;
			}
		}
		/// <summary>
		/// Applies a transform as the node's transform: OnTransformChanging may refuse it (the last
		/// applied transform comes back); otherwise ports and labels follow and OnBoundsChanged runs.
		/// </summary>
		public void StencilTransform(NTransform transform)
		{
			if (transform == null)
				throw new ArgumentNullException("transform");
			if (!OnTransformChanging(transform))
			{
				m_Transform.CopyFrom(m_AppliedTransform);
				return;
			}
			if (transform != m_Transform)
				m_Transform.CopyFrom(transform);
			m_AppliedTransform.CopyFrom(m_Transform);
			OnBoundsChanged();
		}

		#endregion

		#region Hooks

		/// <summary>
		/// Called before a new transform is applied; false keeps the old one.
		/// </summary>
		protected virtual bool OnTransformChanging(NTransform newTransform)
		{
			return true;
		}
		/// <summary>
		/// Called before the transform-in-container mode changes; false refuses.
		/// </summary>
		protected virtual bool OnTransformInContainerChanging(TransformInContainer value)
		{
			return true;
		}
		/// <summary>
		/// Called before the transform-children mode changes; false refuses.
		/// </summary>
		protected virtual bool OnTransformChildrenChanging(TransformChildren value)
		{
			return true;
		}
		/// <summary>
		/// Called before a property changes; false refuses.
		/// </summary>
		protected virtual bool OnPropertyChanging(string propertyName, object newValue)
		{
			return true;
		}
		/// <summary>
		/// Called before the pin alignment changes; false refuses.
		/// </summary>
		protected virtual bool OnPinAlignmentChanging(NContentAlignment newAlign)
		{
			return true;
		}
		/// <summary>
		/// Called before the bounds change; false keeps the old bounds.
		/// </summary>
		protected virtual bool OnBoundsChanging(RectangleF newBounds)
		{
			return true;
		}
		/// <summary>
		/// Called after the bounds or the transform changed.
		/// </summary>
		protected virtual void OnBoundsChanged()
		{
		}

		#endregion

		#region Fields

		private NTransform m_Transform;
		private NTransform m_AppliedTransform;

		#endregion
	}

	#endregion

	#region NModel

	/// <summary>
	/// A node with a geometry: bounds, size, location, centre, permissions and interaction style.
	/// </summary>
	[Serializable]
	public abstract partial class NModel : NTransformable, INBoundable
	{
		#region Constructors

		/// <summary>
		/// Default permissions and interaction style.
		/// </summary>
		protected NModel()
		{
			m_Permissions = new NPermissions();
			m_InteractionStyle = new NInteractionStyle();
		}

		#endregion

		#region Geometry in model space

		/// <summary>
		/// Gets the unrotated bounds of the model (the space of Center and of port points).
		/// </summary>
		[Browsable(false)]
		public abstract RectangleF ModelBounds
		{
			get;
		}
		/// <summary>
		/// Moves and scales the model geometry so that its model bounds become the given rectangle.
		/// </summary>
		protected abstract void SetModelBounds(RectangleF bounds);
		/// <summary>
		/// Points whose scene positions give the scene bounds (the model bounds corners by default).
		/// </summary>
		protected virtual PointF[] GetModelOutline()
		{
			return Corners(ModelBounds);
		}
		/// <summary>
		/// The corners of a rectangle: top-left, top-right, bottom-right, bottom-left.
		/// </summary>
		protected static PointF[] Corners(RectangleF r)
		{
			return new PointF[] { new PointF(r.Left, r.Top), new PointF(r.Right, r.Top), new PointF(r.Right, r.Bottom), new PointF(r.Left, r.Bottom) };
		}
		/// <summary>
		/// The axis-aligned rectangle around points (empty for none).
		/// </summary>
		public static RectangleF BoundsOf(PointF[] points)
		{
			if (points == null || points.Length == 0)
				return RectangleF.Empty;
			float left = points[0].X, top = points[0].Y, right = left, bottom = top;
			foreach (PointF point in points)
			{
				left = Math.Min(left, point.X);
				top = Math.Min(top, point.Y);
				right = Math.Max(right, point.X);
				bottom = Math.Max(bottom, point.Y);
			}
			return RectangleF.FromLTRB(left, top, right, bottom);
		}
		/// <summary>
		/// Maps a point from one rectangle to another (an axis of zero size only moves).
		/// </summary>
		public static PointF MapPoint(PointF point, RectangleF from, RectangleF to)
		{
			float x = from.Width == 0 ? point.X - from.X + to.X + to.Width / 2 : to.X + (point.X - from.X) * to.Width / from.Width;
			float y = from.Height == 0 ? point.Y - from.Y + to.Y + to.Height / 2 : to.Y + (point.Y - from.Y) * to.Height / from.Height;
			return new PointF(x, y);
		}

		#endregion

		#region Bounds

		/// <summary>
		/// Gets or sets the axis-aligned bounds in the scene. Setting asks OnBoundsChanging, moves and
		/// scales the model (a rotated model keeps its angle), then calls OnBoundsChanged.
		/// </summary>
		public virtual RectangleF Bounds
		{
			get
			{
				return BoundsOf(Transform.TransformPoints(GetModelOutline()));
			}
			set
			{
				// drags to the left or up give negative sizes
				RectangleF bounds = RectangleF.FromLTRB(Math.Min(value.Left, value.Right), Math.Min(value.Top, value.Bottom),
					Math.Max(value.Left, value.Right), Math.Max(value.Top, value.Bottom));
				if (!OnBoundsChanging(bounds))
					return;
				NElementHistoryService history = HistoryService;
				if (history != null)
					history.RecordElementPropertyChange("Bounds", this, "Bounds");
				ApplyBounds(bounds);
			}
		}
		/// <summary>
		/// Moves and scales the model to the given scene bounds and calls OnBoundsChanged, without
		/// asking OnBoundsChanging (a composite moves its children this way).
		/// </summary>
		internal void ApplyBounds(RectangleF bounds)
		{
			RectangleF oldModel = ModelBounds;
			RectangleF newModel;
			NTransform inverse = Transform.GetInverse();
			if (!Transform.IsRotated)
			{
				newModel = BoundsOf(inverse.TransformPoints(Corners(bounds)));
			}
			else
			{
				RectangleF old = Bounds;
				float sx = old.Width == 0 ? 1 : bounds.Width / old.Width;
				float sy = old.Height == 0 ? 1 : bounds.Height / old.Height;
				PointF center = inverse.TransformPoint(new PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2));
				float width = oldModel.Width * sx;
				float height = oldModel.Height * sy;
				newModel = new RectangleF(center.X - width / 2, center.Y - height / 2, width, height);
			}
			SetModelBounds(newModel);
			OnModelBoundsChanged(oldModel, newModel);
			OnBoundsChanged();
		}
		/// <summary>
		/// Called after the model bounds were changed through Bounds (ports follow here).
		/// </summary>
		protected virtual void OnModelBoundsChanged(RectangleF oldModelBounds, RectangleF newModelBounds)
		{
		}
		/// <summary>
		/// Gets or sets the width of the bounds (the location stays).
		/// </summary>
		public float Width
		{
			get
			{
				return Bounds.Width;
			}
			set
			{
				RectangleF bounds = Bounds;
				Bounds = new RectangleF(bounds.X, bounds.Y, value, bounds.Height);
			}
		}
		/// <summary>
		/// Gets or sets the height of the bounds (the location stays).
		/// </summary>
		public float Height
		{
			get
			{
				return Bounds.Height;
			}
			set
			{
				RectangleF bounds = Bounds;
				Bounds = new RectangleF(bounds.X, bounds.Y, bounds.Width, value);
			}
		}
		/// <summary>
		/// Gets or sets the top-left corner of the bounds (setting moves the model).
		/// </summary>
		public PointF Location
		{
			get
			{
				return Bounds.Location;
			}
			set
			{
				RectangleF bounds = Bounds;
				Bounds = new RectangleF(value, bounds.Size);
			}
		}
		/// <summary>
		/// Gets the centre of the model (the rotation pivot) in the scene.
		/// </summary>
		[Browsable(false)]
		public PointF Center
		{
			get
			{
				RectangleF model = ModelBounds;
				return Transform.TransformPoint(new PointF(model.X + model.Width / 2, model.Y + model.Height / 2));
			}
		}
		/// <summary>
		/// Converts a point of model space to the scene.
		/// </summary>
		public PointF ModelToScene(PointF point)
		{
			return Transform.TransformPoint(point);
		}

		#endregion

		#region Permissions and interaction

		/// <summary>
		/// Gets or sets what the user may do with the model in the view.
		/// </summary>
		public NPermissions Permissions
		{
			get
			{
				return m_Permissions;
			}
			set
			{
				m_Permissions = value;
			}
		}
		/// <summary>
		/// Gets or sets which handles the view offers.
		/// </summary>
		public NInteractionStyle InteractionStyle
		{
			get
			{
				return m_InteractionStyle;
			}
			set
			{
				m_InteractionStyle = value;
			}
		}

		#endregion

		#region Painting and hit testing

		/// <summary>
		/// The outline of the model in the scene (for painting and hit testing).
		/// </summary>
		public virtual System.Drawing.Drawing2D.GraphicsPath GetScenePath()
		{
			System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath();
			path.AddPolygon(Transform.TransformPoints(Corners(ModelBounds)));
			return path;
		}
		/// <summary>
		/// Whether the scene point is on the model (inside, or within the tolerance of its outline).
		/// </summary>
		public virtual bool HitTest(PointF point, float tolerance)
		{
			using (System.Drawing.Drawing2D.GraphicsPath path = GetScenePath())
			{
				if (path.PointCount == 0)
					return false;
				if (IsFilled && path.IsVisible(point))
					return true;
				using (Pen pen = new Pen(Color.Black, Math.Max(tolerance * 2, 0.01f)))
					return path.IsOutlineVisible(point, pen);
			}
		}
		/// <summary>
		/// Whether the path is closed and filled when painted.
		/// </summary>
		protected virtual bool IsFilled
		{
			get
			{
				return true;
			}
		}
		/// <summary>
		/// Paints the model plainly with its style (parts it lacks come from the context).
		/// </summary>
		public virtual void Paint(NPaintContext context)
		{
			if (!Visible)
				return;
			using (System.Drawing.Drawing2D.GraphicsPath path = GetScenePath())
				context.PaintPath(path, IsFilled, Style);
		}

		#endregion

		#region Fields

		private NPermissions m_Permissions;
		private NInteractionStyle m_InteractionStyle;

		#endregion
	}

	#endregion
}
