using System;
using System.Collections;
using Nevron.Dom;
using Nevron.Utility;

namespace DomModel
{
	#region TFill
	/// <summary>
	/// A fill attribute of a shape: one recorded, observed property.
	/// </summary>
	public class TFill : NAttribute
	{
		/// <summary>
		/// Gets or sets the fill color.
		/// </summary>
		public string Color
		{
			get { return m_Color; }
			set
			{
				if (!OnPropertyChanging("Color", value))
					return;
				RecordProperty("Color");
				m_Color = value;
				OnPropertyChanged("Color");
			}
		}

		internal string m_Color = "White";
	}
	#endregion

	#region TPair
	/// <summary>
	/// An attribute that holds two attributes of its own, so attributes nest.
	/// </summary>
	public class TPair : NAttribute, INAttributeContainer
	{
		public TPair(NAttribute first, NAttribute second)
		{
			m_First = first;
			m_Second = second;
			UpdateReferences(null);
		}
		public NAttribute First { get { return m_First; } set { m_First = value; } }
		public NAttribute Second { get { return m_Second; } set { m_Second = value; } }
		public NAttributeList Attributes
		{
			get { return new NAttributeList(new object[] { m_First, m_Second }); }
		}
		public string GetAttributeName(INAttribute attribute)
		{
			return attribute == m_First ? "First" : attribute == m_Second ? "Second" : null;
		}
		public INAttribute GetAttributeByName(string attributeName)
		{
			return NAttributeContainer.FindAttributeByName(attributeName, Attributes);
		}
		public void SetAttributeByName(string attributeName, INAttribute attribute)
		{
			NAttributeContainer.SetAttributeByName(this, attributeName, attribute);
		}

		NAttribute m_First, m_Second;
	}
	#endregion

	#region TShape
	/// <summary>
	/// A named element with a fill attribute, as a document model joins Dom.
	/// </summary>
	public class TShape : INElement, INNamed, INReferenceHolder, INReferenceProvider, INHistoryStateCallback
	{
		/// <summary>
		/// Creates a shape with the given name.
		/// </summary>
		public TShape(string name)
		{
			m_Name = name;
			m_Fill.UpdateReferences(this);
		}

		#region INNode, INElement

		public INNode ParentNode
		{
			get
			{
				NNodeCompositeImpl impl = m_Provider as NNodeCompositeImpl;
				return impl == null ? null : impl.OwnerNode;
			}
		}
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
		public int Id { get { return m_Id; } set { m_Id = value; } }
		public Guid UniqueId { get { return m_UniqueId; } set { m_UniqueId = value; } }
		public object Tag { get { return m_Tag; } set { m_Tag = value; } }
		public virtual object Clone()
		{
			return NReflector.DeepClone(this);
		}
		public INElement CloneWithNewUniqueId(Hashtable mapUIds)
		{
			TShape clone = (TShape)Clone();
			clone.m_UniqueId = Guid.NewGuid();
			mapUIds[m_UniqueId] = clone.m_UniqueId;
			return clone;
		}
		public void ReplaceForeignUniqueIds(Hashtable mapUIds, bool makeNotFoundEmpty)
		{
		}

		#endregion

		#region Name (recorded, observed)

		public string Name
		{
			get { return m_Name; }
			set
			{
				NNodeEventSinkService sink = EventSink;
				if (sink != null && !sink.FireNodePropertyChanging(this, "Name", value))
					return;
				NElementHistoryService history = ProvideReference(typeof(NElementHistoryService)) as NElementHistoryService;
				if (history != null)
					history.RecordElementPropertyChange("Rename", this, "Name");
				m_Name = value;
				if (sink != null)
					sink.FireNodePropertyChanged(this, "Name");
			}
		}
		public TFill Fill
		{
			get { return m_Fill; }
		}
		NNodeEventSinkService EventSink
		{
			get { return ProvideReference(typeof(NNodeEventSinkService)) as NNodeEventSinkService; }
		}

		#endregion

		#region INAttributeContainer, INAttributeObserver

		public NAttributeList Attributes
		{
			get { return new NAttributeList(m_Fill); }
		}
		public string GetAttributeName(INAttribute attribute)
		{
			return attribute == m_Fill ? "Fill" : null;
		}
		public INAttribute GetAttributeByName(string attributeName)
		{
			return attributeName == "Fill" ? m_Fill : null;
		}
		public void SetAttributeByName(string attributeName, INAttribute attribute)
		{
			if (attributeName != "Fill")
				throw new ArgumentException("attributeName");
			m_Fill = (TFill)attribute;
			m_Fill.UpdateReferences(this);
		}
		public bool OnAttributePropertyChanging(string attributeFullName, string propertyName, object newValue)
		{
			NNodeEventSinkService sink = EventSink;
			return sink == null || sink.FireNodeAttributePropertyChanging(this, attributeFullName, propertyName, newValue);
		}
		public void OnAttributePropertyChanged(string attributeFullName, string propertyName)
		{
			NNodeEventSinkService sink = EventSink;
			if (sink != null)
				sink.FireNodeAttributePropertyChanged(this, attributeFullName, propertyName);
		}
		public void OnAttributeChanged(string attributeFullName)
		{
			NNodeEventSinkService sink = EventSink;
			if (sink != null)
				sink.FireNodeAttributeChanged(this, attributeFullName);
		}

		#endregion

		#region References, history callback

