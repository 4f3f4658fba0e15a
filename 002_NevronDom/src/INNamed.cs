namespace Nevron.Dom 
{	
	#region INNamed
	/// <summary>
	/// GetNodeText prefers this name over the type name.
	/// </summary>
	public interface INNamed
	{
        /// <summary>
        /// Gets or sets the name of the object
        /// </summary>
        string Name
        {
            get;
            set;
        }
	}
	#endregion
}
