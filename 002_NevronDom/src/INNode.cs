namespace Nevron.Dom 
{
	#region INNode
	/// <summary>
	/// Describes the basics of a node structure.
	/// </summary>
	public interface INNode
	{
		/// <summary>
		/// Gets the root node of the model
		/// </summary>
		INNode RootNode
		{
			// Gets the topmost node of the tree.
			get;
		}
		/// <summary>
		/// Gets the parent of this node
		/// </summary>
		INNode ParentNode
		{
			get;
		}
		
	}
	#endregion
}
