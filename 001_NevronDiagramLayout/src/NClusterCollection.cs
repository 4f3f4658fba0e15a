/*
 * Keeps a typed list of clusters and applies one operation to all of them, such as update,
 * translate, animate or a bounds query. The CollectionBase hooks reject any item that is not an
 * NCluster, null included, so the indexer's cast can rely on the type. The bulk methods forward to
 * each cluster in index order. GetMaxClusterSize reads ClusterBounds, which
 * InitializeClusterBounds seeds from ContentBounds.
 */
namespace Nevron.Diagram.Layout
{
	using System;
	using System.Collections;
	using System.Drawing;
	
	//////////////////////////////////////////////////////////////////////////////
	// NClusterCollection
	public class NClusterCollection : CollectionBase
	{
		#region Constructors
		
		public NClusterCollection()
		{
		}

		#endregion

		#region Public Methods

		public NCluster this[int index]
		{
			get
			{
				return (NCluster)List[index];
			}
			set
			{
				List[index] = value;
			}
		}

		public int Add(NCluster cluster)
		{
			return List.Add(cluster);
		}

		public int IndexOf(NCluster cluster)
		{
			return List.IndexOf(cluster);
		}

		public void Insert(int index, NCluster cluster)
		{
			List.Insert(index, cluster);
		}

		public void Remove(NCluster cluster)
		{
			List.Remove(cluster);
		}

		public bool Contains(NCluster cluster)
		{
			return List.Contains(cluster);
		}

		protected override void OnInsert(int index, Object obj)
		{
			// CollectionBase calls this before inserting. IsInstanceOfType returns false for null,
			// so a null item also raises ArgumentException and the list is left unchanged.
			if (!(typeof(NCluster).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NCluster.", "obj");
		}

		protected override void OnRemove(int index, Object obj)
		{
			if (!(typeof(NCluster).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NCluster.", "obj");
		}

		protected override void OnSet(int index, Object oldobj, Object newobj)
		{
			if (!(typeof(NCluster).IsInstanceOfType(newobj)))
				throw new ArgumentException("newobj must be of type NCluster.", "newobj");
		}

		protected override void OnValidate(Object obj)
		{
			if (!(typeof(NCluster).IsInstanceOfType(obj)))
				throw new ArgumentException("obj must be of type NCluster.", "obj");
		}

		public RectangleF ContentBounds
		{
			get
			{
				// Seeding from the first cluster rather than from RectangleF.Empty keeps the
				// origin out of the union, and an empty collection returns RectangleF.Empty. For
				// example, (10,10,5,5) and (30,0,10,10) give (10,0,30,15).
				RectangleF bounds = RectangleF.Empty;

				int count = this.Count;
				for (int i = 0; i < count; ++i)
				{
					if (i == 0)
						bounds = this[0].ContentBounds;
					else
						bounds = RectangleF.Union(bounds, this[i].ContentBounds);
				}

				return bounds;
			}
		}

		/// <summary>
		/// Passes the flag unchanged to every cluster. NLayout calls this with false right after
		/// building the clusters and with true at the end of UpdateNodes.
		/// </summary>
		public void Update(bool store)
		{
			int count = this.Count;
			for (int i = 0; i < count; ++i)
			{
				this[i].Update(store);
			}
		}

		public void Translate(float x, float y)
		{
			int count = this.Count;
			for (int i = 0; i < count; ++i)
			{
				this[i].Translate(x, y);
			}
		}

		public void Animate(float percent)
		{
			int count = this.Count;
			for (int i = 0; i < count; ++i)
			{
				this[i].Animate(percent);
			}
		}

		public void StartAnimation()
		{
			int count = this.Count;
			for (int i = 0; i < count; ++i)
			{
				this[i].StartAnimation();
			}
		}

		public void EndAnimation()
		{
			int count = this.Count;
			for (int i = 0; i < count; ++i)
			{
				this[i].EndAnimation();
			}
		}

		public void InitializeClusterBounds()
		{
			for (int i = 0; i < this.Count; i++)
			{
				this[i].ClusterBounds = this[i].ContentBounds;
			}
		}
		
		/// <summary>
		/// Width and height maxima are taken separately, so they can come from different clusters:
		/// sizes 40x10 and 20x30 give 40x30. An empty collection yields SizeF.Empty.
		/// </summary>
		public SizeF GetMaxClusterSize()
		{
			SizeF size = SizeF.Empty;
			int count = this.Count;
			
			for (int i = 0; i < count; ++i)
			{
				SizeF newSize = this[i].ClusterBounds.Size;
				if (size.Width < newSize.Width)
					size.Width = newSize.Width;
				if (size.Height < newSize.Height)
					size.Height = newSize.Height;
			}
				
			return size;
		}

		#endregion
	}
}
