using System.Diagnostics;

using Nevron.Utility;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// NIndexedAttributeContainerEnumerator is an enumerator that handles 
	/// enumerating the attributes within an <see cref="INIndexedAttributeContainer"/>
	/// that conform to an <see cref="Nevron.Utility.INFilter"/> and are
	/// of a specified depth within the attribute container.
	/// </summary>
	public class NIndexedAttributeContainerEnumerator : IEnumerator
	{
		#region Constructors
		/// <summary>
		/// Attributes are walked lazily, list by list, so no snapshot is taken here.
		/// </summary>
		public NIndexedAttributeContainerEnumerator(INIndexedAttributeContainer container, INFilter attributeFilter, int attributeDepth)
		{
			m_AttributeContainer	= container;
			m_AttributeFilter		= attributeFilter;
			m_AttributeDepth		= attributeDepth;
			Reset();
		}
		#endregion

		#region IEnumerator Members
		#region Properties
		public object Current
		{
			get
			{
				Debug.Assert(m_Attribute != null);

				return m_Attribute;
			}
		}
		#endregion

		#region Functions
		public void Reset()
		{
			m_Index					= -1;
			m_ListIndex				= -1;
			m_AttributeList			= m_AttributeContainer.GetAttributesAt(m_Index);
			m_AttributeEnumerator	= null;
		}
		/// <summary>
		/// A list still in progress is finished before moving on to the next index of the
		/// container.
		/// </summary>
		public bool MoveNext()
		{
			// Check if we are within a list as if we are there is no need to advance the index
			if(m_AttributeList != null)
				if(AdvanceList())
					return true; 

			// Each index gets a fresh list, and the list position restarts before the first entry.
			while(++m_Index < m_AttributeContainer.GetAttributesCount())
			{
				m_ListIndex				= -1;
				m_AttributeList			= m_AttributeContainer.GetAttributesAt(m_Index);
				
				if(AdvanceList())
					return true;
			}

			return false;
		}
		/// <summary>
		/// A nested enumerator, if one is active, is drained before the next list entry is read.
		/// </summary>
		private bool AdvanceList()
		{
			// Advance the nested enumerator
			if(m_AttributeEnumerator != null)
			{
				if(m_AttributeEnumerator.MoveNext())
				{
					m_Attribute = m_AttributeEnumerator.Current;
					return true;
				}
				else
					m_AttributeEnumerator = null;
			}

			// Advance the index
			int listCount = m_AttributeList.Count;
			INAttribute attribute;
			INAttributeContainer innerAttributeContainer;

			while(++m_ListIndex < listCount) 
			{
				attribute = m_AttributeList[m_ListIndex];

				// The filter is applied before descending. An attribute container it rejects is
				// skipped together with everything inside it.
				if(m_AttributeFilter.Filter(attribute) == true)
				{
					// A container attribute is not returned itself. Only the attributes gathered
					// from it, using the same filter and depth, are returned.
					innerAttributeContainer = attribute as INAttributeContainer;

					if(innerAttributeContainer == null)
					{
						m_Attribute = attribute;
						return true;
					}	

					m_AttributeEnumerator	= new NAttributeContainerEnumerator(innerAttributeContainer, m_AttributeFilter, m_AttributeDepth); 

					if(m_AttributeEnumerator.MoveNext())
					{
						m_Attribute = m_AttributeEnumerator.Current;
						return true;
					}
					else
						m_AttributeEnumerator = null;
				}
			}

			return false;
		}
		#endregion
		#endregion

		#region Data Members
		private object					m_Attribute;
		private INIndexedAttributeContainer		m_AttributeContainer;
		private int						m_Index;
		private NAttributeContainerEnumerator	m_AttributeEnumerator;
		private int						m_ListIndex;
		private NAttributeList			m_AttributeList;
		private int						m_AttributeDepth;
		private INFilter				m_AttributeFilter;
		#endregion
	}
}
