using System;
using System.Windows.Forms;

namespace Nevron.Dom
{

	/// <summary>
	/// Summary description for NOperation.
	/// </summary>
	public abstract class NOperation
	{
		#region Constructors

		public NOperation( string description )
		{
			m_sDescription = description;
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Undo and Redo both call Execute. That works because each Execute swaps the stored value
		/// with the live one, so repeated calls toggle between the two states.
		/// </summary>
		public virtual void Undo(NElementHistoryService service)
		{
			this.Execute(service);
		}
		public virtual void Redo(NElementHistoryService service)
		{
			this.Execute(service);
		}
		public virtual void Execute(NElementHistoryService service)
		{
		}
		/// <summary>
		/// Adds one leaf under the parent, labelled with the description.
		/// </summary>
		public virtual void ToTreeNode(TreeNode parent)
		{
			TreeNode node = new TreeNode(this.m_sDescription);
			parent.Nodes.Add(node);
		}
		#endregion

		#region Properties

		public string Description
		{
			get
			{
				return this.m_sDescription;
			}
			set
			{
				this.m_sDescription = value;
			}
		}
		#endregion
		
		#region Fields

		internal string m_sDescription;
		#endregion
	}

	/// <summary>
	/// A NOperation that encapsulates the change of a single element attribute property 
	/// </summary>
	public class NAttributePropertyChangeOperation : NOperation
	{
		#region Constructors
		/// <summary>
		/// The element is held only through its UniqueId and is resolved again from the service at
		/// Execute time, so the operation does not keep the element instance alive.
		/// </summary>
		public NAttributePropertyChangeOperation(string description, INElement element, string attributeName, string propertyName)
		: base(description)
		{
			// Store unique id
			this.m_UniqueId = element.UniqueId;

			// Sotre atrribute and property name
			this.m_sAttributeName = attributeName;
			this.m_sPropertyName = propertyName;
			
			// Store a copy of the attribute current property value
			object attributeInstance = element.GetAttributeByName(attributeName);
			// Takes the property value as it is at construction. Build the operation before the
			// change is applied so that this copy holds the old value.
			this.m_PropertyValueCopy = Nevron.Utility.NReflector.GetPropertyValueCopy(attributeInstance, propertyName);
		}
		#endregion

		#region Public Methods

		public override void Execute(NElementHistoryService service)
		{
			if (service == null)
				throw new ArgumentNullException("service");

			// Try to resolve the element instance
			INElement element = service.GetElementFromUniqueId(this.m_UniqueId);
			if (element == null)
				throw new InvalidOperationException("Failed to resolve element");

			// Try to resolve the element attribute instance
			object attributeInstance = element.GetAttributeByName(this.m_sAttributeName);
			if (attributeInstance == null)
				throw new InvalidOperationException("Failed to resolve element attribute");

			// Replace the attribute property value
			this.m_PropertyValueCopy = Nevron.Utility.NReflector.ReplacePropertyValue(attributeInstance, this.m_sPropertyName, this.m_PropertyValueCopy);
		}
		#endregion

		#region Properties

		public Guid UniqueId
		{
			get
			{
				return this.m_UniqueId;
			}
		}
		public string AttributeName
		{
			get
			{
				return this.m_sAttributeName;
			}
		}
		public string PropertyName
		{
			get
			{
				return this.m_sPropertyName;
			}
		}
		public object PropertyValueCopy
		{
			get
			{
				return this.m_PropertyValueCopy;
			}
		}
		#endregion

		#region Fields

		internal Guid		m_UniqueId;

		internal string		m_sAttributeName;
		internal string		m_sPropertyName;

		internal object		m_PropertyValueCopy;
		#endregion
	}

