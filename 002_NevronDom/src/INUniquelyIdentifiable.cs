using System;

namespace Nevron.Dom 
{	
	#region INUniquelyIdentifiable
	/// <summary>
	/// The Guid must be unique among objects of the same type within one tree.
	/// </summary>
	public interface INUniquelyIdentifiable
	{
		/// <summary>
		/// Property that gets and set the unique id of the object.
		/// </summary>
		/// <remarks>
		/// A unique id is a unique value that must distinct this object from all other 
		/// objects of the same type in the node tree to which this object belongs. 
		/// </remarks>
        System.Guid UniqueId
		{
			get;
			set;
		}		
	}
	#endregion
}
