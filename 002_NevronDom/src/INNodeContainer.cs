using System.Collections;
using Nevron.Utility;

namespace Nevron.Dom 
{
	#region INNodeContainer
	/// <summary>
	/// Specifies a node container
	/// </summary>
	public interface INNodeContainer : INNode
	{
		/// <summary>
		/// Returns the index of the specified node
		/// </summary>
		/// <param name="node"></param>
		/// <returns></returns>
		int IndexOfChild(INNode node);
		/// <summary>
		/// Returns the node at the specified index
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		INNode GetChildAt (int index);
		/// <summary>
		/// Sets the node to the specified index
		/// </summary>
		/// <param name="node"></param>
		/// <param name="index"></param>
		/// <returns></returns>
		int SetChildIndex (INNode node, int index);
		/// <summary>
		/// Returns true if the node is a child of this node 
		/// </summary>
		/// <param name="node"></param>
		/// <returns></returns>
		bool IsChild(INNode node);
		
        /// <summary>
		/// Counts only the immediate children of this container
		/// </summary>
		/// <returns></returns>
        int ChildrenCount(INFilter filter);
        /// <summary>
		/// Returns only the immediate children of this container
		/// </summary>
		/// <returns></returns>
        NNodeList Children(INFilter filter);
		/// <summary>
		/// Accumulates the immediate children of this container into
		/// the specified list
		/// </summary>
		/// <param name="filter"></param>
		/// <param name="list"></param>
        void AccumulateChildren(INFilter filter, NNodeList list);
		/// <summary>
		/// Returns true if the specified node is a descendant of this container
		/// out to the specified depth
		/// </summary>
		/// <param name="node"></param>
		/// <param name="depth"></param>
        bool IsDescendant(INNode node, int depth);
		/// <summary>
		/// Counts the descendants out to the specified depth
        /// -1 Is unlimited depth
		///  0 Is "self", (or none)
		///  1 Is "children", and only children
		///  2 Is "children" and children of children
		///  3 ...
		///  4 ... 
		/// </summary>
		/// <param name="filter"></param>
		/// <param name="depth"></param>
		/// <returns></returns>
        int DescendantsCount(INFilter filter, int depth);
		/// <summary>
		/// Returns all descendants out to specified depth
		/// </summary>
		/// <param name="filter"></param>
		/// <param name="depth"></param>
        NNodeList Descendants(INFilter filter, int depth);
		/// <summary>
		/// Accumulates all descendants of specified depth.
		/// </summary>
		/// <param name="filter"></param>
		/// <param name="depth"></param>
		/// <param name="list"></param>
        void AccumulateDescendants(INFilter filter, int depth, NNodeList list);
		/// <summary>
		/// Returns the enumerator of this node for the specified filter
		/// </summary>
		/// <param name="filter"></param>
		/// <returns></returns>
        NNodeEnumerator GetEnumerator(INFilter filter);
		/// <summary>
		/// Returns the enumerator of this node
		/// </summary>
		/// <returns></returns>
		IEnumerator GetEnumerator();
	}
	#endregion
}
