using System;
using System.Collections.Generic;
using System.Drawing;
using Nevron.Dom;
using Nevron.Diagram;

namespace Nevron.Diagram.Layout
{
	//////////////////////////////////////////////////////////////////////////////
	// NTreeItemCluster
	/// <summary>
	/// A tree vertex with the subtree below it. Moves, updates and animation act on the whole
	/// subtree; Bounds is the vertex's own rectangle.
	/// </summary>
	public class NTreeItemCluster : NNodeCluster
	{
		#region Constructors

		/// <summary>
		/// Builds the subtree below the vertex from its successors, each child one level below its
		/// parent.
		/// </summary>
		/// <param name="vertex">The vertex of this item</param>
		/// <param name="parent">The parent item, or null for a root</param>
		public NTreeItemCluster(INGraphVertex vertex, NTreeItemCluster parent) : base(vertex)
		{
			m_Level = parent == null ? 0 : parent.m_Level + 1;
			m_Children = new NTreeItemClusterCollection();

			NNodeList successors = vertex.SuccessorVertices;
			for (int i = 0; i < successors.Count; i++)
				m_Children.Add(new NTreeItemCluster(successors[i] as INGraphVertex, this));
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Union of the bounds of the subtree
		/// </summary>
		public override RectangleF ContentBounds
		{
			get
			{
				RectangleF bounds = Bounds;
				for (int i = 0; i < m_Children.Count; i++)
					bounds = RectangleF.Union(bounds, m_Children[i].ContentBounds);
				return bounds;
			}
		}

		/// <summary>
		/// Number of levels of the subtree (a leaf has 1)
		/// </summary>
		public int Depth
		{
			get
			{
				int depth = 0;
				for (int i = 0; i < m_Children.Count; i++)
					depth = Math.Max(depth, m_Children[i].Depth);
				return depth + 1;
			}
		}

		#endregion

		#region Public Overrides

		public override void Update(bool store)
		{
			base.Update(store);
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].Update(store);
		}

		public override void Translate(float x, float y)
		{
			base.Translate(x, y);
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].Translate(x, y);
		}

