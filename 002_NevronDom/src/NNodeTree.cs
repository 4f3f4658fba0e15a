using System;
using System.ComponentModel;
using Nevron.Utility;

namespace Nevron.Dom 
{
	#region NNodeTree
	/// <summary>
	/// Helper class to manipulate node trees.
	/// </summary>
    public class NNodeTree
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public NNodeTree()
		{
		}
		#endregion

		#region Methods

		/// <summary>
		/// Returns true if the specified node is a descendent of the specified ancestor
		/// </summary>
		/// <param name="ancestor">The ancestor in question</param>
		/// <param name="node">The descendent in question</param>
		/// <returns></returns>
        public static bool IsAncestorOfNode(INNode ancestor, INNode node)
		{
			// check the paramaters
			if (node == null) 
				throw new ArgumentNullException("node");
			// Only strict ancestors count, so a node is not its own ancestor and passing the same
			// node twice gives false.
			if (ancestor == null)
				throw new ArgumentNullException("ancestor");
				
			// starting with the parent of the node - go up the tree and see if the
			// ancestor is found
			for (INNode ancestorOfNode = node.ParentNode; 
				ancestorOfNode != null; 
				ancestorOfNode = ancestorOfNode.ParentNode)
			{
				// check the current ancestor for equality
				if (ancestorOfNode == ancestor)
					return true;
			}

			// nothing found			
			return false;
		}
		
		/// <summary>
		/// Returns the first ancestor of node for which the filter condition is true
		/// </summary>
		/// <param name="node"></param>
		/// <param name="filter"></param>
		/// <returns></returns>
        public static INNode FirstAncestor(INNode node, INFilter filter)
		{
			// check the parameter
			if (node == null) 
				throw new ArgumentNullException("node");
	
			// if no filter return the first ancestor
			if (filter == null)
				return node.ParentNode;
			
			// Starts at the parent, so the node itself is never tested against the filter.
			for (INNode ancestor = node.ParentNode; ancestor != null; ancestor = ancestor.ParentNode)
			{
				if (filter.Filter(ancestor))
					return ancestor;					
			}

			// nothing found			
			return null;
		}
		
		/// <summary>
		/// Returns the depth from an ancestor to a node down the tree
		/// </summary>
		/// <param name="ancestor"></param>
		/// <param name="node"></param>
		/// <returns></returns>
		public static int DepthFromAncestor(INNode ancestor, INNode node)
		{
			// check the parameter
			if (node == null) 
				throw new ArgumentNullException("node");
			// Identical nodes give 0, while a node that is not an ancestor throws. For example,
			// from a grandparent to its grandchild the depth is 2.
			if (ancestor == null)
				throw new ArgumentNullException("ancestor");

			// if we have identical objects - should 0
			if (node == ancestor)
				return 0;
			
			// starting with the parent of the node - assuming depth 1 go up the tree and see if the
			// ancestor is found
			int depth = 1;	
			// Each step up adds one to the depth. The loop ends at the root if the ancestor is
			// never met.
			for (INNode ancestorOfNode = node.ParentNode; ancestorOfNode != null; ancestorOfNode = ancestorOfNode.ParentNode)
			{
				// check the current ancestor for equality
				if (ancestorOfNode == ancestor)
					return depth;

				// increase the depth
				depth++;
			}

			// the specified ancestor is not an ancestor of this node
			throw new ArgumentException("The specified ancestor is not an ancestor of the specified node", "ancestor");
		}
		
		/// <summary>
		/// Returns the path of nodes from the topmost ancestor down to the node's parent.
		/// The node and ancestor are exclusive of the list.
		/// </summary>
		/// <param name="ancestor"></param>
		/// <param name="node"></param>
		/// <returns></returns>
		public static NNodeList PathFromAncestor(INNode ancestor, INNode node)
		{
			// first check if the the specified ancestor is an actual ancestor
			if (!IsAncestorOfNode(ancestor, node))
				return null;

			// the node parent is the starting node
			INNode currentNode = node.ParentNode;

			// check if the node parent is the ancestor
			if (currentNode == ancestor)
				return null;
				
			// the path container
			NNodeList path = new NNodeList();

			// going up the tree
			for (; currentNode != null; currentNode = currentNode.ParentNode)
			{
				// we have reached the ancestor
				if (currentNode == ancestor)
					return path;
					
				// insert the node as first item in the path
				// - notice that this introduce an n^2 complexity 
				// for building deep paths
				path.Insert(0, currentNode);				
			}
			
			// no path to the ancestor we have found 
			return null;
		}

		/// <summary>
		/// Returns true if this node can have children
		/// </summary>
		public static bool IsBranch(INNode node)
		{
			// Branch status depends only on the interface type, not on whether the node has
			// children.
			return node is INNodeContainer;
		}
		
		/// <summary>
		/// Gets the number of children of this node. 
		/// </summary>
        public static int BranchChildrenCount(INNode node, INFilter filter)
		{
			// A return of -1 separates non-branches from branches with zero matching children.
			INNodeContainer nodeContainer = node as INNodeContainer;
			if (nodeContainer != null) 
				return nodeContainer.ChildrenCount(filter);
			else
				return -1;
		}

		/// <summary>
		/// Gets the children of this node. If the node is not a branch it will return null. 
		/// </summary>
        public static NNodeList BranchChildren(INNode node, INFilter filter)
		{
			// check the parameter
			if (node == null) 
				throw new ArgumentNullException("node");
	
			INNodeContainer nodeContainer = node as INNodeContainer;
			if (nodeContainer != null) 
				return nodeContainer.Children(filter);
			else
				return null;
		}
		
		/// <summary>
		/// Gets the descendants of this node out to the specified depth. 
		/// </summary>
        public static NNodeList BranchDescendants(INNode node, INFilter filter, int depth)
		{
			// check the parameter
			if (node == null) 
				throw new ArgumentNullException("node");
	
			INNodeContainer nodeContainer = node as INNodeContainer;
			if (nodeContainer != null) 
				return nodeContainer.Descendants(filter, depth);
			else
				return null;
		}

		/// <param name="filter">Applied on the children at each level.</param>
        /// <returns>
        /// Returns the depth of the node - returns -1 if not a branch, 0 if the node is a branch
        /// with no children.
        /// </returns>
        public static int BranchDepth(INNode node, INFilter filter)
		{
            // A null node gives -1 here instead of throwing.
            if (!IsBranch(node)) return -1;

            // Starting at -1 makes a branch with no children return 0. A child branch that is a
            // leaf yields 1, and non-branch children add nothing beyond 0.
            int resultDepth = -1;
            
            NNodeList leaves = BranchChildren(node, filter);
            int count = leaves.Count;           

            int depthAtLevel = 0;
            for (int i = 0; i < count; i++)
            {
                depthAtLevel = BranchDepth(leaves[i], filter);
                if (depthAtLevel > resultDepth)
                    resultDepth = depthAtLevel;
            }

            return resultDepth + 1;
		}
		#endregion
	}
	#endregion
}
