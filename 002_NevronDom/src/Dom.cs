using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using Nevron.Utility;

namespace Nevron.Dom
{
	#region NNodeTreeAttributeConverter
	/// <summary>
	/// Converts all attributes of a node tree.
	/// </summary>
	public class NNodeTreeAttributeConverter : NCompositeConverter
	{
		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		public NNodeTreeAttributeConverter()
		{
			// Both filters start as pass-all, and the setters reject null. Convert therefore
			// always has filters to hand to the enumerator.
			m_NodeFilter = new NTrueFilter();
			m_AttributeFilter = new NTrueFilter();
			
			// License Check
			NLicenseManager.Instance.GenericProduct.RequestTypeInstantiationPermission
				(
					typeof(NNodeTreeAttributeConverter),
					PlatformType.NetIndependent,
					EditionType.NonDistributable
				);
		}

		#endregion


		#region Properties

		/// <summary>
		/// Gets or sets a filter that will be used to limit the nodes to which the attribute transformation will be applied.
		/// </summary>
		public INFilter NodeFilter
		{
			get
			{
				return m_NodeFilter;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException();

				m_NodeFilter = value;
			}
		}
		/// <summary>
		/// Gets or sets a filter that will be used to limit the enumeration of the converted attributes.
		/// </summary>
		public INFilter AttributeFilter
		{
			get
			{
				return m_AttributeFilter;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException();

				m_AttributeFilter = value;
			}
		}

		#endregion
		
		#region Overrides

		/// <summary>
		/// Converts a style attribute tree of an element tree.
		/// </summary>
		/// <param name="obj">Object for conversion.</param>
		/// <returns>The converted object.</returns>
		public override object Convert(object obj)
		{
			// Convert the object
			INElementContainer container = obj as INElementContainer;
			if (container == null)
				return obj;

			// Get all attributes of that node and all of its node children,
			// and convert them using the local converter list.
			NNodeTreeAttributeEnumerator attributeEnumerator = new NNodeTreeAttributeEnumerator
				(
					container,
					m_NodeFilter,
					-1,
					TreeTraversalOrder.BreadthFirst,
					m_AttributeFilter,
					-1
				);

			while (attributeEnumerator.MoveNext())
			{
				// Get the next attribute
				INAttribute oldAttribute = (INAttribute)attributeEnumerator.Current;

				// Convert it
				INAttribute newAttribute = base.Convert(oldAttribute) as INAttribute;

				// If we have a new attribute, set it
				if (newAttribute != oldAttribute)
				{
					// The replacement goes into the old attribute's container under the old
					// attribute's name, so it takes the same slot. Attributes that have no
					// container are left as they are.
					INAttributeContainer attributeContainer = oldAttribute.AttributeContainer;
					if (attributeContainer != null)
					{
						string attributeName = attributeContainer.GetAttributeName(oldAttribute);
						attributeContainer.SetAttributeByName(attributeName, newAttribute);
					}
				}
			}

			return obj;
		}

		#endregion


		#region Fields

		private INFilter m_NodeFilter;
		private INFilter m_AttributeFilter;

		#endregion
	}

	#endregion
}

namespace Nevron.Dom
{
	#region NAttribute
	/// <summary>
	/// A non-visual element in a node tree that cannot have children.
	/// </summary>
	[Serializable]
	public abstract class NAttribute : INReferenceHolder, INReferenceProvider, INAttribute, ICloneable, INHistoryStateCallback
	{
		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public NAttribute()
		{
			// No provider is set until UpdateReferences runs. Until then the history service,
			// container and observer stay null, and every history and notification call does
			// nothing.
			m_Provider = null;
		}
		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source"></param>
		public NAttribute(NAttribute source)
		{
			// The provider is never copied. A copied attribute must get its own UpdateReferences
			// call before it takes part in history or notifications.
			m_Provider = null;
		}

		#endregion

		#region ICloneable Implementation

		/// <summary>
		/// Creates a deep clone of this instance.
		/// </summary>
		/// <returns>Returns a deep clone of this instance.</returns>
		public virtual object Clone()
		{
			return NReflector.DeepClone(this);
		}

		#endregion

		#region INReferenceProvider Implementation

		/// <summary>
		/// A type may provide given references.
		/// </summary>
		/// <param name="parentType">The parent type</param>
		/// <returns>An object of that type or the required type</returns>
		public virtual object ProvideReference(Type parentType)
		{
			// Provide a reference to yourself
			if (parentType.IsInstanceOfType(this))
				return this;

			if (m_Provider != null)
				return m_Provider.ProvideReference(parentType);
			else
				return null;
		}

		#endregion

		#region INReferenceReceiver Implementation

		/// <summary>
		/// Updates the references of a reference holder.
		/// </summary>
		/// <param name="provider">A type that will provide its references.</param>
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			// Set internal reference
			m_Provider = provider;

			// Get the needed references
			if (provider != null)
			{
				// History service
				m_HistoryService = provider.ProvideReference(typeof(NElementHistoryService)) as NElementHistoryService;
				
				// Attribute container
				m_AttributeContainer = provider.ProvideReference(typeof(INAttributeContainer)) as INAttributeContainer;

				// Attribute observer
				m_AttributeObserver = provider.ProvideReference(typeof(INAttributeObserver)) as INAttributeObserver;
			}
			else
			{
				// Null out the references if they are refering to outside objects
				m_HistoryService = null;
				m_AttributeContainer = null;
				m_AttributeObserver = null;
			}

			// If we are an attribute container, process the attributes
			INAttributeContainer attributeContainer = this as INAttributeContainer;
			if (attributeContainer != null)
			{
				// Update the reference holder attributes
				NAttributeList attributes = attributeContainer.Attributes;
				if (attributes != null)
				{
					for (int i = 0; i < attributes.Count; i++)
					{
						INReferenceHolder holder = attributes[i] as INReferenceHolder;
						// Each child gets this attribute as its provider, so its container and
						// owner lookups walk up through the attribute tree.
						if (holder != null)
							holder.UpdateReferences(this);
					}
				}
			}

		}

		/// <summary>
		/// Creates non serialized objects.
		/// </summary>
		public virtual void CreateNonSerializedObjects()
		{
			NReflector.CreateNonSerializedObjects(this);
		}

		/// <summary>
		/// Gets the reference provider of this instance.
		/// </summary>
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the name of this attribute.
		/// </summary>
		[BrowsableAttribute(false)]
		[XmlIgnore]
		public string AttributeName
		{
			get
			{
				INAttributeContainer attributeContainer = this.AttributeContainer;
				if (attributeContainer == null)
					return "";

				return attributeContainer.GetAttributeName(this);
			}
		}

