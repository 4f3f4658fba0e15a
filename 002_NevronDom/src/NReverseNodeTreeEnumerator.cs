/*
 * Walks the tree under a root container in the same three orders as NNodeTreeEnumerator, with the
 * same queue, stack, visited table, depth limit and filter, but takes each container's children
 * from last to first. This reverses sibling order at every level rather than reversing the whole
 * forward sequence: for root R with children A and B, breadth first and pre-order both yield R, B,
 * A, and post-order yields B, A, R.
 */
using System;

using Nevron.Utility;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// NReverseNodeTreeEnumerator can traverse the tree rooted at a given INNodeContainer in various orders
	/// and  return all the nodes that conform to a specified INFilter in reverse order
	/// </summary>	
	public class NReverseNodeTreeEnumerator : IEnumerator
	{
		#region Constructor
		public NReverseNodeTreeEnumerator(INNodeContainer container, TreeTraversalOrder order)
		{
			Initialize(container, null, -1, order);
		}
		public NReverseNodeTreeEnumerator(INNodeContainer container, INFilter  filter, int depth, TreeTraversalOrder order)
		{
			Initialize(container, filter, depth, order);
		}
		#endregion

		#region IEnumerator Members
		#region Properties
		/// <summary>
		/// Returns the last node MoveNext produced. With none, this reports "Enum Ended" when
		/// nothing is pending and "Enum Not Started" otherwise.
		/// </summary>
		public object Current
		{
			get
			{	
				// Return the last element
				if(m_CurNode != null)
					return m_CurNode;

				switch(m_Order)
				{
					case TreeTraversalOrder.BreadthFirst:
						if(m_Queue.Count == 0) 
							throw new InvalidOperationException("Enum Ended");
						break;
					case TreeTraversalOrder.DepthFirstPreOrder:
					case TreeTraversalOrder.DepthFirstPostOrder:
						if(m_Stack.Count == 0)
							throw new InvalidOperationException("Enum Ended");
						break;
				}
				
				throw new InvalidOperationException("Enum Not Started");
			}
		}
		#endregion

		#region Functions
		public bool MoveNext()
		{
			switch(m_Order)
			{
				case TreeTraversalOrder.BreadthFirst:
					return MoveNextBreadthFirst();
				case TreeTraversalOrder.DepthFirstPostOrder:
					return MoveNextDepthFirstPostOrder();
				case TreeTraversalOrder.DepthFirstPreOrder:
					return MoveNextDepthFirstPreOrder();
			}

			return false;
		}
		/// <summary>
		/// Starts over from the root alone; only post-order allocates m_Visited, which
		/// MoveNextDepthFirstPostOrder relies on.
		/// </summary>
		public void Reset()
		{
			switch(m_Order)
			{
				case TreeTraversalOrder.BreadthFirst:
					m_Queue = new Queue();
					m_Queue.Enqueue(m_Container);
					break;
				case TreeTraversalOrder.DepthFirstPreOrder:
					m_Stack = new Stack();
					m_Stack.Push(m_Container);
					break;
				case TreeTraversalOrder.DepthFirstPostOrder:
					m_Stack = new Stack();
					m_Stack.Push(m_Container);
					m_Visited = new Hashtable();
					break;
			}

			m_CurNode = null;
		}
		#endregion
		#endregion

		#region Implementation
		private void Initialize(INNodeContainer container, INFilter filter, int depth, TreeTraversalOrder order)
		{
			if(container == null)
				throw new ArgumentNullException("container");

			m_Container = container;
			m_Filter	= filter;
			m_nDepth	= depth;
			m_Order		= order;

			Reset();
		}
		private bool MoveNextBreadthFirst()
		{
			INNode node;

			do
			{
				if(m_Queue.Count == 0)
					return false;

				node = m_Queue.Dequeue() as INNode;

				INNodeContainer container = node as INNodeContainer;

				if(container != null)
				{
					bool bVisitChildren	= true;

					// -1 disables the limit. A container whose DepthFromAncestor is at least
					// m_nDepth is returned without queuing its children, and a node rejected by
					// the filter still has its children queued.
					if(m_nDepth != -1)
					{
						int depth = NNodeTree.DepthFromAncestor(m_Container, node);

						if(depth >= m_nDepth)
							bVisitChildren = false;
					}

					if(bVisitChildren)
					{
						NNodeList childList = container.Children(null);
						int cChildren		= childList.Count;
						// Queuing the last child first reverses sibling order within each parent,
						// while the children of different parents still come out parent by parent.
						for(int iChild = cChildren - 1; iChild >= 0; iChild--)
							m_Queue.Enqueue(childList[iChild]);
					}
				}
			}
			while(m_Filter != null && !m_Filter.Filter(node));

			m_CurNode = node;
			return true;
		}
		private bool MoveNextDepthFirstPreOrder()
		{
			INNode node;

			do
			{
				if(m_Stack.Count == 0)
					return false;

				node = m_Stack.Pop() as INNode;

				INNodeContainer container = node as INNodeContainer;

				if(container != null)
				{
					bool bVisitChildren	= true;

					if(m_nDepth != -1)
					{
						int depth = NNodeTree.DepthFromAncestor(m_Container, node);

						if(depth >= m_nDepth)
							bVisitChildren = false;
					}

					if(bVisitChildren)
					{
						NNodeList childList = container.Children(null);
						int cChildren		= childList.Count;
						// Pushing from first to last leaves the last child on top, so it and its
						// whole subtree are visited before its earlier siblings.
						for(int iChild = 0; iChild < cChildren; iChild++)
							m_Stack.Push(childList[iChild]);
					}
				}
			}
			while(m_Filter != null && !m_Filter.Filter(node));

			m_CurNode = node;
			return true;
		}
		private bool MoveNextDepthFirstPostOrder()
		{
			INNode node;

			do
			{
				if(m_Stack.Count == 0)
					return false;

				// Descends from the top node through the last unvisited child at each level,
				// pushing each one, until it reaches a leaf, a node at the depth limit, or a fully
				// visited container. That top node is then popped, so each node comes after all of
				// its expanded children.
				node = m_Stack.Peek() as INNode;

				bool bVisitChildren	= true;

				while(bVisitChildren)
				{
					INNodeContainer container = node as INNodeContainer;

					if(container == null)
						break;

					if(m_nDepth != -1)
					{
						int depth = NNodeTree.DepthFromAncestor(m_Container, node);

						if(depth >= m_nDepth)
							break;
					}

					NNodeList childList = container.Children(null);
					int cChildren		= childList.Count;
					bool bPushed		= false;
					for(int iChild = cChildren - 1; iChild >= 0; iChild--)
					{
						node = childList[iChild];
						if(!m_Visited.ContainsKey(node))
						{
							m_Stack.Push(node);
							bPushed = true;
							break;
						}
					}

					if(!bPushed)
						break;
				}

				node = m_Stack.Pop() as INNode;
				// Recording the node in m_Visited is what lets its parent be popped once all of
				// the parent's children are in the table.
				m_Visited.Add(node, null);
			}
			while(m_Filter != null && !m_Filter.Filter(node));

			m_CurNode = node;
			return true;
		}
		#endregion

		#region Data Members
		internal INFilter		m_Filter;
		internal int			m_nDepth;
		internal TreeTraversalOrder m_Order;
		internal INNodeContainer m_Container;
		internal INNode			m_CurNode;
		internal Stack			m_Stack;
		internal Hashtable		m_Visited;
		internal Queue			m_Queue;
		#endregion
	}
}
