using System;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Layout;

using Nevron.Utility;

namespace Nevron.Dom
{
	/// <summary>
	/// Child list of a composite node. Each child that is an INReferenceHolder gets this object as
	/// its reference provider, and this object in turn answers reference lookups for its children
	/// by checking itself and then its own provider.
	/// </summary>
	[Serializable]
	public class NNodeCompositeImpl : 
		ArrayList,
		INReferenceHolder,
		INReferenceProvider
	{
		#region Constructors

		public NNodeCompositeImpl() 
			: base()
		{
			m_Provider = null;
		}

		#endregion

		#region ICloneable Methods
		
		/// <summary>
		/// Does a shallow copy (reference copy) of the object
		/// </summary>
		public override object Clone()
		{
			// Only a public parameterless constructor is found here, so a subclass without one
			// cannot be cloned.
			ConstructorInfo ctor = GetType().GetConstructor(Type.EmptyTypes);

			// check whether this class has a public default constructor
			if(ctor == null)
				throw new Exception("The cloned object must have a default constructor");

			// create a new instance of the object
			NNodeCompositeImpl clone = ctor.Invoke(null) as NNodeCompositeImpl;

			// Copy childrens
			int count = Count;
			for(int i = 0; i < count; i++)
			{
				// Children that do not implement ICloneable are left out of the clone, so the
				// clone can have fewer children than the source.
				ICloneable cloneable = this[i] as ICloneable;
				if(cloneable != null)
				{
					object cloned = cloneable.Clone();
					// Add is used rather than AddChild, so no insert checks, history records or
					// insert events run for cloned children.
					clone.Add(cloned);
				}
			}

			// update references
			clone.UpdateReferences(null);

			return clone;
		}

		#endregion

		#region INReferenceHolder Methods

		public virtual object ProvideReference(Type referenceType)
		{
			// A request for a type this object already is gets answered here, before the lookup
			// climbs to the provider.
			if(referenceType.IsInstanceOfType(this))
				return this;

			if(m_Provider != null)
				return m_Provider.ProvideReference(referenceType);

			return null;
		}

		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;

			if(provider != null)
			{
				// The event sink is resolved through the provider chain each time the provider
				// changes, and cleared when it is detached with null.
				m_EventSinkService	= provider.ProvideReference(typeof(NNodeEventSinkService)) as NNodeEventSinkService;
			}
			else
				m_EventSinkService = null;

			int count = Count;
			for(int i = 0; i < count; i++)
			{
				// Children are re-pointed at this object, not at the new provider, so their
				// lookups still pass through this container.
				INReferenceHolder reference = this[i] as INReferenceHolder;
				if(reference != null)
					reference.UpdateReferences(this);
			}
		}

		public virtual void CreateNonSerializedObjects()
		{			
			int count = Count;
			for(int i = 0; i < count; i++)
			{
				INReferenceHolder reference = this[i] as INReferenceHolder;
				if(reference != null)
					reference.CreateNonSerializedObjects();
			}
		}

		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		#endregion
	
		#region Child Management

		/// <summary>
		/// Adds a new child node to the container at the end of the child list
		/// </summary>
		/// <param name="node">the node to add</param>
		public void AddChild(INNode node)
		{
			InsertChild(Count, node);
		}

		/// <summary>
		/// Inserts a new child node.
		/// The argument index must be between zero and the number of children in the container, inclusive.
		/// </summary>
		/// <param name="index">the position at which the node should be added</param>
		/// <param name="node">the node to add</param>
		public void InsertChild(int index, INNode node)
		{
			// When an owner composite is attached, only its CanInsertChild is consulted and the
			// local one is skipped.
			INNodeComposite ownerComp = OwnerNode as INNodeComposite;
			// if this implementation is connected to an owner container,
			// ask the container if the child can be inserted
			if(ownerComp != null)
			{
				if(!ownerComp.CanInsertChild(index, node))
					throw new InvalidOperationException("The specified node cannot be inserted at index: " + index.ToString());
			}
			else
			// otherwise ask the impl if the child can be inserted
			{
				if(!CanInsertChild(index, node))
					throw new InvalidOperationException("The specified node cannot be inserted at index: " + index.ToString());
			}

			// call the pre add processing
			OnInserting(index, node);

			// insert the item
			base.Insert(index, node);

			// References are updated after the insert, so OnInserting runs while the node is still
			// attached to its old provider, if any.
			INReferenceHolder holder = node as INReferenceHolder;
			if(holder != null)
				holder.UpdateReferences(this);

			// call post add processing
			OnInserted(index, node);
		}

