// Stand-in for outside code: the composite of models of the outside Nevron.Diagram namespace,
// written from what the project's code calls. Its children are models in its model space, drawn
// in the order added; setting its bounds scales them all.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.Dom;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region NGeometryComposite

	/// <summary>
	/// A shape made of child models.
	/// </summary>
	[Serializable]
	public partial class NGeometryComposite : NShape, INElementComposite
	{
		#region Constructors

		/// <summary>
		/// An empty composite.
		/// </summary>
		public NGeometryComposite()
		{
			CreateChildrenImpl();
		}

		#endregion

		#region Model bounds

		/// <summary>
		/// Gets the union of the children's bounds.
		/// </summary>
		public override RectangleF ModelBounds
		{
			get
			{
				bool any = false;
				RectangleF bounds = m_EmptyBounds;
				foreach (INNode node in Children(null))
				{
					NModel model = node as NModel;
					if (model == null)
						continue;
					bounds = any ? RectangleF.Union(bounds, model.Bounds) : model.Bounds;
					any = true;
				}
				return bounds;
			}
		}
		/// <summary>
		/// Scales and moves every child from the old union to the given rectangle (a child does not
		/// veto this: the composite moves as one).
		/// </summary>
		protected override void SetModelBounds(RectangleF bounds)
		{
			RectangleF old = ModelBounds;
			bool any = false;
			foreach (INNode node in Children(null))
			{
				NModel model = node as NModel;
				if (model == null)
					continue;
				RectangleF child = model.Bounds;
				PointF topLeft = MapPoint(child.Location, old, bounds);
				PointF bottomRight = MapPoint(new PointF(child.Right, child.Bottom), old, bounds);
				model.ApplyBounds(RectangleF.FromLTRB(topLeft.X, topLeft.Y, bottomRight.X, bottomRight.Y));
				any = true;
			}
			if (!any)
				m_EmptyBounds = bounds;
		}
		/// <summary>
		/// Removes all children; the empty composite keeps their bounds as its own.
		/// </summary>
		public override void RemoveAllChildren()
		{
			m_EmptyBounds = ModelBounds;
			base.RemoveAllChildren();
		}

		#endregion

		#region Painting and hit testing

		/// <summary>
		/// The children's outlines in the scene.
		/// </summary>
		public override GraphicsPath GetScenePath()
		{
			GraphicsPath path = new GraphicsPath();
			foreach (INNode node in Children(null))
			{
				NModel model = node as NModel;
				if (model == null)
					continue;
				using (GraphicsPath child = model.GetScenePath())
				{
					if (child.PointCount > 0)
						path.AddPath(child, false);
				}
			}
			using (Matrix matrix = Transform.ToMatrix())
				path.Transform(matrix);
			return path;
		}
		/// <summary>
		/// Whether a child is hit.
		/// </summary>
		public override bool HitTest(PointF point, float tolerance)
		{
			return HitTestChild(point, tolerance) != null;
		}
		/// <summary>
		/// The deepest child model at a scene point (the last drawn first), or null.
		/// </summary>
		public virtual NModel HitTestChild(PointF point, float tolerance)
		{
			PointF local = Transform.GetInverse().TransformPoint(point);
			NNodeList children = Children(null);
			for (int i = children.Count - 1; i >= 0; i--)
			{
				NModel model = children[i] as NModel;
				if (model == null || !model.Visible || !model.HitTest(local, tolerance))
					continue;
				NGeometryComposite composite = model as NGeometryComposite;
				NModel deeper = composite != null ? composite.HitTestChild(local, tolerance) : null;
				return deeper != null ? deeper : model;
			}
			return null;
		}
		/// <summary>
		/// Paints the children in order through this transform, with this style as their fallback.
		/// </summary>
		protected override void PaintShape(NPaintContext context)
		{
			context.PushTransform(Transform);
			context.PushStyle(Style);
			try
			{
				foreach (INNode node in Children(null))
				{
					NModel model = node as NModel;
					if (model != null)
						model.Paint(context);
				}
			}
			finally
			{
				context.PopStyle();
				context.PopTransform();
			}
		}

		#endregion

		#region Fields

		private RectangleF m_EmptyBounds;

		#endregion
	}

	#endregion
}
