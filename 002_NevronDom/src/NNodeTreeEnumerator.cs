/*
 * Walks the tree under a root container breadth first, depth first pre-order or depth first
 * post-order, yielding one node per MoveNext. Breadth first keeps pending nodes in a queue and the
 * depth first orders keep them in a stack; post-order also records emitted nodes in a hashtable. A
 * depth limit stops containers from being expanded, while the filter only decides which visited
 * nodes are returned, so rejected nodes still have their children walked.
 */
using System;

using Nevron.Utility;
using System.Collections;

namespace Nevron.Dom
{
	/// <summary>
	/// NNodeTreeEnumerator can traverse the tree rooted at a given INNodeContainer in various orders
	/// and  return all the nodes that conform to a specified INFilter .
	/// </summary>	
	public class NNodeTreeEnumerator : IEnumerator
	{
		#region Constructor
		public NNodeTreeEnumerator(INNodeContainer container, TreeTraversalOrder order)
		{
			Initialize(container, null, -1, order);
		}
		public NNodeTreeEnumerator(INNodeContainer container, INFilter  filter, int depth, TreeTraversalOrder order)
		{
			Initialize(container, filter, depth, order);
		}
		#endregion

		#region IEnumerator Members
		#region Properties
		/// <summary>
		/// With no current node, this throws "Enum Ended" if the pending collection is empty, as
		/// after a walk that matched nothing, and "Enum Not Started" otherwise.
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
		/// Rebuilds the pending collection so it holds only the root, which is therefore the first
		/// node considered; m_Visited is created only for post-order.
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

					// A depth of -1 means no limit. Otherwise a container whose DepthFromAncestor
					// from the root is at least m_nDepth is still returned, but its children are
					// not queued.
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
						for(int iChild = 0; iChild < cChildren; iChild++)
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
						// Pushing children from last to first leaves the first child on top of the
						// stack, so root R with children A and B yields R, A, B.
						for(int iChild = cChildren - 1; iChild >= 0; iChild--)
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

				// Peeks instead of popping. The inner loop keeps pushing the first unvisited child
				// of the node until it reaches a leaf, a node at the depth limit, or a container
				// whose children are all visited; only then is the top popped. For R with leaves A
				// and B this yields A, B, R.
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
					for(int iChild = 0; iChild < cChildren; iChild++)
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
				// Marking the node lets later calls skip it when they look for an unvisited child,
				// which is how its parent eventually gets popped.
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
