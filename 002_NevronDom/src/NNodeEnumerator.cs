using System;

using Nevron.Utility;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// NNodeEnumerator handles enumerating the INNode children within 
	/// an <see cref="INNodeContainer"/>, which conform to an optional <see cref="Nevron.Utility.INFilter"/>.
	/// </summary>
	public class NNodeEnumerator : IEnumerator
	{
		#region Constructors
		/// <summary>
		/// Enumerates the direct children only, with no filter.
		/// </summary>
		public NNodeEnumerator(INNodeContainer container)
		{
			Initialize(container, null);
		}
		public NNodeEnumerator(INNodeContainer container, INFilter filter)
		{
			Initialize(container, filter);
		}
		#endregion

		#region IEnumerator Members
		/// <summary>
		/// The child count is fixed when the enumerator is created. Once the end is reached, the
		/// index stays at the count, so Current reports that the enumeration has ended.
		/// </summary>
		public bool MoveNext()
		{
			// Check if we need to step outside of the last element
			if(m_Index >= m_nMaxIndex - 1)
			{
				m_CurNode = null;
				m_Index   = m_nMaxIndex;
				return false;
			}

			// Get the next element
			m_Index++;
			m_CurNode  = m_Container.GetChildAt(m_Index);

			// With no filter, every child is returned in index order.
			if(m_Filter == null)
				return true;

			// Filter the next element
			while(true)
			{
				if(m_Filter.Filter(m_CurNode))
					return true;

				// Check if we need to step outside of the last element
				if(m_Index >= m_nMaxIndex - 1)
				{
					m_CurNode = null;
					m_Index   = m_nMaxIndex;
					return false;
				}

				// Get the next element
				m_Index++;
				m_CurNode  = m_Container.GetChildAt(m_Index);
			}
		}
		/// <summary>
		/// Throws before the first MoveNext and after the last one.
		/// </summary>
		public object Current
		{
			get
			{					
				if(m_CurNode != null)
					return m_CurNode;

				// If the index == -1, we haven't started the enumeration
				if(m_Index == -1)
					throw new InvalidOperationException("Enum Not Started");

				throw new InvalidOperationException("Enum Ended");
			}
		}
		public void Reset()
		{
			m_CurNode = null;
			m_Index   = -1;
		}
		#endregion

		#region Privates
		private void Initialize(INNodeContainer container, INFilter filter)
		{
			if(container == null)
				throw new ArgumentNullException("container");

			m_Container = container;
			// A snapshot of the child count. Children added later are not visited.
			m_nMaxIndex = container.ChildrenCount(null);
			m_Filter	= filter;
			m_CurNode   = null;
			m_Index		= -1;
		}
		#endregion

		#region Data Members
		internal INNodeContainer	m_Container;
		internal INNode				m_CurNode;
		internal int				m_Index;
		internal int				m_nMaxIndex;
		internal INFilter			m_Filter;
		#endregion
	}
}
