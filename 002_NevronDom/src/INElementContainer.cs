using System;

namespace Nevron.Dom 
{	
	#region INElementContainer
	/// <summary>
	/// An element that can contain elements.
	/// </summary>
	public interface INElementContainer : INElement, INIdentifiable,
		INUniquelyIdentifiable, INAttributeContainer, INAttributeObserver,
		ICloneable, INNodeContainer, INNode
	{
		/// <summary>
		/// Returns the child with the specified id
		/// </summary>
		/// <param name="id"></param>
		/// <returns></returns>
		INElement GetChildFromId (int id);
		/// <summary>
		/// Returns the child with the specified unique id
		/// </summary>
		/// <param name="uid"></param>
		/// <returns></returns>
		INElement GetChildFromUniqueId(Guid uid);
		/// <summary>
		/// Gets the descendant item with the specified id
		/// </summary>
		/// <param name="id"></param>
		/// <param name="depth"></param>
		/// <returns>The item if found else null</returns>
		INElement GetDescendantFromId(int id, int depth);
		/// <summary>
		/// Gets the descendant item with the specified unique id
		/// </summary>
		/// <param name="uid"></param>
		/// <param name="depth"></param>
		/// <returns>The item if found else null</returns>
		INElement GetDescendantFromUniqueId(Guid uid, int depth);
	}
	#endregion
}
