/*
 * Identifies an element by its id alone, written as "type;elementId", and resolves it through the
 * document's id lookup.
 */
using System;

namespace Nevron.Dom
{
	/// <summary>
	/// Summary description for NElementIdentifier.
	/// </summary>
	public class NElementIdentifier : NIdentifier
	{
		#region Constructor
		public NElementIdentifier()	
		{}

		public NElementIdentifier(int elementId) : base(elementId)
		{}

		/// <summary>
		/// Only input with exactly two tokens is parsed; any other input leaves the element id at
		/// -1.
		/// </summary>
		public NElementIdentifier(string s)
		{
			string[] tokens = s.Split(Delimiter);

			if (tokens.Length == 2)
			{
				m_ElementId = int.Parse(tokens[1]);
			}
		}
		#endregion 

		public override IdentifierType Type 
		{
			get {return IdentifierType.Element;}
		}

		public override string ToString()
		{
			return (((int)IdentifierType.Element).ToString()) + 
				Delimiter + m_ElementId.ToString();
		}
		
		public override object FindInDocument(INDocument document) 
		{
			return document.GetElementFromId(m_ElementId);
		}
	}


}
