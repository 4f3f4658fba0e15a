namespace Nevron.Dom 
{	
	#region INIndexedAttributeContainer
	/// <summary>
	/// An attribute container that contains attributes by index as well.
	/// </summary>
	public interface INIndexedAttributeContainer
	{
		/// <summary>
		/// Returns the attribute by name and index if any
		/// </summary>
		/// <param name="attributeName"></param>
		/// <param name="index"></param>
        /// <returns>Null if not found or the attribute by the specified name and index</returns>
		INAttribute GetAttributeByNameAt(string attributeName, int index);
		/// <summary>
		/// Returns the attribute at the specified index
		/// </summary>
		/// <param name="index"></param>
        /// <returns>Null if not found or the attributes at the specified index</returns>
		NAttributeList GetAttributesAt(int index);
		/// <summary>
		/// Get the count of the attributes
		/// </summary>
        /// <returns>The amount of attributes</returns>
		int GetAttributesCount();				
	}
	#endregion
}
