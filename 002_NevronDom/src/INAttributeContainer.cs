namespace Nevron.Dom 
{	
	#region INAttributeContainer
	/// <summary>
	/// A store of attributes that can be read and written by name.
	/// </summary>
	public interface INAttributeContainer
	{
		/// <summary>
		/// Gets the attributes of the container
		/// </summary>
		NAttributeList Attributes
		{
			get;
		}		
		/// <summary>
		/// Returns the attribute name of the specified attribute.
		/// If the attribute is in no container, this function must return null.
		/// </summary>
		/// <param name="attribute"></param>
		/// <returns></returns>
		string GetAttributeName(INAttribute attribute);
		/// <summary>
		/// Returns the attribute with the specified name
		/// </summary>
		/// <param name="attributeName"></param>
		INAttribute GetAttributeByName(string attributeName);
		/// <summary>
		/// Sets an attribute with a specified name.
		/// </summary>
		/// <param name="attributeName">The name to which to assign attribute</param>
		/// <param name="attribute">An attribute to assign to the specified name</param>
		void SetAttributeByName(string attributeName, INAttribute attribute);
	}
	#endregion
}