		/// <summary>
		/// Indicates whether the specified node can be inserted at the specified index
		/// </summary>
		public virtual bool CanInsertChild(int index, INNode node)
		{
			// nulls cannot be inserted
			if(node == null)
				throw new ArgumentNullException("node");

			// by default - anything can be added
			return true;
		}

		/// <summary>
		/// Tries to remove the specified node from the container.
		/// </summary>
		/// <param name="node">the node to remove</param>
		public void RemoveChild(INNode node)
		{
			// determine the node position
			int index = IndexOf(node);

			// throw if node is not found
			if(index == -1)
				throw new ArgumentException("The specified node is not a child of this composite node", "node");

			// remove at index
			RemoveChildAt(index);
		}

		/// <summary>
		/// Tries to remove the child at the specified index from the container.
		/// </summary>
		/// <param name="index">the child node to remove</param>
		public void RemoveChildAt(int index)
		{		
			// check bounds
			if(index < 0 || index >= base.Count)
				throw new IndexOutOfRangeException();

			// the node that'll be removed
			INNode node = (INNode)this[index];

			// As with inserting, an attached owner decides whether removal is allowed, and the
			// local rule is used only when no owner is attached.
			INNodeComposite container = OwnerNode as INNodeComposite;
			
			// check for removal constraints
			if(container != null)
			{
				if(!container.CanRemoveChild(node))
					throw new InvalidOperationException("The node at index: " + index.ToString() + " cannot be removed");
			}
			else
			{
				if(!CanRemoveChild(node))
					throw new InvalidOperationException("The node at index: " + index.ToString() + " cannot be removed");
			}

			// Notify the user that a node is about to be removed
			OnRemoving(node);

			// The node is detached before it leaves the list, so OnRemoved sees a node that no
			// longer resolves references through this container.
			INReferenceHolder holder = node as INReferenceHolder;
			if(holder != null)
				holder.UpdateReferences(null);

			// remove the node
			RemoveAt(index);

			// Notify the node that it has been removed to perform cleanup
			OnRemoved(node);
		}

		/// <summary>
		/// Removes all children
		/// </summary>
		public void RemoveAllChildren()
		{
			// can't remove if empty
			if(Count == 0)
				return;
			
			// check for removal constraints
			int count = Count;
			// Every child is checked before any removal starts, so a refusal throws while the list
			// is still unchanged.
			INNodeComposite container = OwnerNode as INNodeComposite;
			for(int i = 0; i < count; i++)
			{
				INNode node = this[i] as INNode;
				if(container != null)
				{
					if(!container.CanRemoveChild(node))
						throw new InvalidOperationException("The node at index: " + i.ToString() + " cannot be removed");
				}
				else
				{
					if(!CanRemoveChild(node))
						throw new InvalidOperationException("The node at index: " + i.ToString() + " cannot be removed");
				}
			}

			// Notify the user that node is about to be removed
			OnStartRemoveAll();

			// Children are removed from the end, so the indices still to be removed stay valid.
			try
			{
				// remove all children
				for(int i = Count - 1; i >= 0; i--)
					this.RemoveChildAt(i);
			}
			catch(Exception)
			{		
				// A failure partway through leaves the children already removed out of the list.
				// The exception is swallowed here, and the abort hook is the only sign of it.
				OnAbortRemoveAll();
				return;
			}
			
			// Notify the user that a node is about to be removed
			OnEndRemoveAll();
		}

		/// <summary>
		/// Indicates whether the specified node can be removed from the container
		/// </summary>
		public bool CanRemoveChild(INNode node)
		{
			// nulls cannot be removed
			if(node == null)
				throw new ArgumentNullException("node");

			// default implementation - anything can be removed
			return true;
		}
			
