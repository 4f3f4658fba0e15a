// Stand-in for outside code: the permissions, interaction style, event arguments, interfaces and
// small enums of the outside Nevron.Diagram namespace, written from what the project's code calls.
using System;
using System.Windows.Forms;

namespace Nevron.Diagram
{
	#region NPermissions

	/// <summary>
	/// What the user may do with a model in the view (everything by default).
	/// </summary>
	[Serializable]
	public partial class NPermissions
	{
		/// <summary>
		/// Everything allowed.
		/// </summary>
		public NPermissions()
		{
			AllowXMove = true;
			AllowYMove = true;
			AllowXResize = true;
			AllowYResize = true;
			AllowRotate = true;
			AllowInplaceEdit = true;
		}

		/// <summary>Gets or sets whether the model may move horizontally.</summary>
		public bool AllowXMove { get; set; }
		/// <summary>Gets or sets whether the model may move vertically.</summary>
		public bool AllowYMove { get; set; }
		/// <summary>Gets or sets whether the model may be resized horizontally.</summary>
		public bool AllowXResize { get; set; }
		/// <summary>Gets or sets whether the model may be resized vertically.</summary>
		public bool AllowYResize { get; set; }
		/// <summary>Gets or sets whether the model may be rotated.</summary>
		public bool AllowRotate { get; set; }
		/// <summary>Gets or sets whether the text may be edited in place.</summary>
		public bool AllowInplaceEdit { get; set; }
	}

	#endregion

	#region NInteractionStyle

	/// <summary>
	/// Predefined sets of handles.
	/// </summary>
	[Serializable]
	public enum InteractionStyleScheme
	{
		/// <summary>Bounds handles.</summary>
		Bounds = 0,
		/// <summary>Rotated bounds handles.</summary>
		RotatedBounds = 1,
		/// <summary>Rotation handle.</summary>
		Rotate = 2,
		/// <summary>Point handles.</summary>
		Points = 3,
		/// <summary>No handles.</summary>
		None = 4
	}

	/// <summary>
	/// Which handles the view offers for a model.
	/// </summary>
	[Serializable]
	public partial class NInteractionStyle
	{
		/// <summary>
		/// Bounds, rotation and point handles.
		/// </summary>
		public NInteractionStyle()
		{
			EditBounds = true;
			EditRotatedBounds = true;
			EditRotation = true;
			EditBasePoints = true;
			EditControlPoints = true;
			EditMidPoints = true;
			EditStartEndPoints = true;
			EditPinPosition = true;
			EditPlugs = true;
			EditPorts = true;
		}
		/// <summary>
		/// The handles of a scheme.
		/// </summary>
		public NInteractionStyle(InteractionStyleScheme scheme)
			: this()
		{
			EditBounds = scheme == InteractionStyleScheme.Bounds;
			EditRotatedBounds = scheme == InteractionStyleScheme.RotatedBounds;
			EditRotation = scheme == InteractionStyleScheme.Rotate || scheme == InteractionStyleScheme.RotatedBounds;
			EditNothing = scheme == InteractionStyleScheme.None;
		}

		/// <summary>Gets or sets whether base points can be edited.</summary>
		public bool EditBasePoints { get; set; }
		/// <summary>Gets or sets whether the bounds can be edited.</summary>
		public bool EditBounds { get; set; }
		/// <summary>Gets or sets whether control points can be edited.</summary>
		public bool EditControlPoints { get; set; }
		/// <summary>Gets or sets whether mid points can be edited.</summary>
		public bool EditMidPoints { get; set; }
		/// <summary>Gets or sets whether nothing can be edited on the canvas.</summary>
		public bool EditNothing { get; set; }
		/// <summary>Gets or sets whether the pin can be moved.</summary>
		public bool EditPinPosition { get; set; }
		/// <summary>Gets or sets whether plugs can be edited.</summary>
		public bool EditPlugs { get; set; }
		/// <summary>Gets or sets whether ports can be edited.</summary>
		public bool EditPorts { get; set; }
		/// <summary>Gets or sets whether the rotated bounds can be edited.</summary>
		public bool EditRotatedBounds { get; set; }
		/// <summary>Gets or sets whether the rotation can be edited.</summary>
		public bool EditRotation { get; set; }
		/// <summary>Gets or sets whether the end points can be edited.</summary>
		public bool EditStartEndPoints { get; set; }
	}

	#endregion

	#region NMouseEventArgs

	/// <summary>
	/// Mouse event arguments of the view (X and Y in view-control coordinates).
	/// </summary>
	public partial class NMouseEventArgs : MouseEventArgs
	{
		/// <summary>
		/// Creates the arguments.
		/// </summary>
		public NMouseEventArgs(MouseButtons button, int clicks, int x, int y, int delta)
			: base(button, clicks, x, y, delta)
		{
		}
	}

	#endregion

	#region INInplaceEditControl

	/// <summary>
	/// A control that edits an element in place.
	/// </summary>
	public interface INInplaceEditControl
	{
		/// <summary>
		/// Gets or sets the edited element.
		/// </summary>
		INDiagramElement Node { get; set; }
		/// <summary>
		/// Places the control for the given transforms.
		/// </summary>
		void Transform(NTransform sceneToDevice, NTransform worldToDevice);
	}

	#endregion

	#region Enums

	/// <summary>
	/// Alignment of content in a box.
	/// </summary>
	[Serializable]
	public enum NContentAlignment
	{
		/// <summary>Top left.</summary>
		TopLeft,
		/// <summary>Top centre.</summary>
		TopCenter,
		/// <summary>Top right.</summary>
		TopRight,
		/// <summary>Middle left.</summary>
		MiddleLeft,
		/// <summary>Middle centre.</summary>
		MiddleCenter,
		/// <summary>Middle right.</summary>
		MiddleRight,
		/// <summary>Bottom left.</summary>
		BottomLeft,
		/// <summary>Bottom centre.</summary>
		BottomCenter,
		/// <summary>Bottom right.</summary>
		BottomRight
	}

	/// <summary>
	/// How a model inside a container follows the container's transform.
	/// </summary>
	[Serializable]
	public enum TransformInContainer
	{
		/// <summary>Follows fully.</summary>
		Full,
		/// <summary>Follows the translation only.</summary>
		TranslateOnly
	}

	/// <summary>
	/// How a container passes its transform to its children.
	/// </summary>
	[Serializable]
	public enum TransformChildren
	{
		/// <summary>Fully.</summary>
		Full,
		/// <summary>Not at all.</summary>
		None
	}

	/// <summary>
	/// How the view changes the appearance of highlighted or selected shapes.
	/// </summary>
	[Serializable]
	public enum AppearanceChangeMode
	{
		/// <summary>No change.</summary>
		None,
		/// <summary>Changes are kept as made.</summary>
		PreserveAllModifications
	}

	/// <summary>
	/// How the page bounds follow the content.
	/// </summary>
	[Serializable]
	public enum AutoBoundsMode
	{
		/// <summary>The page never changes by itself.</summary>
		None,
		/// <summary>The page grows around the content.</summary>
		AutoSizeToContent
	}

	/// <summary>
	/// How the drawing scale applies.
	/// </summary>
	[Serializable]
	public enum DrawingScaleMode
	{
		/// <summary>No scale.</summary>
		NoScale,
		/// <summary>A custom scale.</summary>
		CustomScale
	}

	#endregion
}
