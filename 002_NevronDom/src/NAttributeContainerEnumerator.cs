using System;

using Nevron.Utility;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// NAttributeContainerEnumerator is an enumerator that handles 
	/// enumerating the attributes within an <see cref="INAttributeContainer"/>
	/// that conform to a INFilter and are at the specified depth within the attribute container
	/// </summary>
	public class NAttributeContainerEnumerator : IEnumerator
	{
		#region Constructors
		/// <summary>
		/// Collects every matching attribute up front. Later changes to the container are not
		/// reflected in this enumeration.
		/// </summary>
		public NAttributeContainerEnumerator(INAttributeContainer container, INFilter attributeFilter, int attributeDepth)
		{
			m_Attributes = new NAttributeList();

			NAttributeTree.AccumulateDescendantAttributes(container, attributeFilter, attributeDepth, m_Attributes);

			Reset();
		}
		#endregion

		#region IEnumerator Members
		#region Properties
		public object Current
		{
			get
			{
				return m_Attributes[m_CurrentIndex];
			}
		}
		#endregion

		#region Functions
		/// <summary>
		/// Starts before the first item, so MoveNext must be called before Current.
		/// </summary>
		public void Reset()
		{
			m_CurrentIndex = -1;
		}
		public bool MoveNext()
		{
			m_CurrentIndex++;
			return (m_CurrentIndex < m_Attributes.Count) ;
		}
		#endregion
		#endregion

		#region Data Members
		private NAttributeList m_Attributes;
		private int			   m_CurrentIndex;
		#endregion
	}
}