		/// <summary>
		/// Gets the full path of this attribute.
		/// </summary>
		[XmlIgnore]
		[BrowsableAttribute(false)]
		public string FullAttributeName
		{
			get
			{
				// Names are joined with dots up the chain of attribute containers. For example,
				// attribute "Color" inside an attribute "Fill" gives "Fill.Color". An attribute
				// with no container gives "".
				string attributeName = this.AttributeName;
				INAttribute attribute = this.AttributeContainer as INAttribute;
				if (attribute == null)
					return attributeName;
				return attribute.FullAttributeName + "." + attributeName;
			}
		}

		/// <summary>
		/// Gets the attribute container of this attribute.
		/// </summary>
		[XmlIgnore]
		[BrowsableAttribute(false)]
		public INAttributeContainer AttributeContainer
		{
			get
			{
				return m_AttributeContainer;
			}
		}

		#endregion
		#region INHistoryStateCallback Implementation

		/// <summary>
		/// Called when an element is about to change its state as a result of a history operation.
		///	</summary>
		/// <param name="hint">
		/// A hint about the state change.
		/// </param>
		public virtual void OnStateChangingFromHistory(string hint)
		{
		}

		/// <summary>
		/// Called when an element just changed its state as a result of a history operation.
		///	</summary>
		/// <param name="hint">
		/// A hint about the state change.
		/// </param>
		public virtual void OnStateChangedFromHistory(string hint)
		{
			// Update the references
			NReflector.UpdateReferences(this, m_Provider);
		}

		#endregion
		#region Properties

		/// <summary>
		/// Gets a reference to the NElementHistoryService historyService service.
		/// </summary>
		[BrowsableAttribute(false)]
		[XmlIgnore]
		public NElementHistoryService HistoryService
		{
			get
			{
				return m_HistoryService;
			}
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets the INAttributeObserver of this element.
		/// </summary>
		[XmlIgnore]
		[BrowsableAttribute(false)]
		public INAttributeObserver AttributeObserver
		{
			get
			{
				return m_AttributeObserver;
			}
		}

		/// <summary>
		/// Gets the owner element of this attribute.
		/// </summary>
		[BrowsableAttribute(false)]
		[XmlIgnore]
		public INElement OwnerElement
		{
			get
			{
				if (m_Provider == null)
					return null;

				// The owner is looked up on each read and is not cached, so it follows whatever
				// provider is current.
				return m_Provider.ProvideReference(typeof(INElement)) as INElement;
			}
		}

		#endregion

		#region Implementation

		/// <summary>
		/// Called just before a property of this element is changed.
		/// </summary>
		/// <param name="propertyName">The name of the property that is about to be changed.</param>
		/// <param name="newValue">The new property value that is about to be set.</param>
		/// <returns>
		/// True to allow the change, false to cancel it.
		/// </returns>
		protected virtual bool OnPropertyChanging(string propertyName, object newValue)
		{
			INAttributeObserver observer = this.AttributeObserver;
			// With no observer, changes are always allowed and no notification is sent.
			if (observer != null)
				return observer.OnAttributePropertyChanging(this.FullAttributeName, propertyName, newValue);

			return true;
		}
		/// <summary>
		/// Called after a property of this element is changed.
		/// </summary>
		/// <param name="propertyName">The name of the property that was changed.</param>
		protected virtual void OnPropertyChanged(string propertyName)
		{
			INAttributeObserver observer = this.AttributeObserver;
			if (observer != null)
				observer.OnAttributePropertyChanged(this.FullAttributeName, propertyName);
		}
		/// <summary>
		/// Called by a style provider when its internal state is modifed.
		/// </summary>
		protected virtual void OnChanged()
		{
			INAttributeObserver observer = this.AttributeObserver;
			if (observer != null)
				observer.OnAttributeChanged(FullAttributeName);
		}

		#endregion

		#region Transaction Processing

		/// <summary>
		/// Starts a transaction.
		/// </summary>
		/// <param name="description">Transaction description</param>
		protected virtual void StartTransaction(string description)
		{
			if (m_HistoryService != null)
				m_HistoryService.StartTransaction(description);
		}
		/// <summary>
		/// Commits a transaction.
		/// </summary>
		/// <returns>True, if the transaction contained changes otherwise false.</returns>
		protected virtual bool Commit()
		{
			if (m_HistoryService != null)
				return m_HistoryService.Commit();
			else
				return false;
		}
		/// <summary>
		/// Rolls back a transaction.
		/// </summary>
		protected virtual void Rollback()
		{
			if (m_HistoryService != null)
				m_HistoryService.Rollback();
		}
		/// <summary>
		/// Records an operation.
		/// </summary>
		/// <param name="operation">Operation to record.</param>
		protected virtual void RecordOperation(NOperation operation)
		{
			if (m_HistoryService != null)
				m_HistoryService.RecordOperation(operation);
		}

		/// <summary>
		/// Records a property change for undo / redo.
		/// </summary>
		/// <param name="propertyName">Name of the property.</param>
		protected virtual void RecordProperty(string propertyName)
		{
			// Without a history service or an owner element, nothing is recorded. This applies to
			// any attribute that is not attached to an element.
			if (m_HistoryService == null)
				return;

			// Get the owner element of this attribute
			INElement owner = this.OwnerElement;
			if (owner == null)
				return;

			// Get the owner element attribute name
			string attributeName = this.FullAttributeName;

			// Prepare the description
			string description = string.Format(NFR.HistoryFormatAttributePropertyChange, propertyName, attributeName);
			
			// Record the change
			m_HistoryService.RecordAttributePropertyChange(description, owner, attributeName, propertyName);
		}
		/// <summary>
		/// Starts recording of a property relative to a given history element.
		/// </summary>
		/// <param name="propertyName">Name of the property that is about to be recorded.</param>
		protected virtual void StartProperty(string propertyName)
		{
			// The change is recorded first and the history service is paused afterwards, so the
			// record itself is kept. Each call must be paired with EndProperty, which resumes the
			// service.
			RecordProperty(propertyName);

			if (m_HistoryService != null)
				m_HistoryService.Pause();
		}
		/// <summary>
		/// Ends recording of a property.
		/// </summary>
		protected virtual void EndProperty()
		{
			if (m_HistoryService != null)
				m_HistoryService.Resume();
		}
		/// <summary>
		/// Records a state change for undo / redo.
		/// </summary>
		/// <param name="description">Description of the state change.</param>
		/// <param name="hint">A hint on the state.</param>
		protected virtual void RecordState(string description, string hint)
		{
			// This has the same no-op rules as RecordProperty: nothing is recorded without a
			// history service or an owner element.
			if (m_HistoryService == null)
				return;

			// Get the owner element of this attribute
			INElement owner = this.OwnerElement;
			if (owner == null)
				return;

			// Get the owner element attribute name
			string attributeName = this.FullAttributeName;

			// Record the state change
			m_HistoryService.RecordAttributeStateChange(description, owner, attributeName, hint);
		}
		/// <summary>
		/// Records a state change for undo / redo.
		/// </summary>
		/// <param name="description">Description of the state change.</param>
		/// <param name="fields">Fields that should not be cloned.</param>
		/// <param name="hint">A hint on the state.</param>
		protected virtual void RecordState(string description, string[] fields, string hint)
		{
			if (m_HistoryService == null)
				return;

			// Get the owner element of this attribute
			INElement owner = this.OwnerElement;
			if (owner == null)
				return;

			// Get the owner element attribute name
			string attributeName = this.FullAttributeName;

			// Record the state change
			m_HistoryService.RecordAttributeStateChange(description, owner, attributeName, fields, hint);
		}
		/// <summary>
		/// Pauses the history service, if available.
		/// </summary>
		protected virtual void PauseHistoryService()
		{
			if (m_HistoryService != null)
				m_HistoryService.Pause();
		}
		/// <summary>
		/// Resumes the history service, if available.
		/// </summary>
		protected virtual void ResumeHistoryService()
		{
			if (m_HistoryService != null)
				m_HistoryService.Resume();
		}

		#endregion
		#region Fields

		[NReferenceField]
		[NonSerialized]
		internal NElementHistoryService m_HistoryService = null;
		[NReferenceField]
		[NonSerialized]
		internal INAttributeObserver m_AttributeObserver = null;

		[NonSerialized]
		[NReferenceField]
		[XmlIgnore]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public INReferenceProvider m_Provider;
		[NReferenceField]
		[NonSerialized]
		internal INAttributeContainer m_AttributeContainer;

		#endregion
	}
	#endregion

