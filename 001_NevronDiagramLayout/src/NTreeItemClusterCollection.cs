/*
 * Typed list of NTreeItemCluster items whose CollectionBase hooks reject any other object, null
 * included, and which reports the largest item width and height. NTreeLayoutInfo fills one of
 * these for each tree level and uses MaxHeight or MaxWidth as that level's size.
 */
using System;
using System.Collections;

namespace Nevron.Diagram.Layout
{
	//////////////////////////////////////////////////////////////////////////////
	// NTreeItemClusterCollection
	public class NTreeItemClusterCollection : CollectionBase
	{
		#region Constructors

		public NTreeItemClusterCollection()
		{
		}

		#endregion

		#region Public Methods

		public NTreeItemCluster this[int index]
		{
			get
			{
				return (NTreeItemCluster)List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		public int Add(NTreeItemCluster cluster)
		{
			return List.Add(cluster);
		}

		public int IndexOf(NTreeItemCluster cluster)
		{
			return List.IndexOf(cluster);
		}

		public void Insert(int index, NTreeItemCluster cluster)
		{
			List.Insert(index, cluster);
		}

		public void Remove(NTreeItemCluster cluster)
		{
			List.Remove(cluster);
		}

		public bool Contains(NTreeItemCluster cluster)
		{
			return List.Contains(cluster);
		}

		protected override void OnInsert(int index, Object obj)
		{
			// CollectionBase calls this before inserting. The type test also fails for null, which
			// then raises ArgumentException.
			if (!(typeof(NTreeItemCluster).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NTreeItemCluster.", "obj");
		}

		protected override void OnRemove(int index, Object obj)
		{
			if (!(typeof(NTreeItemCluster).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NTreeItemCluster.", "obj");
		}

		protected override void OnSet(int index, Object oldobj, Object newobj)
		{
			if (!(typeof(NTreeItemCluster).IsInstanceOfType(newobj)))
				throw new ArgumentException("newobj must be of type NTreeItemCluster.", "newobj");
		}

		protected override void OnValidate(Object obj)
		{
			if (!(typeof(NTreeItemCluster).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NTreeItemCluster.", "obj");
		}

		public float MaxWidth
		{
			get
			{
				// Starting at zero makes an empty collection report 0, and a negative width never
				// wins. Widths 12, 30 and 18 give 30.
				float maxWidth = 0;

				int count = this.Count;
				for (int i = 0; i < count; ++i)
				{
					float width = this[i].Bounds.Width;

					if (width > maxWidth)
						maxWidth = width;
				}

				return maxWidth;
			}
		}

		public float MaxHeight
		{
			get
			{
				// Computed independently of MaxWidth, so the tallest item and the widest item can
				// be different clusters.
				float maxHeight = 0;

				int count = this.Count;
				for (int i = 0; i < count; ++i)
				{
					float height = this[i].Bounds.Height;

					if (height > maxHeight)
						maxHeight = height;
				}

				return maxHeight;
			}
		}

		#endregion
	}
}
