namespace Nevron.Dom
{
	#region INHistoryStateCallback
    /// <summary>
    /// Interface to be implemented by items that participate in the history mechanism.
    /// </summary>
	public interface INHistoryStateCallback
	{
        /// <summary>
        /// Invoked right before this object's state changes through the history service
        /// </summary>
        /// <param name="hint"></param>
		void OnStateChangingFromHistory(string hint);            
		/// <summary>
		/// Invoked right after this object's state has changed through the history service
		/// </summary>
		/// <param name="hint"></param>
		void OnStateChangedFromHistory(string hint);            
	}
	#endregion
}
