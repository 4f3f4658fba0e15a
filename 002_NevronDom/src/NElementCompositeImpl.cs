using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Layout;

using Nevron.Utility;

namespace Nevron.Dom
{
	/// <summary>
	/// Composite that accepts only INElement children and keeps them registered with the document
	/// and recorded in the history service.
	/// </summary>
	[Serializable]
	public class NElementCompositeImpl : NNodeCompositeImpl
	{
		#region Constructors
		public NElementCompositeImpl()
			: base() 
		{
		}
		#endregion

		#region INReferenceHolder Members

		/// <summary>
		/// The document and history service are resolved before the base call, because the base
		/// call cascades to the children, and they resolve theirs through this object.
		/// </summary>
		public override void UpdateReferences(INReferenceProvider provider)
		{
			if(provider != null)
			{
				m_Document = provider.ProvideReference(typeof(INDocument)) as INDocument;
				m_HistoryService = provider.ProvideReference(typeof(NElementHistoryService)) as NElementHistoryService;
			}
			else
			{
				m_Document = null;
				m_HistoryService = null;
			}

			// Finally call the base method
			base.UpdateReferences(provider);
		}

		#endregion

		#region Child Management

		public override bool CanInsertChild(int index, INNode node)
		{
			// Returns false instead of throwing, so InsertChild reports a non-element as an
			// InvalidOperationException.
			if(!(node is INElement))
				return false;

			return base.CanInsertChild (index, node);
		}

		#endregion

		#region Data Retrieval
		
		public INElement GetChildFromId(int id)
		{
			// The foreach casts each child to INElement, so it throws InvalidCastException if a
			// non-element child was added without going through InsertChild.
			foreach(INElement child in this)
			{
				if(child.Id == id)
					return child;
			}

			return null;
		}

		public INElement GetChildFromUniqueId(Guid uid)
		{
			foreach(INElement child in this)
			{
				if(child.UniqueId.Equals(uid))
					return child;
			}

			return null;
		}

		public INElement GetDescendantFromId(int id, int depth)
		{
			INElement result = GetChildFromId(id);

			// Direct children are searched before any deeper level, so a match near the top wins
			// over a deeper element with the same id.
			if(depth == 0 || result != null)
				return result;

			if(depth != -1)
				depth--;

			foreach(INElement child in this)
			{
				INElementContainer container = child as INElementContainer;
				if(container != null)
				{
					result = container.GetDescendantFromId(id, depth);
					if(result != null)
						return result;
				}
			}

			return null;
		}

		public INElement GetDescendantFromUniqueId(Guid uid, int depth)
		{
			INElement result = GetChildFromUniqueId(uid);

			if(depth == 0 || result != null)
				return result;

			if(depth != -1)
				depth--;

			foreach(INElement child in this)
			{
				INElementContainer container = child as INElementContainer;
				if(container != null)
				{
					result = container.GetDescendantFromUniqueId(uid, depth);
					if(result != null)
						return result;
				}
			}

			return null;
		}

		#endregion

		#region Properties
		[Browsable (false)]
		public INDocument Document
		{
			get 
			{
				return m_Document;
			}
		}

		[Browsable (false)]
		public NElementHistoryService HistoryService
		{
			get
			{
				return m_HistoryService;
			}
		}
		#endregion

		#region Event Firing
		/// <summary>
		/// Runs before the element enters the list, so the history record holds the target index
		/// and the document assigns ids before insert events are fired.
		/// </summary>
		protected override void OnInserting(int index, INNode node)
		{
			INElement element = node as INElement;

			// if there is an element history service, record the operation
			if(m_HistoryService != null)
			{
				// No history is recorded when there is no composite owner, even if a history
				// service is present.
				INElementComposite composite = OwnerNode as INElementComposite;
				// record thge operation only if an owner container is available
				if(composite != null)
					m_HistoryService.RecordInsertElement(NFR.HistoryOperationInsertElement, composite, element, index);
			}

			// if a document is available
			if(m_Document != null)
			{
				// register the element
				m_Document.RegisterElement(element);
			}

			// Call the base method
			base.OnInserting (index, node);
		}

		protected override void OnRemoving(INNode node)
		{
			INElement element = node as INElement;

			// if there is an element history service, record the operation
			if(m_HistoryService != null)
			{
				INElementComposite composite = OwnerNode as INElementComposite;
				// record thge operation only if an owner container is available
				if(composite != null)
					m_HistoryService.RecordRemoveElement(NFR.HistoryOperationRemoveElement, composite, element);
			}
			
			// if a document is available
			if(m_Document != null)
			{
				// deregister the element
				m_Document.UnregisterElement(element);
			}

			// Call the base method
			base.OnRemoving(node);
		}

		/// <summary>
		/// The transaction groups every per-child removal record, so the whole remove-all can be
		/// committed or rolled back as one step.
		/// </summary>
		protected override void OnStartRemoveAll()
		{
			// if there is an element history service, start a transaction
			if(m_HistoryService != null)
				m_HistoryService.StartTransaction(NFR.HistoryTransactionRemoveAllElements);

			// Call the base method
			base.OnStartRemoveAll ();
		}

		protected override void OnEndRemoveAll()
		{
			// Commit all items removed in this transaction
			if(m_HistoryService != null)
				m_HistoryService.Commit();

			// Call the base method
			base.OnEndRemoveAll ();
		}

		protected override void OnAbortRemoveAll()
		{
			// Roolback all items removed in this transaction
			if(m_HistoryService != null)
				m_HistoryService.Rollback();

			// Call the base method
			base.OnAbortRemoveAll();
		}

		protected override void OnIndexChanging(INNode node, int curIndex, int oldIndex)
		{
			// if there is an element history service, record the operation
			if(m_HistoryService != null)
			{
				INElement element = node as INElement;
				INElementContainer composite = OwnerNode as INElementContainer;
				// The old index is recorded so that undo can move the element back.
				m_HistoryService.RecordSetElementIndex(NFR.HistoryOperationSetElementIndex, composite, element, oldIndex);
			}

			// Call the base method
			base.OnIndexChanging (node, curIndex, oldIndex);
		}
		#endregion

		#region Fields
		[NonSerialized]
		[NReferenceFieldAttribute()]
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected INDocument m_Document;

		[NonSerialized]
		[NReferenceFieldAttribute()]
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected NElementHistoryService m_HistoryService;
		#endregion
	}
}
