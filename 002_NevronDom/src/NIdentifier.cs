/*
 * Base for the identifier kinds: it holds the element id and the shared ';' delimiter, and
 * FromString turns each subclass's ToString text back into an identifier of the same kind.
 */
using System;

namespace Nevron.Dom
{
	/// <summary>
	/// Summary description for NIdentifier.
	/// </summary>
	public abstract class NIdentifier
	{
		#region Construction
		public NIdentifier()
		{
			// -1 is the element id when none is given, which is also what a failed string parse in
			// a subclass leaves.
			m_ElementId = -1;
		}
		public NIdentifier(int elementId)
		{
			m_ElementId = elementId;
		}
		#endregion
		
		#region Identifier Management 
		/// <summary>
		/// The text before the first ';' is parsed as an int and cast to IdentifierType to choose
		/// the subclass, which then parses the whole string again. No delimiter or an unmatched
		/// type gives null, and a non-numeric prefix makes int.Parse throw.
		/// </summary>
		public static NIdentifier FromString(string s)
		{
			int idx = s.IndexOf(Delimiter);
			if(idx == -1)
                return null;

            string strType = s.Substring(0,idx);
			switch((IdentifierType)int.Parse(strType))
			{
				case IdentifierType.Element :
				{
					return new NElementIdentifier(s);
				}

				case IdentifierType.Attribute :
				{
					return new NElementAttributeIdentifier(s);
				}
				case IdentifierType.Atom :
				{
					return new NElementAtomIdentifier(s);
				}

			}
			return null;
		}
		#endregion
		/// <summary>
		/// return the Document element the identifier refers to 
		/// </summary>
		public abstract object FindInDocument(INDocument document);

		public abstract IdentifierType Type{get;}
		#region protected Data Members
		protected int		m_ElementId;
		#endregion
    
		#region Protected Static Data Members
		protected static char Delimiter = ';';
		#endregion Protected Static Data Members
	}
}
