using System;

namespace Nevron.UI.WinForm.Controls
{
	#region TabAlign
	/// <summary>
	/// The side of the strip at which the tabs stand.
	/// </summary>
	public enum TabAlign
	{
		/// <summary>Tabs at the top.</summary>
		Top,
		/// <summary>Tabs at the bottom.</summary>
		Bottom,
		/// <summary>Tabs at the left.</summary>
		Left,
		/// <summary>Tabs at the right.</summary>
		Right
	}
	#endregion

	#region TabStyle
	/// <summary>
	/// The look of the tabs.
	/// </summary>
	public enum TabStyle
	{
		/// <summary>Rounded property-page tabs; the selected tab is raised.</summary>
		Standard,
		/// <summary>Flat document tabs that abut each other.</summary>
		MultiDocument,
		/// <summary>Tabs drawn as push buttons.</summary>
		Buttons
	}
	#endregion

	#region TabFitMode
	/// <summary>
	/// How the tabs fit into the strip.
	/// </summary>
	public enum TabFitMode
	{
		/// <summary>Tabs keep their measured size; the strip may scroll.</summary>
		None,
		/// <summary>Tabs shrink to fit into the strip.</summary>
		Shrink
	}
	#endregion

	#region TabTextVisibility
	/// <summary>
	/// Which tabs show their text.
	/// </summary>
	public enum TabTextVisibility
	{
		/// <summary>Every tab shows its text.</summary>
		All,
		/// <summary>Only the selected tab shows its text.</summary>
		SelectedOnly
	}
	#endregion

	#region TextOrientation
	/// <summary>
	/// The direction of the tab text.
	/// </summary>
	public enum TextOrientation
	{
		/// <summary>Horizontal on top and bottom tabs, vertical on left and right tabs.</summary>
		Automatic,
		/// <summary>Horizontal text.</summary>
		Horizontal,
		/// <summary>Text turned by 90 degrees.</summary>
		Vertical90,
		/// <summary>Text turned by 270 degrees.</summary>
		Vertical270
	}
	#endregion

	#region SeparatorStyle
	/// <summary>
	/// The look of an NTabSeparator.
	/// </summary>
	public enum SeparatorStyle
	{
		/// <summary>An empty gap.</summary>
		Space,
		/// <summary>A gap with an etched line.</summary>
		Etched
	}
	#endregion

	#region NCloseButtonStyle
	/// <summary>
	/// The kind of a tab strip button.
	/// </summary>
	public enum NCloseButtonStyle
	{
		/// <summary>Close button (a cross).</summary>
		Close,
		/// <summary>Scrolls the tabs back.</summary>
		LeftScroll,
		/// <summary>Scrolls the tabs forward.</summary>
		RightScroll,
		/// <summary>Drops down the list of tabs.</summary>
		DropDown
	}
	#endregion

	#region TabSpaceMode
	/// <summary>
	/// Who decides the space between tabs.
	/// </summary>
	public enum TabSpaceMode
	{
		/// <summary>The palette decides the space.</summary>
		Automatic,
		/// <summary>The TabSpace of the strip is used.</summary>
		Custom
	}
	#endregion
}
