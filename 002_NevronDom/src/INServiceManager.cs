namespace Nevron.Dom 
{	
	#region INServiceManager
	/// <summary>
	/// A registry of services.
	/// </summary>
	public interface INServiceManager
	{
	}
	#endregion
}
