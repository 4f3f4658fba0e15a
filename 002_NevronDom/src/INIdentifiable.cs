using System;

namespace Nevron.Dom 
{	
	#region IdentifierType		
	/// <summary>
	/// The type of an identifier
	/// </summary>
	public enum IdentifierType
	{
		/// <summary>
		/// These explicit values may be stored or compared as integers, so they must stay
		/// unchanged.
		/// </summary>
		Element = 0,
		Attribute = 1,
		Atom = 2
	}	
	#endregion
	
	#region INIdentifiable
	/// <summary>
	/// The integer id of an object.
	/// </summary>
	public interface INIdentifiable
	{
		/// <summary>
		/// Gets or sets the id of the object
		/// </summary>
		int Id
		{
			get;
			set;
		}		
	}
	#endregion
}