	#region NValueFormatter
	/// <summary>
	/// An abstract base class for all attributes that format a given object.
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[XmlInclude(typeof(NNumericValueFormatter))]
	[XmlInclude(typeof(NDateTimeValueFormatter))]
	[Serializable]
	public abstract class NValueFormatter : NAttribute, INValueFormatter, ICloneable
	{
		#region Constructor

		/// <summary>
		/// The Default Constructor
		/// </summary>
		public NValueFormatter()
		{
			// Initialize fields
			m_CultureInfo     = CultureInfo.CurrentCulture;
			m_sFormatSpecifier = "";
		}

		#endregion

		#region Abstract Methods

		public abstract string FormatValue(object value);

		#endregion

		#region Public Properties

		protected CultureInfo m_CultureInfo;
		/// <summary>
		/// Gets or sets the culture info, used for localization when formatting values.
		/// </summary>
		[CategoryAttribute("General")]
		[XmlIgnore]
		[Description("Allows you to localize the value formatting for a specific language and region.")]
		public CultureInfo CultureInfo
		{
			get
			{
				return m_CultureInfo;
			}
			set
			{
				m_CultureInfo = value;
			}
		}
		/// <summary>
		/// For internal use only.
		/// </summary>
		[XmlAttribute("CultureInfoLCID")]
		[BrowsableAttribute(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public string CultureInfoLCIDXML
		{
			get
			{
				// The culture is serialized as its numeric LCID. The setter builds a new
				// CultureInfo from that number, so a value that is not an integer throws.
				return m_CultureInfo.LCID.ToString();
			}
			set
			{
				m_CultureInfo = new CultureInfo(System.Convert.ToInt32(value));
			}
		}

		/// <summary>
		/// Gets or sets the format specifier.
		/// </summary>
		[DescriptionAttribute("Specifies a format string.")]
		[XmlAttribute]
		[CategoryAttribute("General")]
		public string FormatSpecifier
		{
			get
			{
				return m_sFormatSpecifier;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException();

				m_sFormatSpecifier = value;
			}
		}

		#endregion
		#region Fields

		/// <summary>
		/// A format specifier string.
		/// </summary>
		protected string m_sFormatSpecifier;

		#endregion
	}
	#endregion

	#region NDateTimeValueFormatter
	/// <summary>
	/// An attribute used to format Date Time values.
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Serializable]
	public class NDateTimeValueFormatter : NValueFormatter
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NDateTimeValueFormatter()
		{
		}
		/// <summary>
		/// Constructor initializing objects with the supplied format specifier.
		/// </summary>
		/// <param name="sFormatSpecifier"></param>
		public NDateTimeValueFormatter(string sFormatSpecifier)
		{
			if (sFormatSpecifier == null)
				throw new ArgumentNullException();

			m_sFormatSpecifier = sFormatSpecifier;
		}
		/// <summary>
		/// Constructor initializing objects with the supplied format specifier.
		/// </summary>
		/// <param name="format"></param>
		public NDateTimeValueFormatter(DateTimeValueFormat format)
		{
			switch (format)
			{
				case DateTimeValueFormat.DateOnly:
					m_sFormatSpecifier = "d";
					break;

				case DateTimeValueFormat.LongDate:
					m_sFormatSpecifier = "D";
					break;

				case DateTimeValueFormat.TimeOnly:
					m_sFormatSpecifier = "t";
					break;

				case DateTimeValueFormat.DateTime:
					m_sFormatSpecifier = "f";
					break;
			}
		}

		#endregion

		#region ICloneable implementation

		/// <summary>
		/// Creates a clone of this instance.
		/// </summary>
		/// <returns>A clone of this object.</returns>
		public override object Clone()
		{
			// Clone the basic properties
			NDateTimeValueFormatter newFormatter =  new NDateTimeValueFormatter();
			// The culture is copied, so later changes to one formatter's culture do not affect the
			// clone.
			newFormatter.m_CultureInfo       = (CultureInfo)m_CultureInfo.Clone();
			newFormatter.m_sFormatSpecifier = (string)m_sFormatSpecifier.Clone();

			return newFormatter;
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Formats the supplied value.
		/// </summary>
		/// <param name="value">The value that will be formatted.</param>
		/// <returns></returns>
		public override string FormatValue(object value)
		{
			// A DateTime is formatted as is. Other values are read as a double and taken as an OLE
			// Automation date. For example, 0 gives 30 December 1899 and 1.5 gives 31 December 1899 at noon.
			DateTime dt = value is DateTime ? (DateTime)value : DateTime.FromOADate(((IConvertible)value).ToDouble(CultureInfo.CurrentCulture.NumberFormat));

			// The format specifier and the culture apply only to the text output. Reading the
			// number always uses the current culture.
			return dt.ToString(m_sFormatSpecifier, m_CultureInfo);
		}

		#endregion
	}
	#endregion

