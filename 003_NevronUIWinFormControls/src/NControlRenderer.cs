using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base of the renderers of controls: draws for one parent control with its own pen, brush,
	/// blend and symbol font.
	/// </summary>
	public partial class NControlRenderer : NUIRenderer
	{
		#region Constructors
		/// <summary>
		/// Creates a renderer with no parent yet.
		/// </summary>
		public NControlRenderer()
		{
			m_Pen = new Pen(Color.Black);
			m_Brush = new SolidBrush(Color.Black);
			m_Blend = new Blend();
			m_Blend.Positions = new float[] { 0f, 0.5f, 1f };
			m_Blend.Factors = new float[] { 0f, 0.3f, 1f };
			m_DefFont = new Font("Marlett", 8.25f);
		}
		/// <summary>
		/// Creates a renderer for the control.
		/// </summary>
		public NControlRenderer(Control parent) : this()
		{
			m_Parent = parent;
		}
		#endregion

		#region Protected Virtuals
		/// <summary>
		/// Paints the background of the parent control in the control colour of the palette.
		/// </summary>
		protected internal virtual void DrawParentBackground(Graphics g)
		{
			g.Clear(m_Palette.m_ColorTable.m_Control.Color);
		}
		/// <summary>
		/// Paints the border of the parent control; the base draws none.
		/// </summary>
		protected internal virtual void DrawParentBorder(Graphics g)
		{
		}
		#endregion

		#region Drawing
		/// <summary>
		/// Draws an arrow with the colour of the renderer's brush.
		/// </summary>
		public void DrawArrow(Graphics g, Rectangle rect, Direction direction)
		{
			NUIRenderer.DrawArrow(g, rect, direction, m_Brush.Color, true);
		}
		/// <summary>
		/// Draws the mark that shows where a dragged command will be inserted.
		/// </summary>
		public void DrawDragMark(Graphics g, Rectangle rect)
		{
			if (rect.IsEmpty)
				return;

			m_Brush.Color = m_Palette.m_ColorTable.m_ControlText.Color;
			if (rect.Width <= rect.Height)
			{
				int x = rect.Left + rect.Width / 2;
				g.FillRectangle(m_Brush, x - 1, rect.Top, 2, rect.Height);
				g.FillRectangle(m_Brush, x - 3, rect.Top, 6, 2);
				g.FillRectangle(m_Brush, x - 3, rect.Bottom - 2, 6, 2);
			}
			else
			{
				int y = rect.Top + rect.Height / 2;
				g.FillRectangle(m_Brush, rect.Left, y - 1, rect.Width, 2);
				g.FillRectangle(m_Brush, rect.Left, y - 3, 2, 6);
				g.FillRectangle(m_Brush, rect.Right - 2, y - 3, 2, 6);
			}
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the format of the text the renderer draws.
		/// </summary>
		public StringFormat StringFormat
		{
			get { return m_TextFormat; }
		}
		internal StringFormat m_StringFormat
		{
			get { return m_TextFormat; }
		}
		internal StringFormat m_Format
		{
			get { return m_TextFormat; }
		}
		internal StringFormat m_SFText
		{
			get { return m_TextFormat; }
		}
		#endregion

		#region Dispose
		/// <summary>
		/// Releases the pen, brush and font.
		/// </summary>
		protected override void PerformDispose()
		{
			m_Pen.Dispose();
			m_Brush.Dispose();
			m_DefFont.Dispose();
			base.PerformDispose();
		}
		#endregion

		#region Fields
		/// <summary>
		/// The control drawn.
		/// </summary>
		[NonSerialized]
		protected internal Control m_Parent;
		/// <summary>
		/// Pen of the renderer.
		/// </summary>
		protected internal Pen m_Pen;
		/// <summary>
		/// Brush of the renderer.
		/// </summary>
		protected internal SolidBrush m_Brush;
		/// <summary>
		/// Blend of the background gradients.
		/// </summary>
		protected internal Blend m_Blend;
		/// <summary>
		/// Symbol font in which "6" is a down arrow and "r" a close cross.
		/// </summary>
		protected internal Font m_DefFont;
		#endregion
	}
}