		public override void StartAnimation()
		{
			base.StartAnimation();
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].StartAnimation();
		}

		public override void Animate(float percent)
		{
			base.Animate(percent);
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].Animate(percent);
		}

		public override void EndAnimation()
		{
			base.EndAnimation();
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].EndAnimation();
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Adds the items that are the specified number of levels below this one (0 is this item)
		/// </summary>
		public void ItemsAtLevel(int level, NTreeItemClusterCollection into)
		{
			if (level == 0)
			{
				into.Add(this);
				return;
			}

			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].ItemsAtLevel(level - 1, into);
		}

		/// <summary>
		/// Raises the width and the height of size separately to the largest in the subtree
		/// </summary>
		public void MaxSize(ref SizeF size)
		{
			size.Width = Math.Max(size.Width, Bounds.Width);
			size.Height = Math.Max(size.Height, Bounds.Height);
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].MaxSize(ref size);
		}

		/// <summary>
		/// Resizes the subtree along the expand axis as the layout's ExpandResize specifies
		/// </summary>
		public void ExpandResize(NTreeLayout layout, NTreeLayoutInfo info)
		{
			float size;
			switch (layout.ExpandResize)
			{
				case TreeLayoutExpandResize.EqualToMaxSize:
					size = info.Vertical ? info.MaxHeight : info.MaxWidth;
					break;
				case TreeLayoutExpandResize.EqualToMaxLevelSize:
					size = info.MaxLevelSizes[m_Level];
					break;
				default:
					return;
			}

			if (info.Vertical)
				Bounds.Height = size;
			else
				Bounds.Width = size;

			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].ExpandResize(layout, info);
		}

		/// <summary>
		/// Places the subtree along the expand axis: each item in the band of its level, aligned
		/// by LevelAlignment. Near is the side facing the root.
		/// </summary>
		public void ExpandAlign(NTreeLayout layout, NTreeLayoutInfo info)
		{
			// distances measured away from the root
			float sign = info.Inverted ? -1 : 1;
			float center = sign * info.LevelCenters[m_Level];
			float band = info.MaxLevelSizes[m_Level];
			float size = info.Vertical ? Bounds.Height : Bounds.Width;

			float near;
			switch (layout.LevelAlignment)
			{
				case TreeLayoutAlign.Near:
					near = center - band / 2;
					break;
				case TreeLayoutAlign.Far:
					near = center + band / 2 - size;
					break;
				default:
					near = center - size / 2;
					break;
			}

			float start = info.Inverted ? -(near + size) : near;
			if (info.Vertical)
				Bounds.Y = start;
			else
				Bounds.X = start;

			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].ExpandAlign(layout, info);
		}

		/// <summary>
		/// Places the subtrees side by side along the span axis, SpanSpacing apart: by their level
		/// contours when CompressSpan is set, else as whole blocks. A parent's ParentAlignOrigin
		/// point meets the ChildrenAlignOrigin point of its children; SpanResize is applied first
		/// (EqualToChildrenSize: a parent spans its children).
		/// </summary>
		public void SpanLayout(NTreeLayout layout, NTreeLayoutInfo info)
		{
			if (layout.SpanResize == TreeLayoutSpanResize.EqualToMaxSize || layout.SpanResize == TreeLayoutSpanResize.EqualToMaxLevelSize)
			{
				for (int level = 0; level < info.MaxLevelSizes.Length; level++)
				{
					NTreeItemClusterCollection items = new NTreeItemClusterCollection();
					this.ItemsAtLevel(level, items);

					float size;
					if (layout.SpanResize == TreeLayoutSpanResize.EqualToMaxSize)
						size = info.Vertical ? info.MaxWidth : info.MaxHeight;
					else
						size = info.Vertical ? items.MaxWidth : items.MaxHeight;

					for (int i = 0; i < items.Count; i++)
						items[i].SetSpanSize(info.Vertical, size);
				}
			}

			this.ComputeSpan(layout, info.Vertical, new List<float>(), new List<float>());
			this.PlaceSpan(info.Vertical, 0);
		}

		/// <summary>
		/// Updates the edges between each parent and child of the subtree
		/// </summary>
		public void UpdateEdges(NTreeLayout layout)
		{
			for (int i = 0; i < m_Children.Count; i++)
			{
				NNodeList edges = NGenericGraph.GetEdgesBetweenVertices(Node as INGraphVertex, m_Children[i].Node as INGraphVertex);
				for (int j = 0; j < edges.Count; j++)
					UpdateEdge(edges[j], layout.EdgeModifyMode);

				m_Children[i].UpdateEdges(layout);
			}
		}

		#endregion

		#region Implementation

		/// <summary>
		/// Adds the nodes of the subtree to the list
		/// </summary>
		internal void CollectNodes(NNodeList into)
		{
			into.Add(Node);
			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].CollectNodes(into);
		}

		private float SpanSize(bool vertical)
		{
			return vertical ? Bounds.Width : Bounds.Height;
		}

		private void SetSpanSize(bool vertical, float size)
		{
			if (vertical)
				Bounds.Width = size;
			else
				Bounds.Height = size;
		}

		/// <summary>
		/// Lays out the subtree in its own frame: m_SpanPos is this item's start, each child's
		/// m_SpanOffset the start of its frame. Fills lo/hi with the subtree's extent per level.
		/// </summary>
		private void ComputeSpan(NTreeLayout layout, bool vertical, List<float> lo, List<float> hi)
		{
			float childrenStart = 0, childrenEnd = 0;
			for (int i = 0; i < m_Children.Count; i++)
			{
				NTreeItemCluster child = m_Children[i];
				List<float> childLo = new List<float>(), childHi = new List<float>();
				child.ComputeSpan(layout, vertical, childLo, childHi);

				// shift the child's frame clear of its left siblings on every common level
				float shift = 0;
				if (i > 0)
				{
					shift = float.MinValue;
					for (int l = 0; l < Math.Min(lo.Count, childLo.Count); l++)
						shift = Math.Max(shift, hi[l] + layout.SpanSpacing - childLo[l]);
				}
				child.m_SpanOffset = shift;

				for (int l = 0; l < childLo.Count; l++)
				{
					if (l < lo.Count)
					{
						lo[l] = Math.Min(lo[l], childLo[l] + shift);
						hi[l] = Math.Max(hi[l], childHi[l] + shift);
					}
					else
					{
						lo.Add(childLo[l] + shift);
						hi.Add(childHi[l] + shift);
					}
				}

				float start = shift + child.m_SpanPos;
				float end = start + child.SpanSize(vertical);
				childrenStart = i == 0 ? start : Math.Min(childrenStart, start);
				childrenEnd = i == 0 ? end : Math.Max(childrenEnd, end);
			}

			// align this item to its children
			m_SpanPos = 0;
			if (m_Children.Count > 0)
			{
				if (layout.SpanResize == TreeLayoutSpanResize.EqualToChildrenSize)
					SetSpanSize(vertical, childrenEnd - childrenStart);

				float size = SpanSize(vertical);
				m_SpanPos = AlignPoint(layout.ChildrenAlignOrigin, childrenStart, childrenEnd - childrenStart) - AlignPoint(layout.ParentAlignOrigin, 0, size);
			}

			// this item is level 0 of the subtree's contour
			lo.Insert(0, m_SpanPos);
			hi.Insert(0, m_SpanPos + SpanSize(vertical));

			// uncompressed subtrees are whole blocks
			if (!layout.CompressSpan)
			{
				float min = lo[0], max = hi[0];
				for (int l = 1; l < lo.Count; l++)
				{
					min = Math.Min(min, lo[l]);
					max = Math.Max(max, hi[l]);
				}
				for (int l = 0; l < lo.Count; l++)
				{
					lo[l] = min;
					hi[l] = max;
				}
			}
		}

		/// <summary>
		/// Moves the subtree along the span axis to the frame computed by ComputeSpan
		/// </summary>
		private void PlaceSpan(bool vertical, float frame)
		{
			if (vertical)
				Bounds.X = frame + m_SpanPos;
			else
				Bounds.Y = frame + m_SpanPos;

			for (int i = 0; i < m_Children.Count; i++)
				m_Children[i].PlaceSpan(vertical, frame + m_Children[i].m_SpanOffset);
		}

		private static float AlignPoint(TreeLayoutAlign align, float start, float size)
		{
			switch (align)
			{
				case TreeLayoutAlign.Near:
					return start;
				case TreeLayoutAlign.Far:
					return start + size;
				default:
					return start + size / 2;
			}
		}

		#endregion

		#region Fields

		internal NTreeItemClusterCollection m_Children;
		internal int m_Level;
		private float m_SpanPos;
		private float m_SpanOffset;

		#endregion
	}
}
