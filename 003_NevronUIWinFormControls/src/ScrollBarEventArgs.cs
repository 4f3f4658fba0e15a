using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents the method that handles the ValueChanged event of an NScrollBar.
	/// </summary>
	public delegate void ScrollBarEventHandler(object sender, ScrollBarEventArgs e);

	/// <summary>
	/// Data of the ValueChanged event of an NScrollBar.
	/// </summary>
	public class ScrollBarEventArgs : EventArgs
	{
		#region Constructors
		/// <summary>
		/// Creates the data for a change of the scroll bar's value.
		/// </summary>
		/// <param name="scrollBar">The scroll bar whose value changed.</param>
		/// <param name="oldValue">The value before the change.</param>
		public ScrollBarEventArgs(NScrollBar scrollBar, int oldValue)
		{
			m_ScrollBar = scrollBar;
			m_nOldValue = oldValue;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the scroll bar whose value changed.
		/// </summary>
		public NScrollBar ScrollBar
		{
			get { return m_ScrollBar; }
		}
		/// <summary>
		/// Gets the value before the change.
		/// </summary>
		public int OldValue
		{
			get { return m_nOldValue; }
		}
		#endregion

		#region Fields
		internal NScrollBar m_ScrollBar;
		internal int m_nOldValue;
		#endregion
	}
}
