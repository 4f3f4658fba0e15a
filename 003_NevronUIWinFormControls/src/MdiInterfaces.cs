using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A bar that shows the caption buttons of the maximized MDI child of its form.
	/// </summary>
	public interface INMdiMenuTarget
	{
		/// <summary>
		/// Shows the buttons of the specified document; null removes them.
		/// </summary>
		void SetMenu(NUIDocument doc);
		/// <summary>
		/// Repaints the buttons.
		/// </summary>
		void RefreshMenu();
		/// <summary>
		/// Gets the form whose MDI children the bar serves.
		/// </summary>
		Form Form { get; }
	}

	/// <summary>
	/// Keeps a set of documents: told when one activates, and asked to remove one.
	/// </summary>
	public interface INDocumentManager
	{
		/// <summary>
		/// Called before the document becomes active.
		/// </summary>
		void OnDocumentActivating(NUIDocument doc);
		/// <summary>
		/// Called after the document became active.
		/// </summary>
		void OnDocumentActivated(NUIDocument doc);
		/// <summary>
		/// Removes the document from the manager.
		/// </summary>
		void RemoveDocument(NUIDocument doc);
	}

	/// <summary>
	/// A window that shows a document.
	/// </summary>
	public interface INUIDocumentHost
	{
		/// <summary>
		/// Called when the named property of the shown document changed.
		/// </summary>
		void OnDocumentChanged(string property);
	}

	/// <summary>
	/// The MDI caption buttons on the menu bar, in the order the bar creates them.
	/// </summary>
	internal enum MdiButtonType
	{
		Icon,
		Minimize,
		Restore,
		Close
	}
}
