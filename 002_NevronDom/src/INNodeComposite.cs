namespace Nevron.Dom
{
	#region INNodeComposite
	/// <summary>
	/// A node container that allows insertion of children.
	/// </summary>
    public interface INNodeComposite : INNodeContainer, INNode
	{
		/// <summary>
		/// Inserts the specified node at the end of the children collection.
		/// </summary>
		/// <param name="node"></param>
		void AddChild(INNode node);
        /// <summary>
        /// Inserts the specified child at the given index.
        /// </summary>
		/// <param name="index">The index of the child to insert</param>
		/// <param name="node"></param>
        /// <remarks>
        /// Can throw exceptions only if CanInsert returns false.
        /// </remarks>
		void InsertChild(int index, INNode node);
		/// <summary>
		/// Returns true if the specified node can be inserted at the given index.
		/// </summary>
		/// <param name="index"></param>
		/// <param name="node"></param>
        /// <returns>True if inserted else false</returns> 		
		bool CanInsertChild(int index, INNode node);
		/// <summary>
		/// Removes the specified node
		/// </summary>
		/// <param name="node"></param>
        /// <remarks>
        /// Can throw exception if CanRemoveChild returns false.
        /// </remarks>
		void RemoveChild (INNode node);
		/// <summary>
		/// Removes the child at the specified index
		/// </summary>
		/// <param name="index"></param>
        /// <remarks>
        /// Can throw exception if CanRemoveChild returns false.
        /// </remarks>
		void RemoveChildAt (int index);
		/// <summary>
		/// Removes all children
		/// </summary>
        /// <remarks>
        /// If one or more childs cannot be removed exception is thrown.
        /// </remarks>
		void RemoveAllChildren ();
        /// <summary>
        /// Checks if the specified node can be removed
        /// </summary>
        /// <param name="node"></param>
        /// <returns>True if the node is contained in the composite and if it is can be removed</returns>
		bool CanRemoveChild(INNode node);
	}
	#endregion
}
