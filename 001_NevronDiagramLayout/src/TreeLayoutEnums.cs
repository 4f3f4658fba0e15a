using System.Drawing.Design;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Constants that define the alignment of child nodes in a tree layout 
	/// </summary>
	public enum TreeLayoutAlign
	{
		/// <summary>
		/// Align children to the left or top
		/// </summary>
		Near,

		/// <summary>
		/// Align children relative to their parent
		/// </summary>
		Center,

		/// <summary>
		/// Align children to the right or bottom
		/// </summary>
		Far
	}

	/// <summary>
	/// Constants that define the direction of expansion for a tree layout 
	/// </summary>
	public enum TreeLayoutExpand
	{
		/// <summary>
		/// Specifies that children will expand from top to bottom
		/// </summary>
		TopToBottom,

		/// <summary>
		/// Specifies that children will expand from bottom to top
		/// </summary>
		BottomToTop,

		/// <summary>
		/// Specifies that children will expand from left to right
		/// </summary>
		LeftToRight,

		/// <summary>
		/// Specifies that children will expand from right to left
		/// </summary>
		RightToLeft
	}

	/// <summary>
	/// Constants that define how specific level should be resized during expand operations
	/// </summary>
	public enum TreeLayoutExpandResize
	{
		/// <summary>
		/// Do not resize nodes
		/// </summary>
		DoNotResize,

		/// <summary>
		/// Resize all nodes to the max expand size 
		/// </summary>
		EqualToMaxSize,

		/// <summary>
		/// Resize all nodes to the max expand size of their level
		/// </summary>
		EqualToMaxLevelSize
	}

	/// <summary>
	/// Constants that define how specific level should be resized during span operations
	/// </summary>
	public enum TreeLayoutSpanResize
	{
		/// <summary>
		/// Do not resize nodes
		/// </summary>
		DoNotResize,

		/// <summary>
		/// Resize all nodes to the max span size 
		/// </summary>
		EqualToMaxSize,

		/// <summary>
		/// Resize all nodes to the max span size of their level
		/// </summary>
		EqualToMaxLevelSize,

		/// <summary>
		/// Resize all nodes to the max span size of their respective children
		/// </summary>
		EqualToChildrenSize
	}

	/// <summary>
	/// Constants that define the layout scheme of a tree layout 
	/// </summary>
	public enum TreeLayoutScheme
	{
		/// <summary>
		/// Normal tree layout
		/// </summary>
		Normal,

		/// <summary>
		/// Normal compressed tree layout - the tree is laid-out top-to-bottom then left-to-right
		/// </summary>
		NormalCompressed,

		/// <summary>
		/// Containment tree layout
		/// </summary>
		Containment,

		/// <summary>
		/// Explorer tree layout (left-to-right)
		/// </summary>
		Explorer
	}

	/// <summary>
	/// Constants that define the extents of the Tree layout in a graph that has multiple incoming trees
	/// </summary>
	public enum TreeLayoutTarget
	{
		/// <summary>
		/// Layout only the subtree
		/// </summary>
		SubTree,

		/// <summary>
		/// Layout the entire tree
		/// </summary>
		EntireTree
	}
}
