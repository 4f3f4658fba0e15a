namespace Nevron.Dom
{
	#region TreeTraversalOrder
	/// <summary>
	/// The order in which a tree is traversed
	/// </summary>
	public enum TreeTraversalOrder
	{
		/// <summary>
		/// These explicit values must stay fixed.
		/// </summary>
		BreadthFirst = 0,
		DepthFirstPostOrder = 1,
		DepthFirstPreOrder = 2
	}
	#endregion
}
