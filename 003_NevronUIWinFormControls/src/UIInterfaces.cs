using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// An object drawn with a palette.
	/// </summary>
	public interface INPaletteProvider
	{
		/// <summary>
		/// Gets the palette the object draws with.
		/// </summary>
		NPalette Palette { get; }
		/// <summary>
		/// Applies the specified palette to the object and the objects it holds.
		/// </summary>
		void ApplyPalette(NPalette palette);
	}

	/// <summary>
	/// An object drawn by a renderer.
	/// </summary>
	public interface INRendererProvider
	{
		/// <summary>
		/// Gets the renderer of the object.
		/// </summary>
		NUIRenderer Renderer { get; }
	}

	/// <summary>
	/// An object that takes its images from an image list.
	/// </summary>
	public interface INImageListProvider
	{
		/// <summary>
		/// Gets the image list of the object.
		/// </summary>
		ImageList ImageList { get; }
	}

	/// <summary>
	/// An object that can take the settings of another one.
	/// </summary>
	public interface INUpdateable
	{
		/// <summary>
		/// Takes the settings of the specified object.
		/// </summary>
		void UpdateFrom(object from);
	}

	/// <summary>
	/// An object whose updates can be suspended.
	/// </summary>
	public interface INSuspendable
	{
		/// <summary>
		/// Suspends updates.
		/// </summary>
		void Suspend();
		/// <summary>
		/// Resumes updates; with update the object is brought up to date.
		/// </summary>
		void Resume(bool update);
	}

	/// <summary>
	/// An object that gives a snapshot of itself.
	/// </summary>
	public interface INSerializable
	{
		/// <summary>
		/// Returns a snapshot of the object.
		/// </summary>
		NSerializationData GetSerializationData();
	}

	/// <summary>
	/// Base of the snapshots that INSerializable objects give.
	/// </summary>
	[Serializable]
	public class NSerializationData
	{
	}
}