		/// <summary>
		/// Sets the index of the specified node in the container
		/// </summary>
		/// <param name="node">The node</param>
		/// <param name="index">The desired index</param>
		/// <returns>The old index of the element</returns>
		public int SetChildIndex(INNode node, int index)
		{
			// the node must be a child of the container
			if(!Contains(node))
				throw new ArgumentException("The specified node is not a child of this container", "node");
			// the new index must point to a valid position in the array
			if(index < 0 || index >= Count)
				throw new IndexOutOfRangeException("index");

			// The index is checked against Count before the node is taken out, so the target is
			// any slot in the current list. For example, in a list of 3, moving the node at 0 to
			// index 2 puts it last.
			int oldIndex = IndexOf(node); 

			// if the indices are the same , there is nothing to do
			if(index == oldIndex)
				return oldIndex;

			// notify that the index will change
			OnIndexChanging(node, oldIndex, index);

			// remove from old position
			base.RemoveAt(oldIndex);

			// insert at the new position
			base.Insert(index, node);

			// Notify that the node index changed
			OnIndexChanged(node, index, oldIndex);

			// return old index
			return oldIndex;
		}

		#endregion

		#region Children Queries

		/// <summary>
		/// Counts the number of children of this container
		/// </summary>
		public int ChildrenCount(INFilter filter)
		{
			// speed-up if there is no filter
			if(filter == null)
				return base.Count;

			int count = Count;
			int nCounter = 0;
			for(int i = 0; i < count; i++)
			{
				if(filter.Filter(this[i]))
					nCounter++;
			}

			return nCounter;
		}

		/// <summary>
		/// Returns the children child of this container. 
		/// Children can be filtered.
		/// </summary>
		public NNodeList Children(INFilter filter)
		{
			// Without a filter the result holds every child, including any that are not INNode.
			if(filter == null)
				return new NNodeList(this);

			NNodeList list = new NNodeList();
		
			foreach(object node in this)
			{
				if(filter.Filter(node))
					list.Add(node as INNode);
			}

			return list;
		}

		/// <summary>
		/// Appends matching children to the caller's list and does not clear it first.
		/// </summary>
		public void AccumulateChildren(INFilter filter, NNodeList list)
		{
			if(list == null)
				throw new ArgumentNullException("list");
		
			if(filter == null)
			{
				list.AddRange(this);
				return;
			}
		
			foreach(object node in this)
			{
				if(filter.Filter(node))
					list.Add(node as INNode);
			}
		}

		/// <summary>
		/// A depth of -1 means unlimited. A depth of 0 checks direct children only, and each deeper
		/// level costs one unit of depth.
		/// </summary>
		public bool IsDescendant(INNode node, int depth)
		{
			if(Contains(node))
				return true;

			if(depth == 0)
				return false;
			if(depth != -1)
				depth--;

			int count = Count;
			for(int i = 0; i < count; i++)
			{
				INNodeContainer cont = this[i] as INNodeContainer;
				if(cont != null && cont.IsDescendant(node, depth))
					return true;
			}

			return false;
		}

		/// <summary>
		/// Counts matching children plus matches at deeper levels. For example, a depth of 1 counts
		/// children and grandchildren.
		/// </summary>
		public int DescendantsCount(INFilter filter, int depth)
		{
			if(depth == 0)
				return ChildrenCount(filter);

			if(depth != -1)
				depth--;

			int count = ChildrenCount(filter);

			int childrenCount = Count;

			// iterate trough the children
			for(int i = 0; i < childrenCount; i++)
			{
				INNodeContainer childContainer = this[i] as INNodeContainer;
			
				if(childContainer != null)
				{
					count += childContainer.DescendantsCount(filter, depth);
				}
			}

			return count;
		}
	
		/// <summary>
		/// Matches are gathered depth first, with each child coming before its own descendants.
		/// </summary>
		public NNodeList Descendants(INFilter filter, int depth)
		{
			NNodeList list = new NNodeList();
			AccumulateDescendants(filter, depth, list);

			return list;
		}

