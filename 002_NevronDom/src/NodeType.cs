namespace Nevron.Dom
{
	#region NodeType
	/// <summary>
	/// The type of a node
	/// </summary>
	public enum NodeType
	{
		/// <summary>
		/// The values grow as the type becomes more specialised, from a plain node up to an element
		/// container.
		/// </summary>
		Node = 1,
		NodeContainer = 3,
		Element = 5,
		ElementContainer = 13
	}
	#endregion
}
