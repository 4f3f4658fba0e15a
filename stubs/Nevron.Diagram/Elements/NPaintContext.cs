// Stand-in for outside code: plain GDI+ painting of diagram elements for the outside diagram
// renderer. A renderer sets the Graphics transform to scene -> device, creates one NPaintContext
// and calls Paint on each visible element in drawing order; elements draw their scene paths with
// their style, falling back on the styles pushed by their containers and the document.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using Nevron.GraphicsCore;

namespace Nevron.Diagram
{
	#region NPaintContext

	/// <summary>
	/// What elements need to paint themselves: the graphics (scene coordinates), the scene unit and
	/// resolution, the fallback styles and the transform of enclosing geometries.
	/// </summary>
	public partial class NPaintContext
	{
		#region Constructors

		/// <summary>
		/// A context for a graphics whose transform maps the scene (in <paramref name="sceneUnit"/>)
		/// to the device; <paramref name="resolution"/> is the dpi that unit-less and pixel lengths
		/// refer to; <paramref name="documentStyle"/> gives the last fallback parts (may be null).
		/// </summary>
		public NPaintContext(System.Drawing.Graphics graphics, NMeasurementUnit sceneUnit, float resolution, NStyle documentStyle)
		{
			m_Graphics = graphics;
			m_SceneUnit = sceneUnit != null ? sceneUnit : NMetricUnit.Millimeter;
			m_Resolution = resolution > 0 ? resolution : 96;
			m_Styles = new ArrayList();
			m_Transforms = new ArrayList();
			if (documentStyle != null)
				m_Styles.Add(documentStyle);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the graphics.
		/// </summary>
		public System.Drawing.Graphics Graphics
		{
			get
			{
				return m_Graphics;
			}
		}
		/// <summary>
		/// Gets the unit of scene coordinates.
		/// </summary>
		public NMeasurementUnit SceneUnit
		{
			get
			{
				return m_SceneUnit;
			}
		}

		#endregion

		#region Style and transform stacks

		/// <summary>
		/// Makes a container's style the first fallback.
		/// </summary>
		public void PushStyle(NStyle style)
		{
			m_Styles.Add(style);
		}
		/// <summary>
		/// Removes the last pushed style.
		/// </summary>
		public void PopStyle()
		{
			m_Styles.RemoveAt(m_Styles.Count - 1);
		}
		/// <summary>
		/// Applies a transform to everything painted until PopTransform (inner geometries).
		/// </summary>
		public void PushTransform(NTransform transform)
		{
			m_Transforms.Add(transform);
		}
		/// <summary>
		/// Removes the last pushed transform.
		/// </summary>
		public void PopTransform()
		{
			m_Transforms.RemoveAt(m_Transforms.Count - 1);
		}
		/// <summary>
		/// Maps a point through the pushed transforms (innermost first).
		/// </summary>
		public PointF ToScene(PointF point)
		{
			for (int i = m_Transforms.Count - 1; i >= 0; i--)
				point = ((NTransform)m_Transforms[i]).TransformPoint(point);
			return point;
		}
		/// <summary>
		/// The first non-null part found in the style, then in the pushed styles (last first).
		/// </summary>
		public object Resolve(NStyle style, string part)
		{
			object value = Part(style, part);
			for (int i = m_Styles.Count - 1; value == null && i >= 0; i--)
				value = Part((NStyle)m_Styles[i], part);
			return value;
		}

		private static object Part(NStyle style, string part)
		{
			if (style == null)
				return null;
			switch (part)
			{
				case "StrokeStyle": return style.StrokeStyle;
				case "FillStyle": return style.FillStyle;
				case "TextStyle": return style.TextStyle;
				case "StartArrowheadStyle": return style.StartArrowheadStyle;
				case "EndArrowheadStyle": return style.EndArrowheadStyle;
			}
			return null;
		}

		#endregion

		#region Lengths

		/// <summary>
		/// A length in scene units; a length without a unit is in pixels at the resolution.
		/// </summary>
		public float ToSceneLength(NLength length)
		{
			NMeasurementUnit from = length.MeasurementUnit != null ? length.MeasurementUnit : NGraphicsUnit.Pixel;
			return new NMeasurementUnitConverter(m_Resolution, m_Resolution).ConvertX(from, m_SceneUnit, length.Value);
		}
		/// <summary>
		/// A size in points in scene units.
		/// </summary>
		public float PointsToScene(float points)
		{
			return (float)m_SceneUnit.FromInches(points / 72.0, m_Resolution);
		}

		#endregion

		#region Painting

		/// <summary>
		/// Fills (when filled) and strokes a path given in the space of the pushed transforms; open
		/// paths get the arrowheads of the style.
		/// </summary>
		public void PaintPath(GraphicsPath path, bool filled, NStyle style)
		{
			if (path == null || path.PointCount == 0)
				return;
			using (GraphicsPath scenePath = (GraphicsPath)path.Clone())
			{
				for (int i = m_Transforms.Count - 1; i >= 0; i--)
				{
					using (Matrix matrix = ((NTransform)m_Transforms[i]).ToMatrix())
						scenePath.Transform(matrix);
				}
				if (filled)
				{
					NFillStyle fill = Resolve(style, "FillStyle") as NFillStyle;
					if (fill != null)
					{
						if (fill is NImageFillStyle)
						{
							System.Drawing.Drawing2D.GraphicsState state = m_Graphics.Save();
							m_Graphics.SetClip(scenePath, CombineMode.Intersect);
							fill.Paint(m_Graphics, scenePath.GetBounds());
							m_Graphics.Restore(state);
						}
						else
						{
							using (Brush brush = fill.CreateBrush(scenePath.GetBounds()))
								m_Graphics.FillPath(brush, scenePath);
						}
					}
				}
				NStrokeStyle stroke = Resolve(style, "StrokeStyle") as NStrokeStyle;
				if (stroke != null)
				{
					using (Pen pen = stroke.CreatePen(ToSceneLength(stroke.Width)))
						m_Graphics.DrawPath(pen, scenePath);
				}
				if (!filled && scenePath.PointCount > 1)
				{
					PointF[] points = scenePath.PathPoints;
					PaintArrowhead(Resolve(style, "StartArrowheadStyle") as NArrowheadStyle, points[0], NextDistinct(points, 0, 1), stroke);
					PaintArrowhead(Resolve(style, "EndArrowheadStyle") as NArrowheadStyle, points[points.Length - 1], NextDistinct(points, points.Length - 1, -1), stroke);
				}
			}
		}
		/// <summary>
		/// Paints an arrowhead at <paramref name="tip"/> pointing away from <paramref name="from"/>.
		/// Named (custom) arrowheads are drawn as a bar across the line.
		/// </summary>
		public void PaintArrowhead(NArrowheadStyle arrowhead, PointF tip, PointF from, NStrokeStyle lineStroke)
		{
			if (arrowhead == null || (arrowhead.Shape == ArrowheadShape.None && string.IsNullOrEmpty(arrowhead.Name)))
				return;
			float dx = tip.X - from.X, dy = tip.Y - from.Y;
			float length = (float)Math.Sqrt(dx * dx + dy * dy);
			if (length == 0)
				return;
			float ux = dx / length, uy = dy / length;
			// arrowhead sizes are in scene units
			float along = arrowhead.Size.Width;
			float across = arrowhead.Size.Height / 2;
			PointF back = new PointF(tip.X - ux * along, tip.Y - uy * along);
			PointF left = new PointF(back.X - uy * across, back.Y + ux * across);
			PointF right = new PointF(back.X + uy * across, back.Y - ux * across);
			NStrokeStyle stroke = arrowhead.StrokeStyle != null ? arrowhead.StrokeStyle : lineStroke;
			using (GraphicsPath head = new GraphicsPath())
			{
				bool fill = true;
				if (arrowhead.Shape == ArrowheadShape.None)
				{
					// custom arrowhead from the stencil: a bar across the line
					head.AddLine(new PointF(tip.X - uy * across, tip.Y + ux * across), new PointF(tip.X + uy * across, tip.Y - ux * across));
					fill = false;
				}
				else if (arrowhead.Shape == ArrowheadShape.Circle)
				{
					head.AddEllipse(tip.X - across, tip.Y - across, across * 2, across * 2);
				}
				else if (arrowhead.Shape == ArrowheadShape.Square)
				{
					head.AddPolygon(new PointF[] { left, right, new PointF(right.X + ux * along, right.Y + uy * along), new PointF(left.X + ux * along, left.Y + uy * along) });
				}
				else if (arrowhead.Shape == ArrowheadShape.OpenArrow)
				{
					head.AddLines(new PointF[] { left, tip, right });
					fill = false;
				}
				else
				{
					head.AddPolygon(new PointF[] { tip, left, right });
				}
				if (fill && arrowhead.FillStyle != null)
				{
					using (Brush brush = arrowhead.FillStyle.CreateBrush(head.GetBounds()))
						m_Graphics.FillPath(brush, head);
				}
				if (stroke != null)
				{
					using (Pen pen = stroke.CreatePen(ToSceneLength(stroke.Width)))
						m_Graphics.DrawPath(pen, head);
				}
			}
		}
		/// <summary>
		/// Paints a text as the paint info says (origin = centre of the text, size for Fit mode,
		/// orientation in degrees), moved by the text style's offset (in points).
		/// </summary>
		public void PaintText(string text, NTextPaintInfo info, NStyle style)
		{
			if (string.IsNullOrEmpty(text))
				return;
			NTextStyle textStyle = Resolve(style, "TextStyle") as NTextStyle;
			if (textStyle == null)
				textStyle = new NTextStyle();
			NFontStyle fontStyle = textStyle.FontStyle != null ? textStyle.FontStyle : new NFontStyle();
			float emSize = PointsToScene(fontStyle.EmSize.Value);
			if (!(emSize > 0))
				return;
			PointF origin = ToScene(info.Origin);
			origin.X += PointsToScene(textStyle.Offset.X);
			origin.Y += PointsToScene(textStyle.Offset.Y);
			System.Drawing.Drawing2D.GraphicsState state = m_Graphics.Save();
			try
			{
				m_Graphics.TranslateTransform(origin.X, origin.Y);
				if (info.Orientation != 0)
					m_Graphics.RotateTransform(info.Orientation);
				using (Font font = new Font(fontStyle.Name, emSize, fontStyle.Style, GraphicsUnit.World))
				using (Brush brush = textStyle.FillStyle != null ? textStyle.FillStyle.CreateBrush(RectangleF.Empty) : new SolidBrush(Color.Black))
				using (StringFormat format = new StringFormat())
				{
					format.Alignment = StringAlignment.Center;
					format.LineAlignment = StringAlignment.Center;
					if (info.Mode == PaintTextMode.Fit && info.Size.Width > 0 && info.Size.Height > 0)
						m_Graphics.DrawString(text, font, brush, new RectangleF(-info.Size.Width / 2, -info.Size.Height / 2, info.Size.Width, info.Size.Height), format);
					else
						m_Graphics.DrawString(text, font, brush, PointF.Empty, format);
				}
			}
			finally
			{
				m_Graphics.Restore(state);
			}
		}

		private static PointF NextDistinct(PointF[] points, int start, int step)
		{
			for (int i = start + step; i >= 0 && i < points.Length; i += step)
			{
				if (points[i] != points[start])
					return points[i];
			}
			return points[start];
		}

		#endregion

		#region Fields

		private System.Drawing.Graphics m_Graphics;
		private NMeasurementUnit m_SceneUnit;
		private float m_Resolution;
		private ArrayList m_Styles;
		private ArrayList m_Transforms;

		#endregion
	}

	#endregion
}
