// Stand-in for outside code: the affine transform of the outside Nevron.Diagram namespace,
// written from what the project's code calls. It keeps six numbers, so it can be serialized.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Nevron.Diagram
{
	#region NTransform

	/// <summary>
	/// An affine transform: x' = x*M11 + y*M21 + Dx, y' = x*M12 + y*M22 + Dy.
	/// </summary>
	[Serializable]
	public partial class NTransform : ICloneable
	{
		#region Constructors

		/// <summary>
		/// The identity transform.
		/// </summary>
		public NTransform()
		{
			Reset();
		}
		/// <summary>
		/// A transform of the given elements.
		/// </summary>
		public NTransform(float m11, float m12, float m21, float m22, float dx, float dy)
		{
			m_M11 = m11;
			m_M12 = m12;
			m_M21 = m21;
			m_M22 = m22;
			m_Dx = dx;
			m_Dy = dy;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the total rotation in radians.
		/// </summary>
		public float Rotation
		{
			get
			{
				return (float)Math.Atan2(m_M12, m_M11);
			}
		}
		/// <summary>
		/// Gets whether the transform rotates or skews (beyond rounding).
		/// </summary>
		public bool IsRotated
		{
			get
			{
				return Math.Abs(m_M12) > 1e-5 || Math.Abs(m_M21) > 1e-5 || m_M11 < 0 || m_M22 < 0;
			}
		}
		/// <summary>
		/// Gets the elements M11, M12, M21, M22, Dx, Dy.
		/// </summary>
		public float[] Elements
		{
			get
			{
				return new float[] { m_M11, m_M12, m_M21, m_M22, m_Dx, m_Dy };
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Makes this the identity.
		/// </summary>
		public void Reset()
		{
			m_M11 = 1;
			m_M12 = 0;
			m_M21 = 0;
			m_M22 = 1;
			m_Dx = 0;
			m_Dy = 0;
		}
		/// <summary>
		/// Adds a rotation (degrees, clockwise on screen) about a pivot, after the current transform.
		/// </summary>
		public void Rotate(float degrees, PointF pivot)
		{
			double angle = degrees * Math.PI / 180.0;
			float cos = (float)Math.Cos(angle);
			float sin = (float)Math.Sin(angle);
			NTransform rotation = new NTransform(cos, sin, -sin, cos,
				pivot.X - pivot.X * cos + pivot.Y * sin,
				pivot.Y - pivot.X * sin - pivot.Y * cos);
			Append(rotation);
		}
		/// <summary>
		/// Adds a translation after the current transform.
		/// </summary>
		public void Translate(float dx, float dy)
		{
			m_Dx += dx;
			m_Dy += dy;
		}
		/// <summary>
		/// Applies <paramref name="next"/> after this transform.
		/// </summary>
		public void Append(NTransform next)
		{
			float m11 = m_M11 * next.m_M11 + m_M12 * next.m_M21;
			float m12 = m_M11 * next.m_M12 + m_M12 * next.m_M22;
			float m21 = m_M21 * next.m_M11 + m_M22 * next.m_M21;
			float m22 = m_M21 * next.m_M12 + m_M22 * next.m_M22;
			float dx = m_Dx * next.m_M11 + m_Dy * next.m_M21 + next.m_Dx;
			float dy = m_Dx * next.m_M12 + m_Dy * next.m_M22 + next.m_Dy;
			m_M11 = m11;
			m_M12 = m12;
			m_M21 = m21;
			m_M22 = m22;
			m_Dx = dx;
			m_Dy = dy;
		}
		/// <summary>
		/// Copies the elements of another transform.
		/// </summary>
		public void CopyFrom(NTransform source)
		{
			m_M11 = source.m_M11;
			m_M12 = source.m_M12;
			m_M21 = source.m_M21;
			m_M22 = source.m_M22;
			m_Dx = source.m_Dx;
			m_Dy = source.m_Dy;
		}
		/// <summary>
		/// The inverse transform (the identity when this one cannot be inverted).
		/// </summary>
		public NTransform GetInverse()
		{
			float det = m_M11 * m_M22 - m_M12 * m_M21;
			if (Math.Abs(det) < 1e-12)
				return new NTransform();
			return new NTransform(m_M22 / det, -m_M12 / det, -m_M21 / det, m_M11 / det,
				(m_M21 * m_Dy - m_M22 * m_Dx) / det, (m_M12 * m_Dx - m_M11 * m_Dy) / det);
		}
		/// <summary>
		/// Transforms a point.
		/// </summary>
		public PointF TransformPoint(PointF point)
		{
			return new PointF(point.X * m_M11 + point.Y * m_M21 + m_Dx, point.X * m_M12 + point.Y * m_M22 + m_Dy);
		}
		/// <summary>
		/// Transforms points into a new array.
		/// </summary>
		public PointF[] TransformPoints(PointF[] points)
		{
			PointF[] result = new PointF[points.Length];
			for (int i = 0; i < points.Length; i++)
				result[i] = TransformPoint(points[i]);
			return result;
		}
		/// <summary>
		/// The GDI+ matrix of this transform.
		/// </summary>
		public Matrix ToMatrix()
		{
			return new Matrix(m_M11, m_M12, m_M21, m_M22, m_Dx, m_Dy);
		}
		/// <summary>
		/// A copy.
		/// </summary>
		public object Clone()
		{
			return new NTransform(m_M11, m_M12, m_M21, m_M22, m_Dx, m_Dy);
		}

		#endregion

		#region Fields

		private float m_M11;
		private float m_M12;
		private float m_M21;
		private float m_M22;
		private float m_Dx;
		private float m_Dy;

		#endregion
	}

	#endregion
}
