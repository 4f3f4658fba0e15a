using System;

namespace Nevron.UI.WinForm.Controls
{
	#region HitButton
	/// <summary>
	/// Specifies the part of a scroll bar under a point, and whether the mouse presses it.
	/// The first (left or top) button is the down arrow, the second (right or bottom) the up arrow.
	/// </summary>
	public enum HitButton
	{
		/// <summary>No part.</summary>
		None,
		/// <summary>The first button, which decreases the value.</summary>
		DownArrow,
		/// <summary>The first button, pressed.</summary>
		DownArrowPressed,
		/// <summary>The second button, which increases the value.</summary>
		UpArrow,
		/// <summary>The second button, pressed.</summary>
		UpArrowPressed,
		/// <summary>The thumb.</summary>
		Thumb,
		/// <summary>The thumb, pressed.</summary>
		ThumbPressed,
		/// <summary>The track between the first button and the thumb.</summary>
		BeforeThumb,
		/// <summary>The track between the first button and the thumb, pressed.</summary>
		BeforeThumbPressed,
		/// <summary>The track between the thumb and the second button.</summary>
		AfterThumb,
		/// <summary>The track between the thumb and the second button, pressed.</summary>
		AfterThumbPressed,
		/// <summary>Same as DownArrowPressed.</summary>
		FirstButtonPressed = DownArrowPressed,
		/// <summary>Same as UpArrow.</summary>
		SecondButton = UpArrow,
		/// <summary>Same as UpArrowPressed.</summary>
		SecondButtonPressed = UpArrowPressed
	}
	#endregion

	#region ProgressBarStyle
	/// <summary>
	/// Specifies how an NProgressBar draws its progress.
	/// </summary>
	public enum ProgressBarStyle
	{
		/// <summary>One solid bar.</summary>
		Solid,
		/// <summary>Separate blocks, SegmentStep wide.</summary>
		Segments
	}
	#endregion

	#region BandState
	/// <summary>
	/// Specifies whether an NBand shows its content or only its caption.
	/// </summary>
	public enum BandState
	{
		/// <summary>Only the caption shows.</summary>
		Collapsed,
		/// <summary>The band fills the free height of its panel bar.</summary>
		Expanded
	}
	#endregion

	#region BorderPart
	/// <summary>
	/// Specifies the edges of a band caption that get a border line.
	/// </summary>
	[Flags]
	public enum BorderPart
	{
		/// <summary>No edge.</summary>
		None = 0,
		/// <summary>The top edge.</summary>
		Top = 1,
		/// <summary>The bottom edge.</summary>
		Bottom = 2
	}
	#endregion
}
