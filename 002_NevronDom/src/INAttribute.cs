using System;

namespace Nevron.Dom 
{	
	#region INAttribute
	/// <summary>
	/// Named, cloneable values that sit in an attribute container.
	/// </summary>
	public interface INAttribute : ICloneable
	{
		/// <summary>
		/// Returns the name of the attribute
		/// </summary>
		string AttributeName
		{
			get;
		}
		
		/// <summary>
		/// Returns the full name of the attribute regardless of its relationhip
		/// with its owner attribute container
		/// </summary>
		/// <returns></returns>
		string FullAttributeName
		{
			get;
		}
		/// <summary>
		/// Returns the container of this attribute. If the attribute is a named attribute
		/// the attribute container may come not only from direct parent but also the ancestors, 
		/// else not. 
		/// </summary>
		INAttributeContainer AttributeContainer
		{
			get;
		}
	}
	#endregion
}