		public virtual object ProvideReference(Type referenceType)
		{
			if (referenceType.IsInstanceOfType(this))
				return this;
			return m_Provider == null ? null : m_Provider.ProvideReference(referenceType);
		}
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			m_Fill.UpdateReferences(this);
		}
		public void CreateNonSerializedObjects()
		{
		}
		public INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}
		public void OnStateChangingFromHistory(string hint)
		{
		}
		public void OnStateChangedFromHistory(string hint)
		{
			UpdateReferences(m_Provider);
		}

		#endregion

		internal int m_Id = -1;
		internal Guid m_UniqueId = Guid.NewGuid();
		internal string m_Name;
		internal object m_Tag;
		internal TFill m_Fill = new TFill();
		[NonSerialized, NReferenceField]
		internal INReferenceProvider m_Provider;
	}
	#endregion

	#region TGroup
	/// <summary>
	/// A shape with children kept in an NElementCompositeImpl.
	/// </summary>
	public class TGroup : TShape, INElementComposite
	{
		public TGroup(string name) : base(name)
		{
			m_Children.UpdateReferences(this);
		}

		public override void UpdateReferences(INReferenceProvider provider)
		{
			base.UpdateReferences(provider);
			m_Children.UpdateReferences(this);
		}

		public int IndexOfChild(INNode node) { return m_Children.IndexOf(node); }
		public INNode GetChildAt(int index) { return (INNode)m_Children[index]; }
		public int SetChildIndex(INNode node, int index) { return m_Children.SetChildIndex(node, index); }
		public bool IsChild(INNode node) { return m_Children.Contains(node); }
		public int ChildrenCount(INFilter filter) { return m_Children.ChildrenCount(filter); }
		public NNodeList Children(INFilter filter) { return m_Children.Children(filter); }
		public void AccumulateChildren(INFilter filter, NNodeList list) { m_Children.AccumulateChildren(filter, list); }
		public bool IsDescendant(INNode node, int depth) { return m_Children.IsDescendant(node, depth); }
		public int DescendantsCount(INFilter filter, int depth) { return m_Children.DescendantsCount(filter, depth); }
		public NNodeList Descendants(INFilter filter, int depth) { return m_Children.Descendants(filter, depth); }
		public void AccumulateDescendants(INFilter filter, int depth, NNodeList list) { m_Children.AccumulateDescendants(filter, depth, list); }
		public NNodeEnumerator GetEnumerator(INFilter filter) { return m_Children.GetEnumerator(filter); }
		public IEnumerator GetEnumerator() { return m_Children.GetEnumerator(); }
		public void AddChild(INNode node) { m_Children.AddChild(node); }
		public void InsertChild(int index, INNode node) { m_Children.InsertChild(index, node); }
		public bool CanInsertChild(int index, INNode node) { return m_Children.CanInsertChild(index, node); }
		public void RemoveChild(INNode node) { m_Children.RemoveChild(node); }
		public void RemoveChildAt(int index) { m_Children.RemoveChildAt(index); }
		public void RemoveAllChildren() { m_Children.RemoveAllChildren(); }
		public bool CanRemoveChild(INNode node) { return m_Children.CanRemoveChild(node); }
		public INElement GetChildFromId(int id) { return m_Children.GetChildFromId(id); }
		public INElement GetChildFromUniqueId(Guid uid) { return m_Children.GetChildFromUniqueId(uid); }
		public INElement GetDescendantFromId(int id, int depth) { return m_Children.GetDescendantFromId(id, depth); }
		public INElement GetDescendantFromUniqueId(Guid uid, int depth) { return m_Children.GetDescendantFromUniqueId(uid, depth); }

		internal NElementCompositeImpl m_Children = new NElementCompositeImpl();
	}
	#endregion

	#region TDocument
	/// <summary>
	/// The root: element index, history service and node event sink.
	/// </summary>
	public class TDocument : TGroup, INDocument
	{
		public TDocument() : base("Document")
		{
			m_Services.AddService(new THistoryService(this));
			m_Services.AddService(new NNodeEventSinkService());
			m_Services.UpdateReferences(this);
			UpdateReferences(null);
		}

		public NElementHistoryService History
		{
			get { return (NElementHistoryService)GetServiceOfType(typeof(NElementHistoryService)); }
		}
		public NNodeEventSinkService EventSinkService
		{
			get { return (NNodeEventSinkService)GetServiceOfType(typeof(NNodeEventSinkService)); }
		}
		public NElementIndex Index
		{
			get { return m_Index; }
		}

		public override object ProvideReference(Type referenceType)
		{
			if (referenceType.IsInstanceOfType(this))
				return this;
			object service = m_Services.GetServiceOfType(referenceType);
			return service != null ? service : base.ProvideReference(referenceType);
		}
		public INService GetServiceOfType(Type serviceType) { return m_Services.GetServiceOfType(serviceType); }
		public INElement GetElementFromId(int id) { return m_Index.GetElementFromId(id); }
		public INElement GetElementFromUniqueId(Guid uid) { return m_Index.GetElementFromUniqueId(uid); }
		public void RegisterElement(INElement element) { m_Index.RegisterElement(element); }
		public void UnregisterElement(INElement element) { m_Index.UnregisterElement(element); }

		NElementIndex m_Index = new NElementIndex();
		NServiceManager m_Services = new NServiceManager();
	}
	#endregion

	#region THistoryService
	/// <summary>
	/// History service of a TDocument: finds the document and its registered elements.
	/// </summary>
	public class THistoryService : NElementHistoryService
	{
		public THistoryService(TDocument document)
		{
			m_Document = document;
		}
		public override INElement GetElementFromUniqueId(Guid uid)
		{
			return uid == m_Document.UniqueId ? m_Document : m_Document.GetElementFromUniqueId(uid);
		}

		TDocument m_Document;
	}
	#endregion
}
