/*
 * Holds the per-tree measurements a tree layout uses to place levels: orientation flags, each
 * level's size along the expand axis, and each level's center offset. The calls depend on order.
 * ComputeMaxWidthAndHeight must run before ComputeMaxLevelSizes when EqualToMaxSize is used, and
 * ComputeMaxLevelSizes must run before ComputeLevelCenters, which reads its array.
 */
using System.Drawing;

namespace Nevron.Diagram.Layout
{
	//////////////////////////////////////////////////////////////////////////////
	// NTreeLayoutInfo
	/// <summary>
	/// Helper class for the tree layouts
	/// </summary>
	public class NTreeLayoutInfo
	{
		#region Constructors

		public NTreeLayoutInfo(NTreeLayout layout, NTreeItemCluster root)
		{
			this.Layout = layout;
			this.Root = root;

			// Top-to-bottom and bottom-to-top expansion count as vertical. Inverted then marks the
			// direction that runs against the axis, BottomToTop or RightToLeft.
			this.Vertical = layout.m_Expand == TreeLayoutExpand.TopToBottom || layout.m_Expand == TreeLayoutExpand.BottomToTop;

			if (this.Vertical)
				this.Inverted = layout.m_Expand == TreeLayoutExpand.BottomToTop;
			else
				this.Inverted = layout.m_Expand == TreeLayoutExpand.RightToLeft;
		}

		#endregion

		#region Public Methods

		public void ComputeMaxLevelSizes()
		{
			int levelCount = this.Root.Depth;
			this.MaxLevelSizes = new float[levelCount];

			switch (this.Layout.m_ExpandResize)
			{
				// Unrecognized modes leave every entry of the Root.Depth-long array at 0.
				default:
					break;

				case TreeLayoutExpandResize.DoNotResize:
				case TreeLayoutExpandResize.EqualToMaxLevelSize:
					{
						for (int i = 0; i < levelCount; ++i)
						{
							NTreeItemClusterCollection tmp = new NTreeItemClusterCollection();
							this.Root.ItemsAtLevel(i, tmp);
							// A level's size is its tallest item in a vertical tree and its widest
							// item in a horizontal one.
							this.MaxLevelSizes[i] = this.Vertical ? tmp.MaxHeight : tmp.MaxWidth;
						}	
					}
					break;

				case TreeLayoutExpandResize.EqualToMaxSize:
					{
						for (int i = 0; i < levelCount; ++i)
						{
							// Every level gets the overall maximum, which is still 0 unless
							// ComputeMaxWidthAndHeight has already run.
							this.MaxLevelSizes[i] = this.Vertical ? this.MaxHeight : this.MaxWidth;
						}
					}
					break;
			}
		}

		public void ComputeLevelCenters()
		{
			int levelCount = this.MaxLevelSizes.Length;
			this.LevelCenters = new float[this.MaxLevelSizes.Length];
			float offset = 0;
			// Index 0 is written unconditionally, so at least one level is required.
			this.LevelCenters[0] = offset;

			for (int i = 1; i < levelCount; ++i)
			{
				// Adjacent centers lie half of each level's size plus the spacing apart. Sizes 40
				// and 20 with spacing 10 put level 1 at 40, or at -40 for BottomToTop or
				// RightToLeft.
				float dOffset = (this.MaxLevelSizes[i-1] + this.MaxLevelSizes[i])/2 + this.Layout.m_ExpandSpacing;

				if (this.Vertical)
				{
					if (this.Layout.m_Expand == TreeLayoutExpand.BottomToTop)
						dOffset = -dOffset;
				}
				else
				{
					if (this.Layout.m_Expand == TreeLayoutExpand.RightToLeft)
						dOffset = -dOffset;
				}

				offset = this.LevelCenters[i-1] + dOffset;

				this.LevelCenters[i] = offset;
			}
		}

		public void ComputeMaxWidthAndHeight()
		{
			SizeF s = SizeF.Empty;
			// Starts from a zero size and lets the root's MaxSize fill in the largest width and
			// height.
			this.Root.MaxSize(ref s);

			this.MaxWidth = s.Width;
			this.MaxHeight = s.Height;
		}

		#endregion

		#region Public Fields

		/// <summary>
		/// Whether the layout is vertical
		/// </summary>
		public bool Vertical;

		/// <summary>
		/// Whether the layout is inverted
		/// </summary>
		public bool Inverted;

		/// <summary>
		/// Maximum size for all tree levels
		/// </summary>
		public float[] MaxLevelSizes;

		/// <summary>
		/// Center position of each level
		/// </summary>
		public float[] LevelCenters;

		/// <summary>
		/// Maximum width
		/// </summary>
		public float MaxWidth;

		/// <summary>
		/// Maximum height
		/// </summary>
		public float MaxHeight;

		/// <summary>
		/// Layout object
		/// </summary>
		public NTreeLayout Layout;

		/// <summary>
		/// Root node(s)
		/// </summary>
		public NTreeItemCluster Root;

		#endregion
	}
}
