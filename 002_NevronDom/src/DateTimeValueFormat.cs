namespace Nevron.Dom
{
	#region DateTimeValueFormat
	/// <summary>
	/// Predefined date and time formats of NDateTimeValueFormatter.
	/// </summary>
	public enum DateTimeValueFormat
	{
		/// <summary>
		/// Short date ("d").
		/// </summary>
		DateOnly,
		/// <summary>
		/// Long date ("D").
		/// </summary>
		LongDate,
		/// <summary>
		/// Short time ("t").
		/// </summary>
		TimeOnly,
		/// <summary>
		/// Long date and short time ("f").
		/// </summary>
		DateTime
	}
	#endregion
}