	#region NNumericValueFormatter
	/// <summary>
	/// An attribute used to format Numeric values.
	/// </summary>
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Serializable]
	public class NNumericValueFormatter : NValueFormatter
	{
		#region Constructors
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NNumericValueFormatter()
		{
		}
		/// <summary>
		/// Constructor initializing objects with the supplied format specifier.
		/// </summary>
		/// <param name="sFormatSpecifier"></param>
		public NNumericValueFormatter(string sFormatSpecifier)
		{
			if (sFormatSpecifier == null)
				throw new ArgumentNullException();

			m_sFormatSpecifier = sFormatSpecifier;
		}
		/// <summary>
		/// Constructor initializing objects with the supplied format specifier.
		/// </summary>
		/// <param name="format"></param>
		public NNumericValueFormatter(NumericValueFormat format)
		{
			switch (format)
			{
				case NumericValueFormat.General:
					m_sFormatSpecifier = "G";
					break;

				case NumericValueFormat.Currency:
					m_sFormatSpecifier = "C";
					break;

				case NumericValueFormat.Exponential:
					m_sFormatSpecifier = "E";
					break;

				case NumericValueFormat.Percent:
					m_sFormatSpecifier = "P";
					break;
			}
		}

		#endregion

		#region ICloneable implementation

		/// <summary>
		/// Creates a clone of this instance.
		/// </summary>
		/// <returns>A clone of this object.</returns>
		public override object Clone()
		{
			// Clone the basic properties
			NNumericValueFormatter newFormatter =  new NNumericValueFormatter();
			newFormatter.m_CultureInfo       = (CultureInfo)m_CultureInfo.Clone();
			newFormatter.m_sFormatSpecifier = (string)m_sFormatSpecifier.Clone();

			return newFormatter;
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Formats the supplied value.
		/// </summary>
		/// <param name="obj">The object that will be formatted.</param>
		/// <returns></returns>
		public override string FormatValue(object obj)
		{
			// The input is read with the current culture's number format, and the output uses
			// m_CultureInfo. The two can differ, for example when reading 1.5 and writing "1,50"
			// under a comma-decimal culture.
			double dValue = ((IConvertible)obj).ToDouble(CultureInfo.CurrentCulture.NumberFormat);
			return dValue.ToString(m_sFormatSpecifier, m_CultureInfo);
		}

		#endregion
	}

	#endregion
}

namespace Nevron.Dom
{
	#region NForwardAttributeIterator
	/// <summary>
	/// An iterator that iterates attributes in forward order.
	/// </summary>
	public class NForwardAttributeIterator : INIterator
	{
		#region Constructors

		/// <summary>
		/// A default constructor
		/// </summary>
		/// <param name="root">The root object of this iterator.</param>
		public NForwardAttributeIterator(object root)
		{
			m_RootObject = root;
			// The stack starts empty. Items come out only after Reset or after RootObject is set.
			m_AttributesToProcess = new Stack();
		}

		#endregion

		#region INIterator Implementation

		/// <summary>
		/// Gets the root object of this iterator.
		/// </summary>
		public object RootObject
		{
			get
			{
				return m_RootObject;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException();

				m_RootObject = value;
				Reset();
			}
		}

		/// <summary>
		/// Resetes the enumerator.
		/// </summary>
		public virtual void Reset()
		{
			// Clear all objects
			m_AttributesToProcess.Clear();

			// Push the root object
			PushObject(m_RootObject);
		}

		/// <summary>
		/// Moves to the next element.
		/// </summary>
		/// <returns>The current element or null if there is no more elements to iterate.</returns>
		public virtual object MoveNext()
		{
			if (m_AttributesToProcess.Count == 0)
				return null;

			// The traversal is depth-first. A popped item's children are pushed above the
			// remaining items, so they are visited before its siblings.
			object current = (object)m_AttributesToProcess.Pop();

			INAttributeContainer containerCache = current as INAttributeContainer;
			if (containerCache != null)
				AddAttributes(containerCache.Attributes);

			INIndexedAttributeContainer indexedContainerCache = current as INIndexedAttributeContainer;
			if (indexedContainerCache != null)
			{
				int iCount = indexedContainerCache.GetAttributesCount();
				for (int i = iCount - 1; i >= 0; i--)
					AddAttributes(indexedContainerCache.GetAttributesAt(i));
			}

			return current;
		}

		#endregion
		#region Implementation

		/// <summary>
		/// Pushes an object on the iterator stack.
		/// </summary>
		/// <param name="obj"></param>
		protected void PushObject(object obj)
		{
			INAttributeContainer containerCache = obj as INAttributeContainer;
			if (containerCache != null)
				AddAttributes(containerCache.Attributes);

			INIndexedAttributeContainer indexedContainerCache = obj as INIndexedAttributeContainer;
			if (indexedContainerCache != null)
			{
				int iCount = indexedContainerCache.GetAttributesCount();
				for (int i = iCount - 1; i >= 0; i--)
					AddAttributes(indexedContainerCache.GetAttributesAt(i));
			}
		}
		/// <summary>
		/// Adds the attributes on the supplied attributes list to the iterator stack.
		/// </summary>
		/// <param name="attributes"></param>
		protected void AddAttributes(NAttributeList attributes)
		{
			if (attributes == null)
				return;

			int iCount = attributes.Count;
			// Items are pushed in reverse list order, so a container's attributes are returned
			// first-to-last.
			for (int i = iCount - 1; i >= 0; i--)
			{
				// Null attributes are never pushed, so a null return from MoveNext always means
				// the iteration is over.
				if (attributes[i] != null)
					m_AttributesToProcess.Push(attributes[i]);
			}
		}

		#endregion
		#region Fields

		protected object m_RootObject;
		protected Stack m_AttributesToProcess;

		#endregion
	}
	#endregion
	#region NPropertyBag
	/// <summary>
	/// Base class for internal property storage.
	/// </summary>
	public abstract class NPropertyBag
	{
		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		public NPropertyBag()
		{
			// Create the hashtable
			bag = new Hashtable();
		}

		#endregion

		#region Implementation

		/// <summary>
		/// Gets an indication whether a given value was overriden.
		/// </summary>
		/// <param name="hashCode">The hash code of the property.</param>
		/// <returns>An indipation whether the value is overriden.</returns>
		protected bool Contains(int hashCode)
		{
			// Contains tells a value stored as null apart from a property that was never set.
			// GetValue returns null in both cases.
			return bag.ContainsKey(hashCode);
		}

		/// <summary>
		/// Gets a local property value by its hash code.
		/// </summary>
		/// <param name="hashCode">The hash code of the property.</param>
		/// <returns>The object value.</returns>
		protected object GetValue(int hashCode)
		{
			return bag[hashCode];
		}

		/// <summary>
		/// Sets a local property value.
		/// </summary>
		/// <param name="hashCode">The hash code of the property.</param>
		/// <param name="value">The value to set.</param>
		protected void SetValue(int hashCode, object value)
		{
			bag[hashCode] = value;
		}

