namespace Nevron.Dom 
{	
	#region INValueFormatter
	/// <summary>
	/// Formats a value as text.
	/// </summary>
	public interface INValueFormatter
	{
		/// <summary>
		/// Formats the supplied value.
		/// </summary>
		/// <param name="value">The value that will be formatted.</param>
		/// <returns>The formatted text.</returns>
		string FormatValue(object value);
	}
	#endregion
}
