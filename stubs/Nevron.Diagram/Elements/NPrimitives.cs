// Stand-in for outside code: the primitive shapes of the outside Nevron.Diagram namespace (line,
// polyline, polygon, rectangle, Bezier curve, elliptical arc, closed curve and custom paths),
// written from what the project's code calls. Points are kept in model space; the scene points
// are the model points through the shape's transform.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region NPrimitiveShape

	/// <summary>
	/// A shape defined by points.
	/// </summary>
	[Serializable]
	public abstract partial class NPrimitiveShape : NShape
	{
		#region Constructors

		/// <summary>
		/// A primitive with the given model points.
		/// </summary>
		protected NPrimitiveShape(PointF[] points)
		{
			m_ModelPoints = points != null ? (PointF[])points.Clone() : new PointF[0];
		}

		#endregion

		#region Points

		/// <summary>
		/// Gets or sets the points in the scene.
		/// </summary>
		public virtual PointF[] Points
		{
			get
			{
				return Transform.TransformPoints(m_ModelPoints);
			}
			set
			{
				m_ModelPoints = Transform.GetInverse().TransformPoints(value != null ? value : new PointF[0]);
			}
		}
		/// <summary>
		/// Gets or sets the points in model space.
		/// </summary>
		[Browsable(false)]
		public PointF[] ModelPoints
		{
			get
			{
				return m_ModelPoints;
			}
			set
			{
				m_ModelPoints = value != null ? value : new PointF[0];
			}
		}
		/// <summary>
		/// Gets or sets the first point in the scene.
		/// </summary>
		public override PointF StartPoint
		{
			get
			{
				return m_ModelPoints.Length == 0 ? PointF.Empty : Transform.TransformPoint(m_ModelPoints[0]);
			}
			set
			{
				SetScenePoint(0, value);
			}
		}
		/// <summary>
		/// Gets or sets the last point in the scene.
		/// </summary>
		public override PointF EndPoint
		{
			get
			{
				return m_ModelPoints.Length == 0 ? PointF.Empty : Transform.TransformPoint(m_ModelPoints[m_ModelPoints.Length - 1]);
			}
			set
			{
				SetScenePoint(Math.Max(m_ModelPoints.Length - 1, 1), value);
			}
		}

		private void SetScenePoint(int index, PointF value)
		{
			if (m_ModelPoints.Length <= index)
			{
				PointF[] points = new PointF[index + 1];
				m_ModelPoints.CopyTo(points, 0);
				for (int i = m_ModelPoints.Length; i <= index; i++)
					points[i] = Transform.GetInverse().TransformPoint(value);
				m_ModelPoints = points;
			}
			m_ModelPoints[index] = Transform.GetInverse().TransformPoint(value);
		}

		#endregion

		#region Geometry

		/// <summary>
		/// Adds the figure of the model points to a path.
		/// </summary>
		protected abstract void AddModelFigure(GraphicsPath path);
		/// <summary>
		/// The path of the model in model space.
		/// </summary>
		protected GraphicsPath GetModelPath()
		{
			GraphicsPath path = new GraphicsPath();
			if (m_ModelPoints.Length > 0)
				AddModelFigure(path);
			return path;
		}
		/// <summary>
		/// Gets the path in the scene (a new object on every call).
		/// </summary>
		[Browsable(false)]
		public GraphicsPath Path
		{
			get
			{
				return GetScenePath();
			}
		}
		/// <summary>
		/// The path in the scene.
		/// </summary>
		public override GraphicsPath GetScenePath()
		{
			GraphicsPath path = GetModelPath();
			using (Matrix matrix = Transform.ToMatrix())
				path.Transform(matrix);
			return path;
		}
		/// <summary>
		/// Gets the length of the path in the scene (perimeter of closed figures).
		/// </summary>
		[Browsable(false)]
		public float Length
		{
			get
			{
				using (GraphicsPath path = GetScenePath())
					return PathLength(path);
			}
		}
		/// <summary>
		/// The length of a path (curves flattened, closed figures closed).
		/// </summary>
		public static float PathLength(GraphicsPath path)
		{
			if (path.PointCount < 2)
				return 0;
			using (GraphicsPath flat = (GraphicsPath)path.Clone())
			{
				flat.Flatten(null, 0.01f);
				PointF[] points = flat.PathPoints;
				byte[] types = flat.PathTypes;
				double length = 0;
				int figureStart = 0;
				for (int i = 1; i <= points.Length; i++)
				{
					bool endOfFigure = i == points.Length || (types[i] & (byte)PathPointType.PathTypeMask) == (byte)PathPointType.Start;
					if (!endOfFigure)
					{
						length += Distance(points[i - 1], points[i]);
						continue;
					}
					if ((types[i - 1] & (byte)PathPointType.CloseSubpath) != 0)
						length += Distance(points[i - 1], points[figureStart]);
					figureStart = i;
				}
				return (float)length;
			}
		}
		/// <summary>
		/// The distance between two points.
		/// </summary>
		public static double Distance(PointF a, PointF b)
		{
			double dx = b.X - a.X, dy = b.Y - a.Y;
			return Math.Sqrt(dx * dx + dy * dy);
		}
		/// <summary>
		/// The bounds of the model path.
		/// </summary>
		public override RectangleF ModelBounds
		{
			get
			{
				using (GraphicsPath path = GetModelPath())
				{
					if (path.PointCount == 0)
						return RectangleF.Empty;
					path.Flatten(null, 0.01f);
					return BoundsOf(path.PathPoints);
				}
			}
		}
		/// <summary>
		/// Maps every model point from the old model bounds to the new ones.
		/// </summary>
		protected override void SetModelBounds(RectangleF bounds)
		{
			RectangleF old = ModelBounds;
			for (int i = 0; i < m_ModelPoints.Length; i++)
				m_ModelPoints[i] = MapPoint(m_ModelPoints[i], old, bounds);
		}
		/// <summary>
		/// The flattened model path.
		/// </summary>
		protected override PointF[] GetModelOutline()
		{
			using (GraphicsPath path = GetModelPath())
			{
				if (path.PointCount == 0)
					return new PointF[0];
				path.Flatten(null, 0.01f);
				return path.PathPoints;
			}
		}
		/// <summary>
		/// Open primitives are not filled.
		/// </summary>
		protected override bool IsFilled
		{
			get
			{
				return false;
			}
		}

		#endregion

		#region Fields

		/// <summary>
		/// The points in model space.
		/// </summary>
		protected PointF[] m_ModelPoints;

		#endregion
	}

	#endregion

	#region NLine

	/// <summary>
	/// A line between two points.
	/// </summary>
	[Serializable]
	public partial class NLine : NPrimitiveShape
	{
		/// <summary>
		/// A line from (0,0) to (0,0).
		/// </summary>
		public NLine()
			: this(PointF.Empty, PointF.Empty)
		{
		}
		/// <summary>
		/// A line between two points.
		/// </summary>
		public NLine(float x1, float y1, float x2, float y2)
			: this(new PointF(x1, y1), new PointF(x2, y2))
		{
		}
		/// <summary>
		/// A line between two points.
		/// </summary>
		public NLine(PointF start, PointF end)
			: base(new PointF[] { start, end })
		{
		}

		/// <summary>
		/// The line.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			path.AddLine(m_ModelPoints[0], m_ModelPoints[m_ModelPoints.Length - 1]);
		}
	}

	#endregion

	#region NPolyline

	/// <summary>
	/// An open polyline.
	/// </summary>
	[Serializable]
	public partial class NPolyline : NPrimitiveShape
	{
		/// <summary>
		/// A polyline without points.
		/// </summary>
		public NPolyline()
			: base(null)
		{
		}
		/// <summary>
		/// A polyline through the points.
		/// </summary>
		public NPolyline(PointF[] points)
			: base(points)
		{
		}

		/// <summary>
		/// The lines.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			if (m_ModelPoints.Length == 1)
				path.AddLine(m_ModelPoints[0], m_ModelPoints[0]);
			else
				path.AddLines(m_ModelPoints);
		}
	}

	#endregion

	#region NPolygon

	/// <summary>
	/// A closed polygon.
	/// </summary>
	[Serializable]
	public partial class NPolygon : NPrimitiveShape
	{
		/// <summary>
		/// A polygon without points.
		/// </summary>
		public NPolygon()
			: base(null)
		{
		}
		/// <summary>
		/// A polygon of the points.
		/// </summary>
		public NPolygon(PointF[] points)
			: base(points)
		{
		}

		/// <summary>
		/// The closed polygon.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			if (m_ModelPoints.Length < 3)
				path.AddLines(m_ModelPoints.Length == 1 ? new PointF[] { m_ModelPoints[0], m_ModelPoints[0] } : m_ModelPoints);
			else
				path.AddPolygon(m_ModelPoints);
		}
		/// <summary>
		/// Polygons are filled.
		/// </summary>
		protected override bool IsFilled
		{
			get
			{
				return true;
			}
		}
	}

	#endregion

	#region NRectangle

	/// <summary>
	/// A rectangle.
	/// </summary>
	[Serializable]
	public partial class NRectangle : NPolygon
	{
		/// <summary>
		/// A rectangle of the given place and size.
		/// </summary>
		public NRectangle(float x, float y, float width, float height)
			: base(Corners(new RectangleF(x, y, width, height)))
		{
		}
	}

	#endregion

	#region NClosedCurve

	/// <summary>
	/// A closed smooth curve through points.
	/// </summary>
	[Serializable]
	public partial class NClosedCurve : NPolygon
	{
		/// <summary>
		/// A closed curve without points.
		/// </summary>
		public NClosedCurve()
		{
		}
		/// <summary>
		/// A closed curve through the points.
		/// </summary>
		public NClosedCurve(PointF[] points)
			: base(points)
		{
		}

		/// <summary>
		/// The closed curve.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			if (m_ModelPoints.Length < 3)
				base.AddModelFigure(path);
			else
				path.AddClosedCurve(m_ModelPoints);
		}
	}

	#endregion

	#region NBezierCurve

	/// <summary>
	/// One cubic Bezier curve: start, two control points, end.
	/// </summary>
	[Serializable]
	public partial class NBezierCurve : NPrimitiveShape
	{
		/// <summary>
		/// A curve at (0,0).
		/// </summary>
		public NBezierCurve()
			: base(new PointF[4])
		{
		}

		/// <summary>
		/// Makes the curve run from start to end, bending to one side: the control points lie at
		/// one and two thirds of the chord, a quarter of its length to its left.
		/// </summary>
		public void DefineModel(PointF start, PointF end)
		{
			float dx = end.X - start.X, dy = end.Y - start.Y;
			float nx = dy / 4, ny = -dx / 4;
			PointF first = new PointF(start.X + dx / 3 + nx, start.Y + dy / 3 + ny);
			PointF second = new PointF(start.X + 2 * dx / 3 + nx, start.Y + 2 * dy / 3 + ny);
			m_ModelPoints = Transform.GetInverse().TransformPoints(new PointF[] { start, first, second, end });
		}
		/// <summary>
		/// The Bezier.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			if (m_ModelPoints.Length < 4)
				path.AddLines(m_ModelPoints.Length == 1 ? new PointF[] { m_ModelPoints[0], m_ModelPoints[0] } : m_ModelPoints);
			else
				path.AddBezier(m_ModelPoints[0], m_ModelPoints[1], m_ModelPoints[2], m_ModelPoints[3]);
		}
	}

	#endregion

	#region NEllipticalArc

	/// <summary>
	/// A quarter of an ellipse from one point to another, inside the rectangle of the two points.
	/// </summary>
	[Serializable]
	public partial class NEllipticalArc : NPrimitiveShape
	{
		/// <summary>
		/// An arc at (0,0).
		/// </summary>
		public NEllipticalArc()
			: base(new PointF[2])
		{
		}

		/// <summary>
		/// Makes the arc run from start to end (scene points); the ellipse is centred at (end.X, start.Y)
		/// in model space.
		/// </summary>
		public void DefineModel(PointF start, PointF end)
		{
			m_ModelPoints = Transform.GetInverse().TransformPoints(new PointF[] { start, end });
		}
		/// <summary>
		/// The arc (a line when the two points share an axis).
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			PointF start = m_ModelPoints[0];
			PointF end = m_ModelPoints[m_ModelPoints.Length - 1];
			float rx = Math.Abs(end.X - start.X), ry = Math.Abs(end.Y - start.Y);
			if (rx == 0 || ry == 0)
			{
				path.AddLine(start, end);
				return;
			}
			PointF center = new PointF(end.X, start.Y);
			float startAngle = start.X > center.X ? 0 : 180;
			float endAngle = end.Y > center.Y ? 90 : 270;
			float sweep = endAngle - startAngle;
			if (sweep > 180)
				sweep -= 360;
			else if (sweep < -180)
				sweep += 360;
			path.AddArc(center.X - rx, center.Y - ry, rx * 2, ry * 2, startAngle, sweep);
		}
	}

	#endregion

	#region NPath

	/// <summary>
	/// A shape of any path (points and point types of a GraphicsPath).
	/// </summary>
	[Serializable]
	public partial class NPath : NPrimitiveShape
	{
		/// <summary>
		/// An empty path.
		/// </summary>
		public NPath()
			: base(null)
		{
			m_Types = new byte[0];
		}
		/// <summary>
		/// A copy of the given path.
		/// </summary>
		public NPath(GraphicsPath path)
			: this()
		{
			DefineModel(path);
		}

		/// <summary>
		/// Takes a copy of the given path as the model.
		/// </summary>
		public void DefineModel(GraphicsPath path)
		{
			if (path == null || path.PointCount == 0)
			{
				m_ModelPoints = new PointF[0];
				m_Types = new byte[0];
				return;
			}
			m_ModelPoints = Transform.GetInverse().TransformPoints(path.PathPoints);
			m_Types = path.PathTypes;
			m_FillMode = path.FillMode;
		}
		/// <summary>
		/// The path.
		/// </summary>
		protected override void AddModelFigure(GraphicsPath path)
		{
			if (m_Types == null || m_Types.Length != m_ModelPoints.Length)
			{
				path.AddLines(m_ModelPoints);
				return;
			}
			using (GraphicsPath own = new GraphicsPath(m_ModelPoints, m_Types, m_FillMode))
				path.AddPath(own, false);
			path.FillMode = m_FillMode;
		}

		private byte[] m_Types;
		private FillMode m_FillMode;
	}

	#endregion

	#region NCustomStrokePath

	/// <summary>
	/// A path drawn with the stroke only.
	/// </summary>
	[Serializable]
	public partial class NCustomStrokePath : NPath
	{
		/// <summary>
		/// An empty path.
		/// </summary>
		public NCustomStrokePath()
		{
		}
		/// <summary>
		/// A copy of the given path.
		/// </summary>
		public NCustomStrokePath(GraphicsPath path)
			: base(path)
		{
		}
	}

	#endregion

	#region NCustomFilledPath

	/// <summary>
	/// A path drawn filled and stroked.
	/// </summary>
	[Serializable]
	public partial class NCustomFilledPath : NPath
	{
		/// <summary>
		/// An empty path.
		/// </summary>
		public NCustomFilledPath()
		{
		}
		/// <summary>
		/// A copy of the given path.
		/// </summary>
		public NCustomFilledPath(GraphicsPath path)
			: base(path)
		{
		}

		/// <summary>
		/// Filled.
		/// </summary>
		protected override bool IsFilled
		{
			get
			{
				return true;
			}
		}
	}

	#endregion
}
