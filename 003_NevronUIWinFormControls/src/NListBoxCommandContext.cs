namespace Nevron.UI.WinForm.Controls
{
	using Nevron.Utility;

	#region NListBoxCommandContext
	/// <summary>
	/// A command context shared by list box commands.
	/// </summary>
	public class NListBoxCommandContext : NCommandContext
	{
		#region Constructor
		public NListBoxCommandContext()
		{
			m_ContextType = ContextType.ListBox;
			m_Properties.m_btnDropDown = ShowArrowStyle.Default;
		}
		#endregion

		#region Virtual Methods
		/// <summary>
		/// Invoked to populate a list. The given list is the popup list from a NListBox command.
		/// </summary>
		/// <param name="list">The list to populate.</param>
		protected internal virtual void PopulateList(NListBox list)
		{
		}
		/// <summary>
		/// Invoked when the user commits a selection of one or more items from the command's popup list.
		/// The most logical use of this method is to perform the action(s) that match(es) the selected item(s) in the popup list.
		/// </summary>
		/// <param name="selectionCount">The number of selected items.</param>
		protected internal virtual void OnSelectionCommited(int selectionCount)
		{
		}
		/// <summary>
		/// Invoked when the command is about to measure and needs to know the preffered width of the popup list.
		/// The given list is the popup list of a NListBoxCommand.
		/// </summary>
		/// <returns>The preffered width of the popup list.</returns>
		protected internal virtual int QueryListWidth(NListBox list)
		{
			// Zero makes the popup fall back to its minimum width of 150.
			return 0;
		}
		/// <summary>
		/// Invoked when the command needs to know the description for the selected items in the popup list. Returning a null text from this method
		/// will produce "Undo" on the button in the command default popup.
		/// </summary>
		/// <returns>The description for the selected items in the popup list.</returns>
		protected internal virtual string QueryDescription(NListBox list)
		{ 
			// Null makes the label read "Undo".
			return null; 
		}
		#endregion
	}
	#endregion
}
