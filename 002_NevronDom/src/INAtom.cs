namespace Nevron.Dom 
{	
	#region INAtom
	/// <summary>
	/// An indexed sub-part of an atomic element.
	/// </summary>
	public interface INAtom
	{
	}
	#endregion
}
