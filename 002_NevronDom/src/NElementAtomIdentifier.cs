/*
 * Identifies one atom of an atomic element by element id and atom index, writes itself as
 * "type;elementId;atomId", and resolves back to the atom through the document.
 */
using System;

namespace Nevron.Dom
{
	/// <summary>
	/// Summary description for NElementAtomIdentifier.
	/// </summary>
	public class NElementAtomIdentifier : NIdentifier
	{
		#region Constructor
		public NElementAtomIdentifier()	
		{}

		public NElementAtomIdentifier(int elementId, int atomId) : base(elementId)
		{
			m_AtomId = atomId;
		}


		/// <summary>
		/// Only input with exactly three tokens is parsed; any other input leaves the element id at
		/// -1 and the atom id at 0.
		/// </summary>
		public NElementAtomIdentifier(string s)
		{
			string[] tokens = s.Split(Delimiter);

			if (tokens.Length == 3)
			{
				m_ElementId = int.Parse(tokens[1]);
				m_AtomId = int.Parse(tokens[2]);
			}
		}
		#endregion 
		public override IdentifierType Type 
		{
			get {return IdentifierType.Atom;}
		}

		public override string ToString()
		{
			return (((int)IdentifierType.Atom).ToString()) + 
				Delimiter + m_ElementId.ToString() + 
				Delimiter + m_AtomId.ToString();
		}
		
		public override object FindInDocument(INDocument document) 
		{
			// Null is returned both for an unknown id and for an element that is not atomic.
			INAtomicElement element = document.GetElementFromId(m_ElementId) as INAtomicElement;
			if (element == null)
				return null;
								
			return element.GetAtomAt(m_AtomId);
		}

		#region Private Data Members
		private int m_AtomId;
		#endregion Private Data Members
	}


}
