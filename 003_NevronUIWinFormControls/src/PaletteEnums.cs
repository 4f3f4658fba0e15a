using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Which values of a higher level palette change a palette takes.
	/// </summary>
	public enum PaletteInheritance
	{
		/// <summary>All values.</summary>
		All
	}

	/// <summary>
	/// 3-D style of borders and buttons.
	/// </summary>
	public enum Style3D
	{
		/// <summary>Raised and sunken edges.</summary>
		Light3D,
		/// <summary>Single-line borders.</summary>
		Flat,
		/// <summary>Highlighted flat look.</summary>
		XP
	}

	/// <summary>
	/// Colour scheme of a palette.
	/// </summary>
	public enum ColorScheme
	{
		/// <summary>The system colours.</summary>
		WindowsDefault = 0
	}

	/// <summary>
	/// Style of buttons drawn with a palette.
	/// </summary>
	public enum ButtonStylePalette
	{
		/// <summary>Flat buttons.</summary>
		Flat
	}

	/// <summary>
	/// Appearance of scroll bars drawn with a palette.
	/// </summary>
	public enum Appearance
	{
		/// <summary>The system look.</summary>
		WindowsDefault
	}

	/// <summary>
	/// Appearance of tab controls drawn with a palette.
	/// </summary>
	public enum AppearanceType
	{
		/// <summary>The system look.</summary>
		WinXPDefault
	}

	/// <summary>
	/// Style family of a palette.
	/// </summary>
	public enum NStyle
	{
		/// <summary>Blended colours.</summary>
		Blend
	}

	/// <summary>
	/// Role of a palette in the control that owns it.
	/// </summary>
	public enum PaletteRole
	{
		/// <summary>The control's own palette.</summary>
		Default
	}

	/// <summary>
	/// 3-D border styles.
	/// </summary>
	public enum BorderStyle3D
	{
		/// <summary>No border.</summary>
		None,
		/// <summary>A single line.</summary>
		Flat,
		/// <summary>The style the control picks.</summary>
		UseDefault,
		/// <summary>Raised outer edge.</summary>
		RaisedOuter,
		/// <summary>Raised inner edge.</summary>
		RaisedInner,
		/// <summary>Raised outer and inner edges.</summary>
		Raised,
		/// <summary>Sunken outer edge.</summary>
		SunkenOuter,
		/// <summary>Sunken inner edge.</summary>
		SunkenInner,
		/// <summary>Sunken outer and inner edges.</summary>
		Sunken,
		/// <summary>Sunken outer and raised inner edge.</summary>
		Etched,
		/// <summary>Raised outer and sunken inner edge.</summary>
		Bump,
		/// <summary>A raised frame: raised outer edge, sunken inner edge and a face line.</summary>
		RaisedFrame
	}

	/// <summary>
	/// Interactive state of a button.
	/// </summary>
	public enum InteractiveState
	{
		/// <summary>Neither hovered nor pressed.</summary>
		Default,
		/// <summary>Under the mouse.</summary>
		Hovered,
		/// <summary>Pressed.</summary>
		Pressed
	}

	/// <summary>
	/// A direction.
	/// </summary>
	public enum Direction
	{
		/// <summary>None.</summary>
		None,
		/// <summary>Left.</summary>
		Left,
		/// <summary>Right.</summary>
		Right,
		/// <summary>Up.</summary>
		Top,
		/// <summary>Down.</summary>
		Bottom
	}

	/// <summary>
	/// Style of a size grip.
	/// </summary>
	public enum GripperStyle
	{
		/// <summary>The control decides whether a grip shows.</summary>
		Automatic,
		/// <summary>The grip style of the palette.</summary>
		Built_In,
		/// <summary>Diagonal lines.</summary>
		Diagonal,
		/// <summary>Small squares in a triangle.</summary>
		WinClassicRectangular
	}

	/// <summary>
	/// What an option button does when clicked.
	/// </summary>
	public enum OptionButtonMode
	{
		/// <summary>Drops down a menu.</summary>
		DropDown,
		/// <summary>Opens a modal dialog.</summary>
		Modal
	}
}
