using System;
using System.Collections;

namespace Nevron.Dom 
{	
	#region INElement
	/// <summary>
	/// A node that has ids, attributes and a free Tag. Both clone methods remap unique ids through
	/// the supplied Hashtable.
	/// </summary>
	public interface INElement : INNode, INIdentifiable,
		INUniquelyIdentifiable, INAttributeContainer, INAttributeObserver,
		ICloneable
	{
		/// <summary>
		/// The tag property that can be used to associate
		/// tags with elements to be used by the invoking application.
		/// </summary>
		object Tag 
		{
			get;
			set;
		}
		
		/// <summary>
		/// Clone this node with new unique ids for the unique id attributes
		/// </summary>
		/// <param name="mapUIds"></param>
		/// <returns></returns>
		INElement CloneWithNewUniqueId(Hashtable mapUIds);
		/// <summary>
		/// Replaces foreign unique ids
		/// </summary>
		/// <param name="mapUIds"></param>
		/// <param name="makeNotFoundEmpty"></param>
		void ReplaceForeignUniqueIds (Hashtable mapUIds, bool makeNotFoundEmpty);
	}
	#endregion
}
