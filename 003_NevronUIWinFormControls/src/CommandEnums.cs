using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Interactive state of a command.
	/// </summary>
	public enum CommandState
	{
		/// <summary>Neither hovered nor pressed.</summary>
		Default,
		/// <summary>Under the mouse or selected by the keyboard.</summary>
		Hovered,
		/// <summary>Pressed.</summary>
		Pushed,
		/// <summary>Showing its child menu.</summary>
		DroppedDown
	}

	/// <summary>
	/// What a command shows.
	/// </summary>
	public enum CommandStyle
	{
		/// <summary>The style of the command parent.</summary>
		Default,
		/// <summary>The image only.</summary>
		Image,
		/// <summary>The text only.</summary>
		Text,
		/// <summary>The image and the text.</summary>
		ImageAndText
	}

	/// <summary>
	/// How a command parent lays out its commands.
	/// </summary>
	public enum CommandLayout
	{
		/// <summary>One row.</summary>
		HorizontalSingleRow,
		/// <summary>Rows that wrap at the width of the parent.</summary>
		HorizontalWrapping,
		/// <summary>One column.</summary>
		VerticalSingleColumn,
		/// <summary>Columns that wrap at the height of the parent.</summary>
		VerticalWrapping,
		/// <summary>One column as wide as the widest command.</summary>
		VerticalMaxWidth
	}

	/// <summary>
	/// The kind of a command.
	/// </summary>
	[Flags]
	public enum CommandMeaning
	{
		/// <summary>An ordinary command.</summary>
		Normal = 1,
		/// <summary>A command hosting a control.</summary>
		ControlHost = 2,
		/// <summary>The options command at the end of a toolbar.</summary>
		Pendant = 4,
		/// <summary>A caption button of a maximised MDI child.</summary>
		Mdi = 8,
		/// <summary>A button in the caption of a floating toolbar.</summary>
		Caption = 16,
		/// <summary>The kinds a user works with: Normal and ControlHost.</summary>
		Default = Normal | ControlHost
	}

	/// <summary>
	/// The kind of a command context.
	/// </summary>
	public enum ContextType
	{
		/// <summary>Commands that are clicked.</summary>
		Simple,
		/// <summary>Commands hosting a combo box.</summary>
		ComboBox,
		/// <summary>Commands dropping down a list box.</summary>
		ListBox
	}

	/// <summary>
	/// Whether a command with child commands drops them down when clicked.
	/// </summary>
	public enum DropDownBehaviour
	{
		/// <summary>As the command parent decides.</summary>
		Default,
		/// <summary>Always drops down.</summary>
		AlwaysDropDown,
		/// <summary>Never drops down: the arrow part does.</summary>
		NeverDropDown
	}

	/// <summary>
	/// Whether a command shows its drop-down arrow.
	/// </summary>
	public enum ShowArrowStyle
	{
		/// <summary>When it has child commands.</summary>
		Default,
		/// <summary>Always.</summary>
		Always,
		/// <summary>Never.</summary>
		Never
	}

	/// <summary>
	/// What is redrawn after a command changes.
	/// </summary>
	public enum InvalidationType
	{
		/// <summary>Nothing.</summary>
		None,
		/// <summary>The bounds of the command.</summary>
		Bounds,
		/// <summary>The whole parent, laid out again.</summary>
		Total
	}

	/// <summary>
	/// What a hosted control does when it does not fit its parent.
	/// </summary>
	public enum ExceedBoundsLogic
	{
		/// <summary>As the command parent decides.</summary>
		Default,
		/// <summary>The command is hidden.</summary>
		Hide,
		/// <summary>The control is made smaller.</summary>
		Resize
	}

	/// <summary>
	/// How a command parent paints its background.
	/// </summary>
	public enum BackgroundType
	{
		/// <summary>With its renderer.</summary>
		ControlSpecific,
		/// <summary>It lets its parent show through.</summary>
		Transparent
	}

	/// <summary>
	/// What is measured again when the base size of menu commands is updated.
	/// </summary>
	public enum BaseSizeUpdateOptions
	{
		/// <summary>Everything.</summary>
		Total
	}
}
