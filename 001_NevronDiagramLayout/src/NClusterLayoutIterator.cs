using System;
using System.Drawing;

namespace Nevron.Diagram.Layout
{
	#region NClusterLayoutIterator
	public partial class NClusterLayoutIterator
	{
		#region Public Methods
		/// <summary>
		/// Returns the next cell of a horizontally expanding layout. Cells run left to right from
		/// the origin with HorizontalSpacing between them; a new row starts below the tallest cell
		/// of the current row plus VerticalSpacing when the cell would pass MaxExpand (Expand mode)
		/// or the row already holds MaxIndex cells (Dimension mode). The first cell of a row is
		/// always placed.
		/// </summary>
		/// <param name="cellSize">Size of the cell to place</param>
		/// <returns>The cell bounds</returns>
		public virtual RectangleF StepHorizontal(SizeF cellSize)
		{
			if (PrevIndex == -1)
			{
				CurAlign = ClusterLayout.Origin.Y;
				MaxLineSize = 0;
			}
			else if (IsLineFull(NextLocation.X + cellSize.Width))
			{
				CurAlign += MaxLineSize + ClusterLayout.VerticalSpacing;
				NextLocation.X = ClusterLayout.Origin.X;
				MaxLineSize = 0;
				PrevIndex = -1;
			}

			RectangleF cell = new RectangleF(NextLocation.X, CurAlign, cellSize.Width, cellSize.Height);
			NextLocation = new PointF(cell.Right + ClusterLayout.HorizontalSpacing, CurAlign);
			MaxLineSize = Math.Max(MaxLineSize, cellSize.Height);
			PrevIndex++;
			return cell;
		}
		/// <summary>
		/// Returns the next cell of a vertically expanding layout: the mirror of StepHorizontal,
		/// with columns filled top to bottom and placed left to right.
		/// </summary>
		/// <param name="cellSize">Size of the cell to place</param>
		/// <returns>The cell bounds</returns>
		public virtual RectangleF StepVertical(SizeF cellSize)
		{
			if (PrevIndex == -1)
			{
				CurAlign = ClusterLayout.Origin.X;
				MaxLineSize = 0;
			}
			else if (IsLineFull(NextLocation.Y + cellSize.Height))
			{
				CurAlign += MaxLineSize + ClusterLayout.HorizontalSpacing;
				NextLocation.Y = ClusterLayout.Origin.Y;
				MaxLineSize = 0;
				PrevIndex = -1;
			}

			RectangleF cell = new RectangleF(CurAlign, NextLocation.Y, cellSize.Width, cellSize.Height);
			NextLocation = new PointF(CurAlign, cell.Bottom + ClusterLayout.VerticalSpacing);
			MaxLineSize = Math.Max(MaxLineSize, cellSize.Width);
			PrevIndex++;
			return cell;
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Whether the current row (column) can take no further cell ending at farEdge. A small
		/// tolerance keeps a row that fits exactly whole despite float rounding.
		/// </summary>
		private bool IsLineFull(float farEdge)
		{
			if (ClusterLayout.ConstrainMode == ClusterLayoutConstrainMode.Dimension)
				return PrevIndex + 1 >= MaxIndex;

			return farEdge > MaxExpand + Math.Max(Math.Abs(MaxExpand), 1f) * 1e-5f;
		}
		#endregion

		#region Public Data
		/// <summary>
		/// The tallest cell of the current row (the widest of the current column)
		/// </summary>
		public float MaxLineSize;
		#endregion
	}
	#endregion
}
