using System;

namespace Nevron.UI.WinForm.Controls
{
	#region Interfaces
	/// <summary>
	/// An object of the command bars framework: a command, a context or a bar.
	/// </summary>
	public interface INCommandBarsObject
	{
	}

	/// <summary>
	/// An object that holds commands.
	/// </summary>
	public interface INCommandCollection
	{
		/// <summary>
		/// Gets the commands.
		/// </summary>
		NCommandCollection Commands { get; }
	}

	/// <summary>
	/// An object executed by a shortcut.
	/// </summary>
	public interface INShortcutProvider
	{
		/// <summary>
		/// Gets the shortcut.
		/// </summary>
		NShortcut Shortcut { get; }
	}

	/// <summary>
	/// A bar or menu that runs a keyboard loop.
	/// </summary>
	public interface INHookProvider
	{
		/// <summary>
		/// Gets whether the keyboard loop runs.
		/// </summary>
		bool LoopEntered { get; }
		/// <summary>
		/// Ends the keyboard loop.
		/// </summary>
		void ExitLoop();
	}
	#endregion

	#region Snapshots
	/// <summary>
	/// Snapshot of a command.
	/// </summary>
	[Serializable]
	public class NCommandData : NSerializationData
	{
		/// <summary>
		/// The command.
		/// </summary>
		public NCommand Command;
	}

	/// <summary>
	/// Snapshot of a list box command.
	/// </summary>
	[Serializable]
	public class NListBoxCommandData : NCommandData
	{
	}

	/// <summary>
	/// Snapshot of a command context.
	/// </summary>
	[Serializable]
	public class NCommandContextData : NSerializationData
	{
		/// <summary>
		/// The context.
		/// </summary>
		public NCommandContext Context;
	}

	/// <summary>
	/// Snapshot of a combo box command context.
	/// </summary>
	[Serializable]
	public class NComboBoxCommandData : NCommandContextData
	{
	}

	/// <summary>
	/// Snapshot of a command bars manager.
	/// </summary>
	[Serializable]
	public class NCommandBarsManagerData : NSerializationData
	{
		/// <summary>
		/// The manager.
		/// </summary>
		public NCommandBarsManager Manager;
	}

	/// <summary>
	/// Snapshot of a docking toolbar.
	/// </summary>
	[Serializable]
	public class NDockingToolbarData : NSerializationData
	{
		/// <summary>
		/// The toolbar.
		/// </summary>
		public NDockingToolbar Toolbar;
	}
	#endregion
}
