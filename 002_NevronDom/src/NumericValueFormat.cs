namespace Nevron.Dom
{
	#region NumericValueFormat
	/// <summary>
	/// Predefined numeric formats of NNumericValueFormatter.
	/// </summary>
	public enum NumericValueFormat
	{
		/// <summary>
		/// General ("G").
		/// </summary>
		General,
		/// <summary>
		/// Currency ("C").
		/// </summary>
		Currency,
		/// <summary>
		/// Exponential ("E").
		/// </summary>
		Exponential,
		/// <summary>
		/// Percent ("P").
		/// </summary>
		Percent
	}
	#endregion
}