		public void AccumulateDescendants(INFilter filter, int depth, NNodeList list)
		{
			// handle adding the children
			if(depth == 0)
			{
				AccumulateChildren(filter, list);
				return;
			}

			if(depth != -1)
				depth--;

			// traverse all descentants
			foreach(object child in this)
			{
				// add the node itself
				if(filter == null || filter.Filter(child))
					list.Add(child as INNode);

				// try to cast to a container
				INNodeContainer container = child as INNodeContainer;
				if(container != null)
				{
					// if this the case, query it's hierarchy
					container.AccumulateDescendants(filter, depth, list);
				}
			}
		}

		#endregion

		#region Enumerator
		/// <summary>
		/// Retrieves all children of this implementation that can be filtered with the specified filter
		/// </summary>
		public NNodeEnumerator GetEnumerator(INFilter filter)
		{
			// An owner node is required for this method to work
			INNodeContainer owner = OwnerNode as INNodeContainer;
			// The enumerator walks the owner node, not this list, so it needs an attached owner
			// that is a container.
			if(owner == null)
				throw new InvalidOperationException("The implementation must be connected to an owner node, which implements the INNodeContainer interface in order to execute this method");
			
			return new NNodeEnumerator(owner, filter);
		}
		#endregion

		public INNode GetFirst(INFilter filter)
		{
			int count = base.Count;

			if(count == 0)
				return null;

			// Speed-up if there is no filter
			if(filter == null)
				return base[0] as INNode;
			
			for(int i = 0; i < count; i++)
			{
				object val = base[i];
				if(filter.Filter(val))
					return val as INNode;
			}

			return null;
		}

		public INNode GetLast(INFilter filter)
		{
			int count = base.Count;

			if(count == 0)
				return null;

			// Speed-up if there is no filter
			if(filter == null)
				return base[count - 1] as INNode;
			
			for(int i = count - 1; i >= 0; i--)
			{
				object val = base[i];
				if(filter.Filter(val))
					return val as INNode;
			}

			return null;		
		}

		#region Properties
		/// <summary>
		/// Null when there is no provider or when the provider is not an INNode, such as a service.
		/// </summary>
		public INNode OwnerNode 
		{ 
			get
			{
				return m_Provider as INNode; 
			}
		}

		public NNodeEventSinkService EventSinkService
		{
			get
			{
				return m_EventSinkService;
			}
		}
		#endregion

		#region Event Firing
		protected virtual void OnInserting(int index, INNode node)
		{
		}

		protected virtual void OnInserted(int index, INNode node)
		{
			if(m_EventSinkService != null)
				m_EventSinkService.FireNodeInserted(node, OwnerNode);
		}

		protected virtual void OnRemoving(INNode node)
		{
		}

		protected virtual void OnRemoved(INNode node)
		{
			if(m_EventSinkService != null)
				m_EventSinkService.FireNodeRemoved(node, OwnerNode);
		}

		protected virtual void OnStartRemoveAll()
		{
		}

		protected virtual void OnEndRemoveAll()
		{
		}

		protected virtual void OnAbortRemoveAll()
		{
		}

		/// <summary>
		/// The third parameter receives the new index, because SetChildIndex passes the target
		/// index in that position.
		/// </summary>
		protected virtual void OnIndexChanging(INNode node, int curIndex, int oldIndex)
		{
		}

		/// <summary>
		/// Called with the new index first and the old index second.
		/// </summary>
		protected virtual void OnIndexChanged(INNode node, int curIndex, int oldIndex)
		{
			if(m_EventSinkService != null)
				m_EventSinkService.FireNodeIndexChanged(node, OwnerNode);
		}
		#endregion

		#region Fields
		/// <summary>
		/// Reference fields are not serialized and have to be restored by calling UpdateReferences
		/// after deserialization.
		/// </summary>
		[NonSerialized]
		[NReferenceFieldAttribute()]
		internal INReferenceProvider m_Provider;

		[NonSerialized]
		[NReferenceFieldAttribute()]
		internal NNodeEventSinkService m_EventSinkService;
		#endregion
	}
}
