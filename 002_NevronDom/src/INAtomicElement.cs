using System;

namespace Nevron.Dom 
{	
	#region INAtomicElement
	/// <summary>
	/// An element made of indexed atoms. Valid indexes run from 0 to AtomsCount - 1.
	/// </summary>
	public interface INAtomicElement : INElement, INNode, INIdentifiable,
										INUniquelyIdentifiable, INAttributeContainer, 
										INAttributeObserver, ICloneable
	{		
		/// <summary>
		/// Returns the number of atoms
		/// </summary>
		/// <returns></returns>
		int AtomsCount
		{
			get;
		}
		/// <summary>
		/// Returns the atom with the specified index
		/// </summary>
		/// <param name="index">the index</param>
		/// <returns>the atom with the specified index</returns>
		INAtom GetAtomAt(int index); 
	}
	#endregion
}
