// Stand-in for outside code: the services of a drawing document in the outside Nevron.Diagram namespace
// (history, node event sink with "NodeKeyDown", smart paint), written from what the project's code calls.
using System;
using System.Drawing;
using Nevron.Dom;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region NDocumentHistoryService

	/// <summary>
	/// The undo/redo history of a document: Dom's history service, whose operations find their
	/// elements in the document (the document itself, its layers and everything registered in it).
	/// </summary>
	public partial class NDocumentHistoryService : NElementHistoryService
	{
		/// <summary>
		/// A started history service.
		/// </summary>
		public NDocumentHistoryService()
		{
		}

		/// <summary>
		/// The document, or the element registered in it, with that unique id; null when none.
		/// </summary>
		public override INElement GetElementFromUniqueId(Guid uid)
		{
			INDocument document = m_Provider == null ? null : m_Provider.ProvideReference(typeof(INDocument)) as INDocument;
			if (document == null)
				return null;
			if (document.UniqueId.Equals(uid))
				return document;
			return document.GetElementFromUniqueId(uid);
		}
	}

	#endregion

	#region NodeKeyEventHandler, NNodeKeyEventArgs

	/// <summary>
	/// Handles a key event sent to a node.
	/// </summary>
	public delegate void NodeKeyEventHandler(NNodeKeyEventArgs args);

	/// <summary>
	/// A key event sent to a node (the node being edited in place).
	/// </summary>
	public partial class NNodeKeyEventArgs : NNodeEventArgs
	{
		/// <summary>
		/// Creates the arguments for a node.
		/// </summary>
		public NNodeKeyEventArgs(INNode node)
			: base(node)
		{
		}
	}

	#endregion

	#region NDocumentEventSinkService

	/// <summary>
	/// The node event sink of a document: Dom's event sink, which also takes listeners for
	/// "NodeKeyDown".
	/// </summary>
	public partial class NDocumentEventSinkService : NNodeEventSinkService
	{
		/// <summary>
		/// Key of the "NodeKeyDown" event.
		/// </summary>
		public static int keyNodeKeyDown = NNameRegistry.RegisterName("NodeKeyDown");

		/// <summary>
		/// A started event sink that knows "NodeKeyDown".
		/// </summary>
		public NDocumentEventSinkService()
		{
			NodeEventToKeyMap["NodeKeyDown"] = keyNodeKeyDown;
		}

		/// <summary>
		/// Calls the "NodeKeyDown" listeners of the node, then the broadcast ones.
		/// </summary>
		internal void FireNodeKeyDown(INNode node)
		{
			if (Status != ServiceStatus.Started)
				return;
			if (m_NodeFilter != null && !m_NodeFilter.Filter(node))
				return;
			NNodeKeyEventArgs args = new NNodeKeyEventArgs(node);
			NodeKeyEventHandler listeners = GetNodeEventListener(keyNodeKeyDown, node) as NodeKeyEventHandler;
			if (listeners != null)
				listeners(args);
			listeners = BroadcastedEvents.GetDelegate(keyNodeKeyDown) as NodeKeyEventHandler;
			if (listeners != null)
				listeners(args);
		}
	}

	#endregion

	#region NSmartPaintService

	/// <summary>
	/// Repaints parts of the views that show a document.
	/// </summary>
	public partial class NSmartPaintService : NService
	{
		/// <summary>
		/// A started paint service.
		/// </summary>
		public NSmartPaintService()
			: base("Smart Paint", true)
		{
		}

		/// <summary>
		/// Repaints the scene rectangle, grown by the padding, in every view of the document.
		/// </summary>
		public void InvalidateSceneRect(RectangleF rect, SizeF padding)
		{
			NDocument document = m_Provider == null ? null : m_Provider.ProvideReference(typeof(NDocument)) as NDocument;
			if (document == null)
				return;
			rect.Inflate(padding);
			foreach (WinForm.NView view in document.GetViews())
				view.InvalidateScene(rect);
		}
	}

	#endregion
}
