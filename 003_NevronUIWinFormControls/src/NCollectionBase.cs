using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Base of the collections of the controls: suspendable, and disposing its items.
	/// </summary>
	[Serializable]
	public abstract class NCollectionBase : CollectionBase, IDisposable
	{
		#region Public Methods
		/// <summary>
		/// Suspends the updates the collection makes on change; calls nest.
		/// </summary>
		public void Suspend()
		{
			m_Reserve++;
		}
		/// <summary>
		/// Ends one Suspend. Subclasses bring their owner up to date when the last one ends and
		/// update is true.
		/// </summary>
		public virtual void Resume(bool update)
		{
			m_Reserve = Math.Max(0, m_Reserve - 1);
		}
		/// <summary>
		/// Disposes every item and empties the collection.
		/// </summary>
		public virtual void DisposeChildren()
		{
			object[] items = new object[InnerList.Count];
			InnerList.CopyTo(items);
			for (int i = items.Length - 1; i >= 0; i--)
			{
				IDisposable item = items[i] as IDisposable;
				if (item != null)
					item.Dispose();
			}
			Clear();
		}
		/// <summary>
		/// Disposes the collection.
		/// </summary>
		public void Dispose()
		{
			PerformDispose();
		}
		#endregion

		#region Protected Virtuals
		/// <summary>
		/// Releases what the collection holds.
		/// </summary>
		protected virtual void PerformDispose()
		{
		}
		#endregion

		#region Fields
		/// <summary>
		/// Nesting count of Suspend.
		/// </summary>
		[NonSerialized]
		protected internal int m_Reserve;
		#endregion
	}
}