	/// <summary>
	/// A NOperation that encapsulates the change of attribute state
	/// </summary>
	public class NAttributeStateChangeOperation : NOperation
	{
		#region Constructors
		/// <summary>
		/// This form snapshots the whole attribute through ICloneable. The attribute must exist and
		/// implement ICloneable, or the Clone call throws NullReferenceException.
		/// </summary>
		public NAttributeStateChangeOperation(string description, INElement element, string attributeName, string hint)
		: base(description)
		{

			// Store unique id
			this.m_UniqueId = element.UniqueId;

			// Sotre atrribute name
			this.m_sAttributeName = attributeName;

			// Store the hint
			this.m_sHint = hint;

			// State change
			this.m_bStateChange = true;
			this.m_FieldValuesCopies = null;
			this.m_FieldNames = null;

			// Store a copy of the attribute oaded state
			object attributeInstance = element.GetAttributeByName(attributeName);
			this.m_AttributeCopy = (attributeInstance as ICloneable).Clone();
		}
		/// <summary>
		/// This form snapshots only the named fields. The names are cloned so that later changes to
		/// the caller's array do not alter the operation.
		/// </summary>
		public NAttributeStateChangeOperation(string description, INElement element, string attributeName,  string[] fields, string hint)
		: base(description)
		{
			// Store unique id
			this.m_UniqueId = element.UniqueId;

			// Sotre atrribute name
			this.m_sAttributeName = attributeName;

			// Store the hint
			this.m_sHint = hint;

			// State change
			this.m_bStateChange = false;
			this.m_AttributeCopy = null;

			// Store the field names
			this.m_FieldNames = (string[])fields.Clone();

			// Store a copy of the attribute state
			this.m_FieldValuesCopies = new object[fields.Length];
			object attributeInstance = element.GetAttributeByName(attributeName);

			for (int i = 0; i < this.m_FieldNames.Length; i++)
				this.m_FieldValuesCopies[i] = Nevron.Utility.NReflector.GetFieldValueCopy(attributeInstance, this.m_FieldNames[i]);
		}
		#endregion

		#region Public Methods

		public override void Execute(NElementHistoryService service)
		{
			if (service == null)
				throw new ArgumentNullException("service");

			// Try to resolve the element instance
			INElement element = service.GetElementFromUniqueId(this.m_UniqueId);
			if (element == null)
				throw new InvalidOperationException("Failed to resolve element");

			// Try to resolve the element attribute instance
			object attributeInstance = element.GetAttributeByName(this.m_sAttributeName);
			if (attributeInstance == null)
				throw new InvalidOperationException("Failed to resolve element attribute");

			// cast to history listener
			INHistoryStateCallback historyListener = attributeInstance as INHistoryStateCallback;

			// Fire OnStateChangingFromHistory
			if (historyListener != null)
				historyListener.OnStateChangingFromHistory(this.m_sHint);

			if (this.m_bStateChange) // Deep copy all fields
			{
				// Create clone
				object clone = (attributeInstance as ICloneable).Clone();

				// Copy this operation version to the attribute instance
				Nevron.Utility.NReflector.DeepCopyFields(this.m_AttributeCopy, 
					attributeInstance,
					null, 
					Nevron.Utility.NReflectionMemberFilterFlags.StaticField | 
					Nevron.Utility.NReflectionMemberFilterFlags.InstanceField | 
					Nevron.Utility.NReflectionMemberFilterFlags.Public | 
					Nevron.Utility.NReflectionMemberFilterFlags.NonPublic,
					Nevron.Utility.NReflectionMemberFilterFlags.InstanceField | 
					Nevron.Utility.NReflectionMemberFilterFlags.NonPublic);

				// Copy the clone to our member
				this.m_AttributeCopy = clone;
			}
			else // Deep copy just the specified fields
			{
				// Each slot swaps the stored field value with the live one, the same toggle the
				// property operation uses.
				for (int i = 0; i < this.m_FieldNames.Length; i++)
					this.m_FieldValuesCopies[i] = Nevron.Utility.NReflector.ReplaceFieldValue(attributeInstance, this.m_FieldNames[i], this.m_FieldValuesCopies[i]);
			}
		
			// Fire OnStateChangedFromHistory
			if (historyListener != null)
				historyListener.OnStateChangedFromHistory(this.m_sHint);
		}
		#endregion

		#region Properties

		public Guid UniqueId
		{
			get
			{
				return this.m_UniqueId;
			}
		}
		public string AttributeName
		{
			get
			{
				return this.m_sAttributeName;
			}
		}
		public string Hint
		{
			get
			{
				return this.m_sHint;
			}
		}
		public bool StateChange
		{
			get
			{
				return this.m_bStateChange;
			}
		}
		public object AttributeCopy
		{
			get
			{
				return this.m_AttributeCopy;
			}
		}
		public string[] FieldNames
		{
			get
			{
				return this.m_FieldNames;
			}
		}
		public object[] FieldValuesCopies
		{
			get
			{
				return this.m_FieldValuesCopies;
			}
		}
		#endregion

		#region Fields

		internal Guid			m_UniqueId;
		internal string			m_sAttributeName;
		internal string			m_sHint;

		internal bool			m_bStateChange;
		internal object[]		m_FieldValuesCopies;

		internal string[]		m_FieldNames;
		internal object 		m_AttributeCopy;
		#endregion
	}
}