		/// <summary>
		/// Removes a property with a hash code.
		/// </summary>
		/// <param name="hashCode">The hash code of the property.</param>
		protected void Remove(int hashCode)
		{
			bag.Remove(hashCode);
		}

		#endregion
		#region Fields

		internal Hashtable bag;

		#endregion
	}
	#endregion

	#region NAttributeList
	/// <summary>
	/// The attribute list class is the data storage for all INAttributeContainer implementors.
	/// </summary>
	public class NAttributeList : NList
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NAttributeList() : base()
		{}

		/// <summary>
		/// Constructor
		/// </summary>
		public NAttributeList(INAttribute attribute) : base()
		{
			m_Data.Add(attribute);
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public NAttributeList(ArrayList array) : base ()
		{
			this.AddRange(array);
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public NAttributeList(ICollection collection) : base ()
		{
			this.AddRange(collection);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Adds an attribute to the collection
		/// </summary>
		/// <param name="value">A reference to the attribute to add</param>
		/// <returns>Returns a 0-based index</returns>
		public int Add(INAttribute value){ return m_Data.Add(value);}
		/// <summary>
		/// Adds a collection of attributes to the collection
		/// </summary>
		/// <param name="value">An array of INAttribute to add to the collection</param>
		public void AddRange(INAttribute[] value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Adds a collection of attributes to the collection
		/// </summary>
		/// <param name="value">A NAttributeList instance to add to the collection</param>
		public void AddRange(NAttributeList value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value.m_Data);
		}
		/// <summary>
		/// Adds a collection of INAttribute-implementing objects to the collection
		/// </summary>
		/// <param name="value">A reference to the collection to add</param>
		public void AddRange(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Ensure that all items implement INAttribute
			while (enumerator.MoveNext())
			{
				if (!(enumerator.Current is INAttribute))
					throw new Exception("All elements of the specified collection must be of type INAttribute");
			}

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Determines if a given attribute is in the list
		/// </summary>
		/// <param name="value">A reference to the attribute</param>
		/// <returns>True or false</returns>
		public bool Contains(INAttribute value) {return m_Data.Contains(value);}
		/// <summary>
		/// Copies the collection elements to an array
		/// </summary>
		/// <param name="array">An array as destination</param>
		/// <param name="index">A 0 based start index</param>
		public void CopyTo(INAttribute[] array, int index) { m_Data.CopyTo(array, index);}
		/// <summary>
		/// Retrieves a 0 based index of the supplied attribute in the collection.
		/// </summary>
		/// <param name="value">A reference attribute</param>
		/// <returns>Returns a 0-based Index</returns>
		public int IndexOf(INAttribute value) {return m_Data.IndexOf(value);}
		/// <summary>
		/// Inserts an attribute in the collection at a given 0-based position
		/// </summary>
		/// <param name="index">A 0 based index</param>
		/// <param name="value">An attribute</param>
		public void Insert(int index, INAttribute value) {m_Data.Insert(index, value);}
		/// <summary>
		/// Removes a given attribute from the list if it exists
		/// </summary>
		/// <param name="value">A reference to what is to be removed</param>
		public void Remove(INAttribute value){ m_Data.Remove(value);}
		/// <summary>
		/// Creates a shallow copy of this instance.
		/// </summary>
		/// <returns>A shallow copy of this instance.</returns>
		public override object Clone()
		{
			NAttributeList newList = new NAttributeList();
			// This is a shallow copy: both lists share the same attribute instances.
			newList.m_Data.AddRange(this.m_Data);

			return newList;
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets an element at a given position.
		/// </summary>
		public INAttribute this[int index]
		{
			get
			{
				return (INAttribute)m_Data[index];
			}
			set
			{
				m_Data[index] = value;
			}
		}
		#endregion
	}

	#endregion

	#region NDelegateStorage
	/// <summary>
	/// Stores delegates in a key-indexable manner.
	/// </summary>
	public class NDelegateStorage
	{
		#region Constructor

		/// <summary>
		/// Default Constructor
		/// </summary>
		public NDelegateStorage()
		{
			// Initialize the storage
			m_Storage = new Hashtable();
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Gets a delegate associated with a key.
		/// </summary>
		/// <param name="key">Delegate key</param>
		/// <returns>Returns null if there is no delegate with the supplied key.</returns>
		public virtual Delegate GetDelegate(int key)
		{
			return m_Storage[key] as Delegate;
		}
		/// <summary>
		/// Determines whether there is a delegate under the provided key.
		/// </summary>
		/// <param name="key">Delegate key that will be checked.</param>
		/// <returns>Returns true if there is a delegate under the provided key, otherwise false.</returns>
		public virtual bool Contains(int key)
		{
			return m_Storage.Contains(key);
		}
		/// <summary>
		/// Clears all delegates.
		/// </summary>
		public virtual void Clear()
		{
			m_Storage.Clear();
		}

		#endregion

		#region Virtual Methods

		/// <summary>
		/// Adds a delegate that will be associated with a given key.
		/// </summary>
		/// <param name="key">Key for the association</param>
		/// <param name="delegateToAdd">Delegate to add</param>
		public virtual void AddDelegate(int key, Delegate delegateToAdd)
		{
			if (delegateToAdd == null)
				throw new ArgumentNullException("delegateToAdd");

			// If the key is not associated with any delegate - associate it
			if (!m_Storage.ContainsKey(key))
			{
				// The first delegate for a key is stored as is. Later ones are combined, so adding
				// the same handler twice makes it run twice.
				m_Storage.Add(key, delegateToAdd);
			}
			// If the key is already associated with a delegate - combine it with the added delegate
			else
			{
				// Get the current delegate
				Delegate delegateCurrent = m_Storage[key] as Delegate;

				// If the delegate is null - use the new one
				if (delegateCurrent == null)
				{
					m_Storage[key] = delegateToAdd;
				}
				else
				{
					// Combine with the local delegate
					m_Storage[key] = Delegate.Combine(delegateCurrent, delegateToAdd);
				}
			}
		}
			
		/// <summary>
		/// Removes a delegate from the storage.
		/// </summary>
		/// <param name="key">The key associated with the delegate.</param>
		/// <param name="delegateToRemove">Delegate to remove</param>
		public virtual void RemoveDelegate(int key, Delegate delegateToRemove)
		{
			if (delegateToRemove == null)
				throw new ArgumentNullException("delegateToRemove");

			// If the key is not associated with any delegate - return
			if (!m_Storage.ContainsKey(key))
				return;
			
			// Get the local delegate
			Delegate delegateLocal = m_Storage[key] as Delegate;

			// If the delegate is present - remove the delegate from it
			if (delegateLocal != null)
				delegateLocal = Delegate.Remove(delegateLocal, delegateToRemove);

			// If the combined delegate is null, remove the entry with the given key
			if (delegateLocal == null)
				m_Storage.Remove(key);
			// Otherwise store the combined delegate
			else
				m_Storage[key] = delegateLocal;
		}
		/// <summary>
		/// Determines whether there are delegates in the storage.
		/// </summary>
		/// <returns>True if there are no delegates otherwise false.</returns>
		public virtual bool IsEmpty()
		{
			return m_Storage.Count == 0;
		}

		#endregion

		#region Fields

		private Hashtable m_Storage;

		#endregion
	}
	#endregion

	#region NElementList
	/// <summary>
	/// The element list data storage of the INElementContainer implementor.
	/// </summary>
	public class NElementList : NList
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NElementList() : base()
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public NElementList(ArrayList array) : base ()
		{
			this.AddRange(array);
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public NElementList(ICollection collection) : base ()
		{
			this.AddRange(collection);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Adds an element to the collection.
		/// </summary>
		/// <param name="value">A reference to the element to add.</param>
		/// <returns>Returns a 0-based index.</returns>
		public int Add(INElement value){ return m_Data.Add(value);}
		/// <summary>
		/// Adds a collection of elements to the collection.
		/// </summary>
		/// <param name="value">An array of INElement to add to the collection.</param>
		public void AddRange(INElement[] value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Adds a collection of elements to the collection.
		/// </summary>
		/// <param name="value">A NElementList instance to add to the collection.</param>
		public void AddRange(NElementList value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value.m_Data);
		}
		/// <summary>
		/// Adds a collection of INElement-implementing objects to the collection.
		/// </summary>
		/// <param name="value">A reference to the collection to add.</param>
		public void AddRange(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Ensure that all items implement INElement
			while (enumerator.MoveNext())
			{
				if (!(enumerator.Current is INElement))
					throw new Exception("All elements of the specified collection must implement the INElement interface");
			}

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Determines if a given element is in the list.
		/// </summary>
		/// <param name="value">A reference to the element.</param>
		/// <returns>True or false.</returns>
		public bool Contains(INElement value) {return m_Data.Contains(value);}
		/// <summary>
		/// Copies the collection elements to an array.
		/// </summary>
		/// <param name="array">An array as destination.</param>
		/// <param name="index">A 0 based start index.</param>
		public void CopyTo(INElement[] array, int index) { m_Data.CopyTo(array, index);}
		/// <summary>
		/// Retrieves a 0 based index of the supplied element in the collection.
		/// </summary>
		/// <param name="value">A reference element.</param>
		/// <returns>Returns a 0-based Index.</returns>
		public int IndexOf(INElement value) {return m_Data.IndexOf(value);}
		/// <summary>
		/// Inserts an element in the collection at a given 0-based position.
		/// </summary>
		/// <param name="index">A 0-based index.</param>
		/// <param name="value">An element.</param>
		public void Insert(int index, INElement value) {m_Data.Insert(index, value);}
		/// <summary>
		/// Removes a given element from the list if it exists.
		/// </summary>
		/// <param name="value">A reference to what is to be removed.</param>
		public void Remove(INElement value){ m_Data.Remove(value);}

		/// <summary>
		/// Filters an element list using a supplied filter object.
		/// </summary>
		/// <param name="filter">Filter object to use </param>
		public NElementList Filter(INFilter filter)
		{
			// If no filter is set - return a copy of this list
			if (filter == null)
				return new NElementList(this);

			// Otherwise start creating, filtering and adding elements
			NElementList filteredList = new NElementList();

			// Check each element
			int iCount = m_Data.Count;

			for (int i = 0; i < iCount; i++)
			{
				object obj = (object)m_Data[i];

				// If the element passes the filter add it to the filtered list
				if (filter.Filter(obj))
					filteredList.m_Data.Add(obj);
			}

			return filteredList;
		}

		/// <summary>
		/// Returns the number of elements that will be returned by a call to Filter.
		/// In order not to create new data storage and element list this method exists.
		/// </summary>
		/// <param name="filter">Filter object to use</param>
		public int FilterCount(INFilter filter)
		{
			// If no filter is set - return the whole count
			if (filter == null)
				return (int)m_Data.Count;

			// Otherwise count the elements that pass the filter
			int iFilterCount = 0;

			// Check each element
			int iCount = m_Data.Count;

			// Counting order does not matter. The result equals the Count of Filter(filter) with
			// the same filter.
			for (int i = iCount - 1; i >= 0; i--)
			{
				object obj = (object)m_Data[i];

				// If the element passes the filter count it
				if (filter.Filter(obj))
					iFilterCount++;
			}

			return iFilterCount;
		}
		/// <summary>
		/// Adds an element to the collection if it is not already there.
		///	</summary>
		/// <param name="value"> A reference to the element to add.</param>
		/// <returns> Returns a 0-based index.</returns>
		public int AddNoDublicates(INNode value)
		{
			// If there is already such an element - return
			if (m_Data.Contains(value))
				return -1;

			// If there is no such element - add it
			return m_Data.Add(value);
		}
		/// <summary>
		/// Adds a range of elements to the collection if they are not already contained.
		///	</summary>
		/// <param name="value"> A reference to the collection to add.</param>
		public void AddRangeNoDublicates(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Ensure that the supplied collection type is valid
			while (enumerator.MoveNext())
			{
				if (!(enumerator.Current is INNode))
					throw new Exception("All elements of the specified collection must implement the INNode interface");
			}

			// Add all elements that are not dublicates
			enumerator.Reset();

			while (enumerator.MoveNext())
			{
				// Get the object
				object obj = enumerator.Current;

				// If we don't have it in our storage - add it
				if (!m_Data.Contains(obj))
					m_Data.Add(obj);
			}
		}
		/// <summary>
		/// Sorts the list using the comparer you supply.
		/// </summary>
		/// <param name="comparer"> The comparer that will compare two objects of the current node-list</param>
		public void Sort(IComparer comparer)
		{
			m_Data.Sort(comparer);
		}
		/// <summary>
		/// Returns an typed Array object with a copy of the list
		///	</summary>
		///	<param name="type">The type of the return array.</param>
		///	<returns> An Array of the supplied type containing the stored data.</returns>
		public Array ToArray(Type type)
		{
			return m_Data.ToArray(type);
		}
		/// <summary>
		/// Remove multiple nodes from the list.
		/// </summary>
		/// <param name="value"></param>
		public void RemoveRange(ICollection value)
		{
			if (value == null)
				return;

			// The items are copied first, so this list itself can be passed in without changing it
			// while it is enumerated.
			ArrayList items = new ArrayList(value);
			foreach (object obj in items)
				m_Data.Remove(obj);
		}
		/// <summary>
		/// Determines whether this list intersect with the supplied one.
		/// </summary>
		public bool IntersectsWith(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Determine whether we have an element in the supplied collection
			while (enumerator.MoveNext())
			{
				// The check stops at the first shared element. An empty collection gives false.
				if (m_Data.Contains(enumerator.Current))
					return true;
			}

			return false;
		}
		/// <summary>
		/// Creates a shallow copy of this instance.
		/// </summary>
		/// <returns>A shallow copy of this instance</returns>
		public override object Clone()
		{
			NElementList newList = new NElementList();
			// This is a shallow copy: both lists share the same elements.
			newList.m_Data.AddRange(this.m_Data);

			return newList;
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets a node at a given position.
		/// </summary>
		public INElement this[int index]
		{
			get
			{
				return (INElement)m_Data[index];
			}
			set
			{
				m_Data[index] = value;
			}
		}
		#endregion
	}
	#endregion

	#region NNodeList
	/// <summary>
	/// The node list data storage of the node container implementor.
	/// </summary>
	public class NNodeList : NList
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NNodeList() : base()
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public NNodeList(ArrayList array) : base ()
		{
			this.AddRange(array);
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public NNodeList(ICollection collection) : base ()
		{
			this.AddRange(collection);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Adds an element to the collection.
		/// </summary>
		/// <param name="value">A reference to the new Node. </param>
		/// <returns>Returns a 0-based index.</returns>
		public int Add(INNode value){ return m_Data.Add(value);}
		/// <summary>
		/// Adds a collection of nodes to the collection.
		/// </summary>
		/// <param name="value">A reference to the collection to add. </param>
		public void AddRange(INNode[] value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Adds a collection of nodes to the collection.
		/// </summary>
		/// <param name="value">A reference to a NNodeList instance to add to the collection.</param>
		public void AddRange(NNodeList value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value.m_Data);
		}
		/// <summary>
		/// Adds a collection of INNode-implementing objects to the collection.
		/// </summary>
		/// <param name="value">A reference to the collection to add. </param>
		public void AddRange(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Ensure that all items implement INNode
			while (enumerator.MoveNext())
			{
				if (!(enumerator.Current is INNode))
					throw new Exception("All elements of the specified collection must implement the INNode interface");
			}

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Determines if a given node is in the list.
		/// </summary>
		/// <param name="value">A reference to the node.</param>
		/// <returns>True or false.</returns>
		public bool Contains(INNode value) {return m_Data.Contains(value);}
		/// <summary>
		/// Copies the collection elements to an array.
		/// </summary>
		/// <param name="array">An array as destination.</param>
		/// <param name="index">A 0 based start index.</param>
		public void CopyTo(INNode[] array, int index) { m_Data.CopyTo(array, index);}
		/// <summary>
		/// Retrieves a 0 based index of the supplied node in the collection.
		/// </summary>
		/// <param name="value">A reference node. </param>
		/// <returns>Returns a 0-based Index.</returns>
		public int IndexOf(INNode value) {return m_Data.IndexOf(value);}
		/// <summary>
		/// Inserts a node in the collection at a given 0-based position.
		/// </summary>
		/// <param name="index">A 0-based index.</param>
		/// <param name="value">A node. </param>
		public void Insert(int index, INNode value) {m_Data.Insert(index, value);}
		/// <summary>
		/// Removes a given node from the list if it exists.
		/// </summary>
		/// <param name="value">A reference to what is to be removed.</param>
		public void Remove(INNode value){ m_Data.Remove(value);}

		/// <summary>
		/// Filters a node list using a supplied filter object.
		/// </summary>
		/// <param name="filter">Filter object to use </param>
		public NNodeList Filter(INFilter filter)
		{
			// If no filter is set - return a copy of this list
			if (filter == null)
				return new NNodeList(this);

			// Otherwise start creating, filtering and adding nodes
			NNodeList filteredList = new NNodeList();

			// Check each element
			int iCount = m_Data.Count;

			for (int i = 0; i < iCount; i++)
			{
				object obj = (object)m_Data[i];

				// If the node passes the filter add it to the filtered list
				if (filter.Filter(obj))
					filteredList.m_Data.Add(obj);
			}

			return filteredList;
		}

		/// <summary>
		/// Returns the number of nodes that will be returned by a call to Filter.
		/// In order not to create new data storage and node list this method exists.
		/// </summary>
		/// <param name="filter">Filter object to use</param>
		public int FilterCount(INFilter filter)
		{
			// If no filter is set - return the whole count
			if (filter == null)
				return (int)m_Data.Count;

			// Otherwise count the nodes that pass the filter
			int iFilterCount = 0;

			// Check each element
			int iCount = m_Data.Count;

			// Counting order does not matter. The result equals the Count of Filter(filter) with
			// the same filter.
			for (int i = iCount - 1; i >= 0; i--)
			{
				object obj = (object)m_Data[i];

				// If the node passes the filter count it
				if (filter.Filter(obj))
					iFilterCount++;
			}

			return iFilterCount;
		}

		/// <summary>
		/// Adds an element to the collection if it is not already there.
		///	</summary>
		/// <param name="value"> A reference to the node to add.</param>
		/// <returns> Returns a 0-based index.</returns>
		public int AddNoDublicates(INNode value)
		{
			// If there is already such an element - return
			if (m_Data.Contains(value))
				return -1;

			// If there is no such element - add it
			return m_Data.Add(value);
		}
		/// <summary>
		/// Adds a range of elements to the collection if they are not already there.
		///	</summary>
		/// <param name="value"> A reference to the collection to add</param>
		public void AddRangeNoDublicates(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Ensure that the supplied collection type is valid
			while (enumerator.MoveNext())
			{
				if (!(enumerator.Current is INNode))
					throw new Exception("All elements of the specified collection must implement the INNode interface");
			}

			// Add all elements that are not dublicates
			enumerator.Reset();

			while (enumerator.MoveNext())
			{
				// Get the node
				object obj = enumerator.Current;

				// If we don't have it in our storage - add it
				if (!m_Data.Contains(obj))
					m_Data.Add(obj);
			}
		}
		/// <summary>
		/// Sorts the list using the comparer you supply.
		/// </summary>
		/// <param name="comparer"> The comparer that will compare two objects of the current node-list</param>
		public void Sort(IComparer comparer)
		{
			m_Data.Sort(comparer);
		}
		/// <summary>
		/// Returns an typed Array object with a copy of the list
		///	</summary>
		///	<param name="type">The type of the return array.</param>
		///	<returns> An Array of the supplied type containing the stored data.</returns>
		public Array ToArray(Type type)
		{
			return m_Data.ToArray(type);
		}
		/// <summary>
		/// Remove multiple nodes from the list.
		/// </summary>
		/// <param name="value"></param>
		public void RemoveRange(ICollection value)
		{
			if (value == null)
				return;

			// The items are copied first, so this list itself can be passed in without changing it
			// while it is enumerated.
			ArrayList items = new ArrayList(value);
			foreach (object obj in items)
				m_Data.Remove(obj);
		}
		/// <summary>
		/// Determines whether this list intersect with the supplied one
		/// </summary>
		public bool IntersectsWith(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Determine whether we have an element in the supplied collection
			while (enumerator.MoveNext())
			{
				if (m_Data.Contains(enumerator.Current))
					return true;
			}

			return false;
		}
		/// <summary>
		/// Creates a shallow copy of this instance.
		/// </summary>
		/// <returns>A shallow copy of this instance</returns>
		public override object Clone()
		{
			NNodeList newList = new NNodeList();
			newList.m_Data.AddRange(this.m_Data);

			return newList;
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets a node at a given position
		/// </summary>
		public INNode this[int index]
		{
			get
			{
				return (INNode)m_Data[index];
			}
			set
			{
				m_Data[index] = value;
			}
		}
		#endregion
	}
	#endregion

	#region NOperationList
	/// <summary>
	/// The operations list class holds an ordered collection of NOperation objects.
	/// </summary>
	public class NOperationList : NList
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NOperationList() : base()
		{
		}
		/// <summary>
		/// Constructor.
		/// </summary>
		public NOperationList(ArrayList array) : base ()
		{
			this.AddRange(array);
		}
		/// <summary>
		/// Constructor.
		/// </summary>
		public NOperationList(ICollection collection) : base ()
		{
			this.AddRange(collection);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Adds an operation to the list.
		/// </summary>
		/// <param name="value">A reference to the operation.</param>
		/// <returns>Returns a 0-based index.</returns>
		public int Add(NOperation value){ return m_Data.Add(value);}
		/// <summary>
		/// Adds a collection of operations to the collection.
		/// </summary>
		/// <param name="value">An array of NOperation to add to the collection.</param>
		public void AddRange(NOperation[] value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Adds a collection of operations to the collection.
		/// </summary>
		/// <param name="value">A NOperationList instance to add to the collection.</param>
		public void AddRange(NOperationList value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			m_Data.AddRange(value.m_Data);
		}
		/// <summary>
		/// Adds a collection of NOperation-implementing obejects to the collection.
		/// </summary>
		/// <param name="value">A reference to the collection to add.</param>
		public void AddRange(ICollection value)
		{
			// If the supplied value is null we must throw and exception
			if (value == null)
				throw new ArgumentNullException("value");

			IEnumerator enumerator = value.GetEnumerator();

			// Ensure that all items implement NOperation
			while (enumerator.MoveNext())
			{
				if (!(enumerator.Current is NOperation))
					throw new Exception("All elements of the specified collection must be of type NOperation");
			}

			m_Data.AddRange(value);
		}
		/// <summary>
		/// Determines if a given operation is in the list.
		/// </summary>
		/// <param name="value">A reference to the operation.</param>
		/// <returns>True or false.</returns>
		public bool Contains(NOperation value) {return m_Data.Contains(value);}
		/// <summary>
		/// Copies the collection elements to an array.
		/// </summary>
		/// <param name="array">An array as destination.</param>
		/// <param name="index">A 0 based start index.</param>
		public void CopyTo(NOperation[] array, int index) { m_Data.CopyTo(array, index);}
		/// <summary>
		/// Retrieves a 0 based index of the supplied operation in the collection.
		/// </summary>
		/// <param name="value">A reference to an operation.</param>
		/// <returns>Returns a 0-based index.</returns>
		public int IndexOf(NOperation value) {return m_Data.IndexOf(value);}
		/// <summary>
		/// Inserts an operation in the collection at a given 0-based position.
		/// </summary>
		/// <param name="index">A 0-based index.</param>
		/// <param name="value">An operation. </param>
		public void Insert(int index, NOperation value) {m_Data.Insert(index, value);}
		/// <summary>
		/// Removes a given operation from the list if it exists.
		/// </summary>
		/// <param name="value">A reference to the operation to be removed.</param>
		public void Remove(NOperation value){ m_Data.Remove(value);}

		/// <summary>
		/// Creates a shallow copy of this instance.
		/// </summary>
		/// <returns>A shallow copy of this instance</returns>
		public override object Clone()
		{
			NOperationList newList = new NOperationList();
			newList.m_Data.AddRange(this.m_Data);

			return newList;
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets an element at a given position.
		/// </summary>
		public NOperation this[int index]
		{
			get
			{
				return (NOperation)m_Data[index];
			}
			set
			{
				m_Data[index] = value;
			}
		}
		#endregion
	}
	#endregion

	#region NOperationStack
	/// <summary>
	/// Operation stack that holds a stack of operations.
	/// </summary>
	public class NOperationStack : NOperationList
	{
		#region Constructor

		/// <summary>
		/// Default Constructor
		/// </summary>
		public NOperationStack() : base()
		{ }

		#endregion

		#region Public Methods

		/// <summary>
		/// Enforces a given depth.
		/// </summary>
		/// <param name="depth">The depth to be enforced.</param>
		public void EnforceDepth(int depth)
		{
			// If we dont have the depth - return
			if (depth >= this.Count)
				return;

			// Otherwise remove the items that exceed the maximum depth
			int iRemoveCount = this.Count - depth;

			// Index 0 is the bottom of the stack, so the oldest operations are dropped first. For
			// example, with Count 5 and depth 3, the two oldest are removed and the three newest
			// stay.
			for(int i = 0; i < iRemoveCount; i++)
			{
				this.RemoveAt(0);
			}
		}
		/// <summary>
		/// Pushes a given operation on the stak.
		/// </summary>
		/// <param name="operation">The operation to be pushed.</param>
		public void Push(NOperation operation)
		{
			// Null is rejected here because Pop and Peek use null to report an empty stack.
			if (operation == null)
				throw new ArgumentNullException("operation");

			// The end of the list is the top of the stack.
			Add(operation);
		}
		/// <summary>
		/// Pops an operation from the stack.
		/// </summary>
		/// <returns>The top operation from the stack.</returns>
		public NOperation Pop()
		{
			// Return null if the list is empty
			if (this.Count == 0)
				return null;

			// Get the item at the top of the stack
			NOperation operation = this.Peek();

			// Remove the item from stack
			this.RemoveAt(this.Count - 1);

			// Return the operation
			return operation;
		}
		/// <summary>
		/// Peeks the top operation item from the stack.
		/// </summary>
		/// <returns>The operation from the top of the stack.</returns>
		public NOperation Peek()
		{
			// For an empty stack, this returns null rather than throwing.
			if (this.Count == 0)
				return null;

			return this[this.Count - 1];
		}

		#endregion
	}
	#endregion
}
