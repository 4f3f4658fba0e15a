// Stand-in for outside code: the diagram element base of the outside Nevron.Diagram namespace,
// written from what the project's code calls. Elements are Nevron.Dom nodes: their children live
// in a Dom NElementCompositeImpl (so inserts and removes are recorded by the history service),
// their parent is found through the reference provider chain.
using System;
using System.Collections;
using System.ComponentModel;
using Nevron.Dom;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region INDiagramElement

	/// <summary>
	/// A diagram element.
	/// </summary>
	public interface INDiagramElement : INElement
	{
	}

	#endregion

	#region NDiagramElement

	/// <summary>
	/// Base of every diagram element (shapes, labels, ports, collections, layers, documents).
	/// Every element is a Dom element container; classes that hold children create their child list
	/// with <see cref="CreateChildrenImpl"/> and declare INElementComposite.
	/// </summary>
	[Serializable]
	public abstract partial class NDiagramElement : INDiagramElement, INElementContainer, INReferenceHolder, INReferenceProvider, INHistoryStateCallback, INNamed
	{
		#region Constructors

		/// <summary>
		/// A new element: new unique id, visible, with an empty style.
		/// </summary>
		protected NDiagramElement()
		{
			m_UniqueId = Guid.NewGuid();
			m_Id = -1;
			m_Visible = true;
			m_Style = new NStyle();
			m_Style.UpdateReferences(this);
		}

		#endregion

		#region Identity

		/// <summary>
		/// Gets or sets the unique id (kept by Clone).
		/// </summary>
		[Browsable(false)]
		public Guid UniqueId
		{
			get
			{
				return m_UniqueId;
			}
			set
			{
				m_UniqueId = value;
			}
		}
		/// <summary>
		/// Gets or sets the document id (given when registered).
		/// </summary>
		[Browsable(false)]
		public int Id
		{
			get
			{
				return m_Id;
			}
			set
			{
				m_Id = value;
			}
		}
		/// <summary>
		/// Gets or sets the name.
		/// </summary>
		public virtual string Name
		{
			get
			{
				return m_Name;
			}
			set
			{
				m_Name = value;
			}
		}
		/// <summary>
		/// Gets or sets user data.
		/// </summary>
		[Browsable(false)]
		public object Tag
		{
			get
			{
				return m_Tag;
			}
			set
			{
				m_Tag = value;
			}
		}
		/// <summary>
		/// Gets or sets whether the element is drawn.
		/// </summary>
		public virtual bool Visible
		{
			get
			{
				return m_Visible;
			}
			set
			{
				m_Visible = value;
			}
		}
		/// <summary>
		/// Gets or sets the style (the given instance is kept).
		/// </summary>
		public virtual NStyle Style
		{
			get
			{
				return m_Style;
			}
			set
			{
				m_Style = value;
				if (value != null)
					value.UpdateReferences(this);
			}
		}

		#endregion

		#region Tree

		/// <summary>
		/// Gets the parent node (the owner of the child list this element is in), or null.
		/// </summary>
		[Browsable(false)]
		public INNode ParentNode
		{
			get
			{
				NNodeCompositeImpl impl = m_Provider as NNodeCompositeImpl;
				if (impl != null)
					return impl.OwnerNode;
				return m_Provider as INNode;
			}
		}
		/// <summary>
		/// Gets the topmost ancestor (this element when it has no parent).
		/// </summary>
		[Browsable(false)]
		public INNode RootNode
		{
			get
			{
				INNode node = this;
				while (node.ParentNode != null)
					node = node.ParentNode;
				return node;
			}
		}
		/// <summary>
		/// Gets the drawing document the element is in, or null.
		/// </summary>
		[Browsable(false)]
		public NDrawingDocument Document
		{
			get
			{
				return ProvideReference(typeof(NDrawingDocument)) as NDrawingDocument;
			}
		}
		/// <summary>
		/// Gets the layer the element is in, or null.
		/// </summary>
		[Browsable(false)]
		public NLayer Layer
		{
			get
			{
				for (INNode node = ParentNode; node != null; node = node.ParentNode)
				{
					NLayer layer = node as NLayer;
					if (layer != null)
						return layer;
				}
				return null;
			}
		}
		/// <summary>
		/// Gets the history service of the document, or null.
		/// </summary>
		[Browsable(false)]
		public NElementHistoryService HistoryService
		{
			get
			{
				return m_HistoryService;
			}
		}

		#endregion

		#region Z-order

		/// <summary>
		/// Moves the element one step towards the end of its parent's children (drawn later).
		/// </summary>
		public void BringForward()
		{
			MoveInParent(1, false);
		}
		/// <summary>
		/// Moves the element to the end of its parent's children.
		/// </summary>
		public void BringToFront()
		{
			MoveInParent(int.MaxValue, true);
		}
		/// <summary>
		/// Moves the element one step towards the start of its parent's children.
		/// </summary>
		public void SendBackward()
		{
			MoveInParent(-1, false);
		}
		/// <summary>
		/// Moves the element to the start of its parent's children.
		/// </summary>
		public void SendToBack()
		{
			MoveInParent(int.MinValue, true);
		}

		private void MoveInParent(int step, bool toEnd)
		{
			INNodeContainer parent = ParentNode as INNodeContainer;
			if (parent == null)
				return;
			int count = parent.ChildrenCount(null);
			int index = parent.IndexOfChild(this);
			int target = toEnd ? (step > 0 ? count - 1 : 0) : Math.Max(0, Math.Min(count - 1, index + step));
			if (target != index)
				parent.SetChildIndex(this, target);
		}

		#endregion

		#region Painting

		/// <summary>
		/// Repaints the element in the views of its document.
		/// </summary>
		public virtual void Invalidate()
		{
			NDrawingDocument document = Document;
			if (document != null)
				document.SmartRefreshAllViews();
		}

		#endregion

		#region Cloning

		/// <summary>
		/// A deep copy of the runtime type, with the same unique id and no parent or document.
		/// </summary>
		public virtual object Clone()
		{
			NDiagramElement clone = (NDiagramElement)NReflector.DeepClone(this);
			clone.m_Id = -1;
			clone.UpdateReferences(null);
			return clone;
		}
		/// <summary>
		/// A clone with new unique ids; the map receives old id -> new id.
		/// </summary>
		public virtual INElement CloneWithNewUniqueId(Hashtable mapUIds)
		{
			if (mapUIds == null)
				mapUIds = new Hashtable();
			NDiagramElement clone = (NDiagramElement)Clone();
			NNodeList elements = clone.Descendants(null, -1);
			elements.Add(clone);
			foreach (INNode node in elements)
				((NDiagramElement)node).AssignNewUniqueId(mapUIds);
			foreach (INNode node in elements)
				((NDiagramElement)node).ReplaceForeignUniqueIds(mapUIds, false);
			return clone;
		}
		/// <summary>
		/// Replaces the unique ids this element refers to by their mapped values.
		/// </summary>
		public virtual void ReplaceForeignUniqueIds(Hashtable mapUIds, bool makeNotFoundEmpty)
		{
		}
		/// <summary>
		/// The mapped value of a unique id this element refers to (Empty or unchanged when not mapped).
		/// </summary>
		protected static Guid MapUniqueId(Guid uid, Hashtable mapUIds, bool makeNotFoundEmpty)
		{
			if (mapUIds != null && mapUIds.ContainsKey(uid))
				return (Guid)mapUIds[uid];
			return makeNotFoundEmpty ? Guid.Empty : uid;
		}

		private void AssignNewUniqueId(Hashtable mapUIds)
		{
			Guid newId = Guid.NewGuid();
			mapUIds[m_UniqueId] = newId;
			m_UniqueId = newId;
		}

		#endregion

		#region Children (for the composite subclasses)

		/// <summary>
		/// Creates the child list; called by the constructors of composite elements.
		/// </summary>
		protected void CreateChildrenImpl()
		{
			m_ChildrenImpl = new NElementCompositeImpl();
			m_ChildrenImpl.UpdateReferences(this);
		}
		/// <summary>
		/// Elements owned outside the child list (a shape's labels and ports); they take part in
		/// registration and descendant queries.
		/// </summary>
		protected virtual NDiagramElement[] GetOwnedElements()
		{
			return new NDiagramElement[0];
		}

		private NElementCompositeImpl Impl
		{
			get
			{
				if (m_ChildrenImpl == null)
					throw new InvalidOperationException("This element cannot have children");
				return m_ChildrenImpl;
			}
		}

		/// <summary>
		/// Adds a child at the end.
		/// </summary>
		public void AddChild(INNode node)
		{
			Impl.AddChild(node);
		}
		/// <summary>
		/// Inserts a child at an index.
		/// </summary>
		public void InsertChild(int index, INNode node)
		{
			Impl.InsertChild(index, node);
		}
		/// <summary>
		/// Whether the node can be inserted (elements only).
		/// </summary>
		public virtual bool CanInsertChild(int index, INNode node)
		{
			return m_ChildrenImpl != null && m_ChildrenImpl.CanInsertChild(index, node);
		}
		/// <summary>
		/// Removes a child; throws ArgumentException when it is not a child.
		/// </summary>
		public void RemoveChild(INNode node)
		{
			Impl.RemoveChild(node);
		}
		/// <summary>
		/// Removes the child at an index.
		/// </summary>
		public void RemoveChildAt(int index)
		{
			Impl.RemoveChildAt(index);
		}
		/// <summary>
		/// Removes all children.
		/// </summary>
		public virtual void RemoveAllChildren()
		{
			if (m_ChildrenImpl != null)
				m_ChildrenImpl.RemoveAllChildren();
		}
		/// <summary>
		/// Whether the node can be removed.
		/// </summary>
		public virtual bool CanRemoveChild(INNode node)
		{
			return m_ChildrenImpl != null && m_ChildrenImpl.CanRemoveChild(node);
		}
		/// <summary>
		/// Index of a child, or -1.
		/// </summary>
		public int IndexOfChild(INNode node)
		{
			return m_ChildrenImpl == null ? -1 : m_ChildrenImpl.IndexOf(node);
		}
		/// <summary>
		/// The child at an index.
		/// </summary>
		public INNode GetChildAt(int index)
		{
			return (INNode)Impl[index];
		}
		/// <summary>
		/// Moves a child to an index; returns its old index.
		/// </summary>
		public int SetChildIndex(INNode node, int index)
		{
			return Impl.SetChildIndex(node, index);
		}
		/// <summary>
		/// Whether the node is a child.
		/// </summary>
		public bool IsChild(INNode node)
		{
			return m_ChildrenImpl != null && m_ChildrenImpl.Contains(node);
		}
		/// <summary>
		/// Number of children.
		/// </summary>
		public int ChildrenCount()
		{
			return ChildrenCount(null);
		}
		/// <summary>
		/// Number of children passing the filter (null: all).
		/// </summary>
		public int ChildrenCount(INFilter filter)
		{
			return m_ChildrenImpl == null ? 0 : m_ChildrenImpl.ChildrenCount(filter);
		}
		/// <summary>
		/// A new list of the children.
		/// </summary>
		public NNodeList Children()
		{
			return Children(null);
		}
		/// <summary>
		/// A new list of the children passing the filter (null: all).
		/// </summary>
		public NNodeList Children(INFilter filter)
		{
			return m_ChildrenImpl == null ? new NNodeList() : m_ChildrenImpl.Children(filter);
		}
		/// <summary>
		/// Adds the children passing the filter to a list.
		/// </summary>
		public void AccumulateChildren(INFilter filter, NNodeList list)
		{
			if (m_ChildrenImpl != null)
				m_ChildrenImpl.AccumulateChildren(filter, list);
		}
		/// <summary>
		/// The first child with that name (depth 0: children only; -1: all levels), or null.
		/// </summary>
		public INNode GetChildByName(string name)
		{
			return GetChildByName(name, 0);
		}
		/// <summary>
		/// The first child with that name down to a depth (0: children only; -1: all levels), or null.
		/// </summary>
		public INNode GetChildByName(string name, int depth)
		{
			NNodeList nodes = depth == 0 ? Children(null) : Descendants(null, depth);
			foreach (INNode node in nodes)
			{
				INNamed named = node as INNamed;
				if (named != null && named.Name == name)
					return node;
			}
			return null;
		}
		/// <summary>
		/// The child with that id, or null.
		/// </summary>
		public INElement GetChildFromId(int id)
		{
			return m_ChildrenImpl == null ? null : m_ChildrenImpl.GetChildFromId(id);
		}
		/// <summary>
		/// The child with that unique id, or null.
		/// </summary>
		public INElement GetChildFromUniqueId(Guid uid)
		{
			return m_ChildrenImpl == null ? null : m_ChildrenImpl.GetChildFromUniqueId(uid);
		}
		/// <summary>
		/// The descendant with that id, or null.
		/// </summary>
		public INElement GetDescendantFromId(int id, int depth)
		{
			foreach (INNode node in Descendants(null, depth))
			{
				INElement element = node as INElement;
				if (element != null && element.Id == id)
					return element;
			}
			return null;
		}
		/// <summary>
		/// The descendant with that unique id, or null.
		/// </summary>
		public INElement GetDescendantFromUniqueId(Guid uid, int depth)
		{
			foreach (INNode node in Descendants(null, depth))
			{
				INElement element = node as INElement;
				if (element != null && element.UniqueId.Equals(uid))
					return element;
			}
			return null;
		}
		/// <summary>
		/// Whether the node is a descendant.
		/// </summary>
		public bool IsDescendant(INNode node, int depth)
		{
			return Descendants(null, depth).Contains(node);
		}
		/// <summary>
		/// Number of descendants passing the filter.
		/// </summary>
		public int DescendantsCount(INFilter filter, int depth)
		{
			return Descendants(filter, depth).Count;
		}
		/// <summary>
		/// A new list of the descendants passing the filter (children, then owned elements; depth -1: all levels).
		/// </summary>
		public NNodeList Descendants(INFilter filter, int depth)
		{
			NNodeList list = new NNodeList();
			AccumulateDescendants(filter, depth, list);
			return list;
		}
		/// <summary>
		/// Adds the descendants passing the filter to a list.
		/// </summary>
		public void AccumulateDescendants(INFilter filter, int depth, NNodeList list)
		{
			if (m_ChildrenImpl != null)
				m_ChildrenImpl.AccumulateDescendants(filter, depth, list);
			foreach (NDiagramElement owned in GetOwnedElements())
			{
				if (owned == null)
					continue;
				if (filter == null || filter.Filter(owned))
					list.Add(owned);
				if (depth != 0)
					owned.AccumulateDescendants(filter, depth == -1 ? -1 : depth - 1, list);
			}
		}
		/// <summary>
		/// An enumerator of the children passing the filter.
		/// </summary>
		public NNodeEnumerator GetEnumerator(INFilter filter)
		{
			return new NNodeEnumerator(this, filter);
		}
		/// <summary>
		/// An enumerator of a snapshot of the children.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return Children(null).GetEnumerator();
		}

		#endregion

		#region INReferenceProvider, INReferenceHolder

		/// <summary>
		/// Answers this element when it is of the asked type, else asks the provider.
		/// </summary>
		public virtual object ProvideReference(Type referenceType)
		{
			if (referenceType.IsInstanceOfType(this))
				return this;
			if (m_Provider != null)
				return m_Provider.ProvideReference(referenceType);
			return null;
		}
		/// <summary>
		/// Takes a new provider and passes this element on to its style, children and owned elements.
		/// </summary>
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			m_HistoryService = provider == null ? null : provider.ProvideReference(typeof(NElementHistoryService)) as NElementHistoryService;
			if (m_Style != null)
				m_Style.UpdateReferences(this);
			if (m_ChildrenImpl != null)
				m_ChildrenImpl.UpdateReferences(this);
			foreach (NDiagramElement owned in GetOwnedElements())
			{
				if (owned != null)
					owned.UpdateReferences(this);
			}
		}
		/// <summary>
		/// Nothing to create.
		/// </summary>
		public virtual void CreateNonSerializedObjects()
		{
		}
		/// <summary>
		/// Gets the provider.
		/// </summary>
		public INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		#endregion

		#region INAttributeContainer, INAttributeObserver

		/// <summary>
		/// Gets the attributes (the style).
		/// </summary>
		[Browsable(false)]
		public NAttributeList Attributes
		{
			get
			{
				NAttributeList list = new NAttributeList();
				if (m_Style != null)
					list.Add(m_Style);
				return list;
			}
		}
		/// <summary>
		/// "Style" for the style, else "".
		/// </summary>
		public string GetAttributeName(INAttribute attribute)
		{
			return attribute != null && attribute == m_Style ? "Style" : "";
		}
		/// <summary>
		/// The style for "Style", else null.
		/// </summary>
		public INAttribute GetAttributeByName(string attributeName)
		{
			return attributeName == "Style" ? m_Style : null;
		}
		/// <summary>
		/// Sets the style for "Style".
		/// </summary>
		public void SetAttributeByName(string attributeName, INAttribute attribute)
		{
			if (attributeName == "Style")
				Style = attribute as NStyle;
		}
		/// <summary>
		/// Allows every change.
		/// </summary>
		public virtual bool OnAttributePropertyChanging(string attributeFullName, string propertyName, object newValue)
		{
			return true;
		}
		/// <summary>
		/// Nothing to do.
		/// </summary>
		public virtual void OnAttributePropertyChanged(string attributeFullName, string propertyName)
		{
		}
		/// <summary>
		/// Nothing to do.
		/// </summary>
		public virtual void OnAttributeChanged(string attributeFullName)
		{
		}

		#endregion

		#region INHistoryStateCallback

		/// <summary>
		/// Nothing to do.
		/// </summary>
		public virtual void OnStateChangingFromHistory(string hint)
		{
		}
		/// <summary>
		/// Re-links the restored state to the current provider.
		/// </summary>
		public virtual void OnStateChangedFromHistory(string hint)
		{
			UpdateReferences(m_Provider);
		}

		#endregion

		#region Fields

		private Guid m_UniqueId;
		private int m_Id;
		private string m_Name;
		private object m_Tag;
		private bool m_Visible;
		private NStyle m_Style;

		/// <summary>
		/// The child list of composite elements, or null.
		/// </summary>
		protected NElementCompositeImpl m_ChildrenImpl;

		[NonSerialized]
		[NReferenceField]
		private INReferenceProvider m_Provider;

		[NonSerialized]
		[NReferenceField]
		private NElementHistoryService m_HistoryService;

		#endregion
	}

	#endregion
}
