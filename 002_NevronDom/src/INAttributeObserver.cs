namespace Nevron.Dom 
{	
	#region INAttributeObserver
	/// <summary>
	/// Interface to be implemented by containers of attributes.
	/// </summary>
	public interface INAttributeObserver
	{
		/// <summary>
		/// Invokes a property change on a contained attribute. The container is not allowed to change the attributes value.
		/// A return value of false indicates that the change must not take place. 
		/// </summary>
		/// <param name="attributeFullName">The path through the attributes to get to the property</param>
		/// <param name="propertyName"></param>
		/// <param name="newValue"></param>
		/// <returns></returns>
		bool OnAttributePropertyChanging(string attributeFullName, string propertyName, object newValue);		
		/// <summary>
		/// Invokes a notification that a property on a contained attribute has changed.
		/// </summary>
		/// <param name="attributeFullName"></param>
		/// <param name="propertyName"></param>
		void OnAttributePropertyChanged(string attributeFullName, string propertyName);		
		/// <summary>
		/// Invokes a notification that a contained attribute has changed.
		/// </summary>
		/// <param name="attributeFullName"></param>
		void OnAttributeChanged(string attributeFullName);
	}
	#endregion
}
