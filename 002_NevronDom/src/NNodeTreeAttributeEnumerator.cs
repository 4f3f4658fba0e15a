/*
 * Walks the nodes of a tree with an NNodeTreeEnumerator and yields the attributes of each node
 * that is an attribute container, an indexed attribute container, or both, using one or two
 * enumerators per node. MoveNext first drains the active attribute enumerator, then tries the next
 * enumerator of the same node, and only then advances the tree to the next node that has an
 * attribute. The node filter and depth choose the nodes; the attribute filter and depth go
 * unchanged to every per-node enumerator.
 */
using Nevron.Utility;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// NNodeTreeAttributeEnumerator is a tree enumerator that can iterate over various container nodes and enumerate the attributes 
	/// within that conform to an INFilter and are at the specified depth within the each attribute container
	/// </summary>	
	public class NNodeTreeAttributeEnumerator : IEnumerator
	{
		#region Constructors
		/// <summary>
		/// Passes on a null node filter, a node depth of -1 (no limit in the tree walk), a null
		/// attribute filter and an attribute depth of -1.
		/// </summary>
		public NNodeTreeAttributeEnumerator(INNodeContainer container, TreeTraversalOrder order)  
		{
			Initialize(container, null, -1, order, null, -1);
		}
		public NNodeTreeAttributeEnumerator(INNodeContainer container, INFilter nodeFilter, int nodeDepth, TreeTraversalOrder order) 
		{
			Initialize(container, nodeFilter, nodeDepth, order, null, -1);
		}
		public NNodeTreeAttributeEnumerator(INNodeContainer container, INFilter nodeFilter, int nodeDepth,  
											TreeTraversalOrder order, INFilter attributeFilter, int attributeDepth) 
		{
			Initialize(container, nodeFilter, nodeDepth, order, attributeFilter, attributeDepth);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Valid only after MoveNext has returned true, because before that m_AttributeEnumerator
		/// is null.
		/// </summary>
		public object Current
		{
			get
			{
				return m_AttributeEnumerator.Current;
			}
		}
		#endregion

		#region IEnumerable Members
		/// <summary>
		/// Restarts the tree walk and drops all per-node enumerators, so the next MoveNext rebuilds
		/// them starting from the first node.
		/// </summary>
		public void Reset()
		{
			m_NodeTreeEnumerator.Reset();
			m_AttributeEnumerator = null;
			m_CurrentEnumerator = -1;
			m_Enumerators = null;
		}
		public bool MoveNext()
		{
			// First try to advance the current attribute enumerator
			if(m_AttributeEnumerator != null)
				if(m_AttributeEnumerator.MoveNext())
					return true;

			// Advance the array of attribute enumerators
			if(MoveToNextEnumerator())
				return true;
			
			// Advance the underlying tree enumerator
			if(MoveToNextEnumeratorGroup())
				return true;

			return false;
		}
		#endregion

		#region Implementation
		private void Initialize(INNodeContainer container, INFilter nodeFilter, int nodeDepth, TreeTraversalOrder order, INFilter attributeFilter, int attributeDepth)
		{
			m_NodeTreeEnumerator    = new NNodeTreeEnumerator(container, nodeFilter, nodeDepth, order);
			m_AttributeFilter		= attributeFilter;
			m_nAttributeDepth		= attributeDepth;

			Reset();
		}
		/// <summary>
		/// Calls MoveNext once on each remaining enumerator of the group to prime it. The first one
		/// that has an item becomes current, and empty ones are skipped. When the group runs out it
		/// is cleared, so the caller falls through to the tree walk.
		/// </summary>
		private bool MoveToNextEnumerator()
		{
			if(m_Enumerators == null)
				return false;

			while(++m_CurrentEnumerator < m_Enumerators.Length)
			{
				IEnumerator tmp = m_Enumerators[m_CurrentEnumerator];
				
				if(tmp.MoveNext())
				{
					m_AttributeEnumerator = tmp;
					return true;
				}
			}

			// Reset the internal array
			m_Enumerators		  = null;
			m_CurrentEnumerator  = -1;

			return false;
		}
		private bool MoveToNextEnumeratorGroup()
		{
			while(m_NodeTreeEnumerator.MoveNext())
			{
				INAttributeContainer attributeContainer = m_NodeTreeEnumerator.Current as INAttributeContainer;
				INIndexedAttributeContainer indexedContainer   = m_NodeTreeEnumerator.Current as INIndexedAttributeContainer;

				if((attributeContainer != null)||(indexedContainer != null))
				{
					m_CurrentEnumerator		= -1;

					// A node that is both kinds yields its plain container attributes first and
					// its indexed attributes after them.
					if((attributeContainer != null)&&(indexedContainer != null))
						m_Enumerators = new IEnumerator[2]
						{
							new NAttributeContainerEnumerator(attributeContainer, m_AttributeFilter, m_nAttributeDepth), 
							new NIndexedAttributeContainerEnumerator(indexedContainer, m_AttributeFilter, m_nAttributeDepth) 
						};
					else if(attributeContainer != null)
						m_Enumerators = new IEnumerator[1]
						{
							new NAttributeContainerEnumerator(attributeContainer, m_AttributeFilter, m_nAttributeDepth) 
						};
					else
						m_Enumerators = new IEnumerator[1]
						{
							new NIndexedAttributeContainerEnumerator(indexedContainer, m_AttributeFilter, m_nAttributeDepth) 
						};

					// If none of this node's enumerators has an item, the loop moves on to the
					// next node instead of returning false.
					if(MoveToNextEnumerator())
						return true;
				}
			}
			return false;
		}
		#endregion

		#region Data Members
		private NNodeTreeEnumerator					m_NodeTreeEnumerator;
		private INFilter							m_AttributeFilter;
		private int									m_nAttributeDepth;		
		private IEnumerator							m_AttributeEnumerator;
		private int									m_CurrentEnumerator;
		private IEnumerator[]						m_Enumerators;
		#endregion
	}
}
