/*
 * Identifies one attribute of an element by element id and full attribute name, written as
 * "type;elementId;name", and looks the attribute up by that name in the element.
 */
using System;
using Nevron.Utility;

namespace Nevron.Dom
{
	/// <summary>
	/// Summary description for NElementAttributeIdentifier.
	/// </summary>
	public class NElementAttributeIdentifier : NIdentifier
	{
		#region Constructor
		public NElementAttributeIdentifier()	
		{}

		public NElementAttributeIdentifier(int elementId, string attributeFullName) 
			: base(elementId)
		{
			m_AttributeFullName = attributeFullName;
		}
		/// <summary>
		/// Only input with exactly three tokens is parsed; any other input leaves the element id at
		/// -1 and the name null. The first token, the type, is not checked here.
		/// </summary>
		public NElementAttributeIdentifier(string s)
		{
			string[] tokens = s.Split(Delimiter);

			if (tokens.Length == 3)
			{
				m_ElementId = int.Parse(tokens[1]);
				m_AttributeFullName = tokens[2];
			}
		}
		#endregion 
		public override IdentifierType Type 
		{
			get {return IdentifierType.Attribute;}
		}

		public override string ToString()
		{
			return (((int)IdentifierType.Attribute).ToString()) + 
				Delimiter + m_ElementId.ToString() + 
					Delimiter + m_AttributeFullName.ToString();
		}
		
		public override object FindInDocument(INDocument document) 
		{
			INElement element = document.GetElementFromId(m_ElementId) as INElement;
			if (element == null)
				return null;

			// The element must also be an INAttributeContainer, because this direct cast throws
			// InvalidCastException otherwise.
			return ((INAttributeContainer)element).GetAttributeByName(m_AttributeFullName);
		}
		#region Private Data Members
		private string	m_AttributeFullName;
		#endregion Private Data Members
	}
}
