namespace Nevron.Dom 
{	
	#region INElementComposite
	/// <summary>
	/// An element container whose children can be inserted and removed. Insertions and removals
	/// in a composite of this kind are recorded for undo / redo.
	/// </summary>
	public interface INElementComposite : INElementContainer, INNodeComposite
	{
	}
	#endregion
}
