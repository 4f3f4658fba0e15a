using System;
using Nevron.Utility;

namespace Nevron.Dom 
{	
	#region INDocument
	/// <summary>
	/// The root element. It keeps lookup by id and by unique id for every registered element, which
	/// elements maintain through RegisterElement and UnregisterElement.
	/// </summary>
	public interface INDocument : INElementContainer, INElement, INIdentifiable,
									INUniquelyIdentifiable, INAttributeContainer, INAttributeObserver,
									ICloneable, INNodeContainer, INNode, INServiceProvider, INReferenceProvider
	{		
        /// <summary>
		/// Returns the element from its id stored in the element
        /// If not found return is null
        /// </summary>
        /// <param name="id">The id of an element</param>
        /// <returns>Null if not found or the element from it's id</returns>
        INElement GetElementFromId(int id);
		/// <summary>
		/// Returns the element from its unique id
		/// If not found return is null
		/// </summary>
		/// <param name="uid"></param>
		/// <returns>Null if not found or the element from it's unique id</returns>
        INElement GetElementFromUniqueId(System.Guid uid);
		/// <summary>
		/// Registers the specified element as an element within this container
		/// </summary>
		/// <param name="element"></param>
		/// <remarks>
		/// This method is usually called by INElement.OnSetContainer(INElementContainer container)
		/// to register the element in the specified container.
		/// </remarks>
        void RegisterElement(INElement element);
		/// <summary>
		/// Unregisters the specified element as an element within this container
		/// </summary>
		/// <param name="element"></param>
		/// <remarks>
		/// This method is usually called on INElement.OnSetContainer(INElementContainer container)
		/// to unregister the element with the old container
		/// </remarks>
		void UnregisterElement(INElement element);
	}
	#endregion
}
