using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The contexts of a command manager or the sub contexts of a context. An inserted context
	/// takes the collection as its parent collection; AfterInsert and AfterRemove are raised with
	/// the context as sender.
	/// </summary>
	public class NCommandContextCollection : CollectionBase, IDisposable
	{
		#region Constructors
		/// <summary>
		/// Creates the sub contexts of the owner; a null owner makes the top collection of a
		/// command manager.
		/// </summary>
		public NCommandContextCollection(NCommandContext owner)
		{
			m_Owner = owner;
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised after a context is inserted; the sender is the context.
		/// </summary>
		public event EventHandler AfterInsert;
		/// <summary>
		/// Raised after a context is removed; the sender is the context.
		/// </summary>
		public event EventHandler AfterRemove;
		#endregion

		#region Public Methods
		/// <summary>
		/// Adds the context; returns its index.
		/// </summary>
		public int Add(NCommandContext context)
		{
			return List.Add(context);
		}
		/// <summary>
		/// Removes the context.
		/// </summary>
		public void Remove(NCommandContext context)
		{
			if (List.Contains(context))
				List.Remove(context);
		}
		/// <summary>
		/// Returns whether the context is in the collection.
		/// </summary>
		public bool Contains(NCommandContext context)
		{
			return List.Contains(context);
		}
		/// <summary>
		/// Disposes every context and empties the collection.
		/// </summary>
		public void Dispose()
		{
			NCommandContext[] contexts = new NCommandContext[InnerList.Count];
			InnerList.CopyTo(contexts);
			for (int i = contexts.Length - 1; i >= 0; i--)
				contexts[i].Dispose();
			Clear();
		}
		#endregion

		#region Indexers
		/// <summary>
		/// Gets the context at the index.
		/// </summary>
		public NCommandContext this[int index]
		{
			get { return (NCommandContext)List[index]; }
		}
		#endregion

		#region Overrides
		protected override void OnValidate(object value)
		{
			if (!(value is NCommandContext))
				throw new ArgumentException("Only NCommandContext objects can be added to a NCommandContextCollection.");
		}
		protected override void OnInsertComplete(int index, object value)
		{
			NCommandContext context = (NCommandContext)value;
			context.m_ParentCollection = this;
			if (AfterInsert != null)
				AfterInsert(context, EventArgs.Empty);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			NCommandContext context = (NCommandContext)value;
			if (context.m_ParentCollection == this)
				context.m_ParentCollection = null;
			if (AfterRemove != null)
				AfterRemove(context, EventArgs.Empty);
		}
		protected override void OnClear()
		{
			foreach (NCommandContext context in InnerList)
			{
				if (context.m_ParentCollection == this)
					context.m_ParentCollection = null;
				if (AfterRemove != null)
					AfterRemove(context, EventArgs.Empty);
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// The context whose sub contexts these are; null for the top collection.
		/// </summary>
		internal NCommandContext m_Owner;
		/// <summary>
		/// The command manager of the top collection.
		/// </summary>
		internal NCommandManager m_CommandManager;
		internal NCommandManager m_Manager
		{
			get { return m_CommandManager; }
		}
		#endregion
	}

	/// <summary>
	/// A range of command contexts, shown or hidden in the customise editor.
	/// </summary>
	[Serializable]
	public class NRange
	{
		/// <summary>
		/// Creates the range of the id.
		/// </summary>
		public NRange(int id, bool visibleInEditor)
		{
			m_ID = id;
			m_bVisibleInEditor = visibleInEditor;
		}
		internal int m_ID;
		internal bool m_bVisibleInEditor;
	}

	/// <summary>
	/// The ranges of a command manager.
	/// </summary>
	public class NRangeCollection : CollectionBase
	{
		/// <summary>
		/// Creates the ranges of the manager.
		/// </summary>
		public NRangeCollection(NCommandManager manager)
		{
			m_Manager = manager;
		}
		/// <summary>
		/// Adds the range; returns its index.
		/// </summary>
		public int Add(NRange range)
		{
			return List.Add(range);
		}
		/// <summary>
		/// Gets the range at the index.
		/// </summary>
		public NRange this[int index]
		{
			get { return (NRange)List[index]; }
		}
		internal NCommandManager m_Manager;
	}
}
