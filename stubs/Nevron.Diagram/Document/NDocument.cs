// Stand-in for outside code: the document base of the outside Nevron.Diagram namespace, written from
// what the project's code calls. It is the root Dom node: it indexes its elements by id and unique id,
// holds the services (history, event sink, smart paint) and knows the views that show it.
using System;
using System.Collections;
using System.ComponentModel;
using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Diagram
{
	#region NDocument

	/// <summary>
	/// A document: the root of an element tree, with an element index, services and views.
	/// </summary>
	public abstract partial class NDocument : NDiagramElement, INDocument, INServiceProvider, ISupportInitialize
	{
		#region Constructors

		/// <summary>
		/// A document with a white background and started history, event sink and smart paint services.
		/// Subclasses add their children in their constructor and then call <see cref="StartServices"/>.
		/// </summary>
		protected NDocument()
		{
			m_ElementIndex = new NElementIndex();
			m_BackgroundStyle = new NBackgroundStyle();
			m_BackgroundStyle.UpdateReferences(this);
			m_Info = new NDocumentInfo();
			m_Permissions = new NPermissions();
			m_bEnableServices = true;
			CreateChildrenImpl();
		}

		/// <summary>
		/// Creates the services and links every element of the document to them. Called once the
		/// initial children are in place, so creating them is not recorded in the history.
		/// </summary>
		protected void StartServices()
		{
			m_ServiceManager = new NServiceManager();
			m_ServiceManager.UpdateReferences(this);
			m_ServiceManager.AddService(new NDocumentHistoryService());
			m_ServiceManager.AddService(new NDocumentEventSinkService());
			m_ServiceManager.AddService(new NSmartPaintService());
			UpdateReferences(null);
		}

		#endregion

		#region Services

		/// <summary>
		/// Gets the undo/redo history.
		/// </summary>
		[Browsable(false)]
		public new NDocumentHistoryService HistoryService
		{
			get
			{
				return GetServiceOfType(typeof(NDocumentHistoryService)) as NDocumentHistoryService;
			}
		}
		/// <summary>
		/// Gets the node event sink.
		/// </summary>
		[Browsable(false)]
		public NDocumentEventSinkService EventSinkService
		{
			get
			{
				return GetServiceOfType(typeof(NDocumentEventSinkService)) as NDocumentEventSinkService;
			}
		}
		/// <summary>
		/// Gets the smart paint service.
		/// </summary>
		[Browsable(false)]
		public NSmartPaintService SmartPaintService
		{
			get
			{
				return GetServiceOfType(typeof(NSmartPaintService)) as NSmartPaintService;
			}
		}
		/// <summary>
		/// Gets or sets whether history and events are recorded (false pauses them).
		/// </summary>
		[Browsable(false)]
		public bool EnableServices
		{
			get
			{
				return m_bEnableServices;
			}
			set
			{
				if (value == m_bEnableServices)
					return;
				m_bEnableServices = value;
				if (value)
					m_ServiceManager.ResumeAllServices();
				else
					m_ServiceManager.PauseAllServices();
			}
		}
		/// <summary>
		/// The registered service of that type, or null.
		/// </summary>
		public INService GetServiceOfType(Type serviceType)
		{
			return m_ServiceManager == null ? null : m_ServiceManager.GetServiceOfType(serviceType);
		}
		/// <summary>
		/// This document, or one of its services, when of the asked type.
		/// </summary>
		public override object ProvideReference(Type referenceType)
		{
			if (referenceType.IsInstanceOfType(this))
				return this;
			INService service = GetServiceOfType(referenceType);
			if (service != null)
				return service;
			return base.ProvideReference(referenceType);
		}

		#endregion

		#region Transactions

		/// <summary>
		/// Starts a history transaction.
		/// </summary>
		public void StartTransaction(string description)
		{
			HistoryService.StartTransaction(description);
		}
		/// <summary>
		/// Commits the open history transaction.
		/// </summary>
		public bool Commit()
		{
			return HistoryService.Commit();
		}
		/// <summary>
		/// Rolls back the open history transaction.
		/// </summary>
		public void Rollback()
		{
			HistoryService.Rollback();
		}

		#endregion

		#region INDocument

		/// <summary>
		/// The element registered with that id, or null.
		/// </summary>
		public INElement GetElementFromId(int id)
		{
			return m_ElementIndex.GetElementFromId(id);
		}
		/// <summary>
		/// The element registered with that unique id, or null.
		/// </summary>
		public INElement GetElementFromUniqueId(Guid uid)
		{
			return m_ElementIndex.GetElementFromUniqueId(uid);
		}
		/// <summary>
		/// Registers the element and its descendants.
		/// </summary>
		public void RegisterElement(INElement element)
		{
			m_ElementIndex.RegisterElement(element);
		}
		/// <summary>
		/// Unregisters the element and its descendants.
		/// </summary>
		public void UnregisterElement(INElement element)
		{
			m_ElementIndex.UnregisterElement(element);
		}

		#endregion

		#region Views

		/// <summary>
		/// Repaints every view that shows the document.
		/// </summary>
		public void RefreshAllViews()
		{
			foreach (WinForm.NView view in GetViews())
				view.RefreshFromDocument(true);
		}
		/// <summary>
		/// Repaints every view that shows the document, when it next paints.
		/// </summary>
		public void SmartRefreshAllViews()
		{
			foreach (WinForm.NView view in GetViews())
				view.RefreshFromDocument(false);
		}
		/// <summary>
		/// A snapshot of the views that show the document.
		/// </summary>
		internal WinForm.NView[] GetViews()
		{
			if (m_Views == null)
				return new WinForm.NView[0];
			lock (m_Views)
				return (WinForm.NView[])m_Views.ToArray(typeof(WinForm.NView));
		}
		internal void AttachView(WinForm.NView view)
		{
			if (m_Views == null)
				m_Views = new ArrayList();
			lock (m_Views)
			{
				if (!m_Views.Contains(view))
					m_Views.Add(view);
			}
		}
		internal void DetachView(WinForm.NView view)
		{
			if (m_Views != null)
				lock (m_Views)
					m_Views.Remove(view);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the background drawn under all layers (null keeps the current one).
		/// </summary>
		public NBackgroundStyle BackgroundStyle
		{
			get
			{
				return m_BackgroundStyle;
			}
			set
			{
				if (value == null)
					return;
				m_BackgroundStyle = value;
				m_BackgroundStyle.UpdateReferences(this);
			}
		}
		/// <summary>
		/// Gets or sets the style elements inherit (null keeps the current one).
		/// </summary>
		public override NStyle Style
		{
			get
			{
				return base.Style;
			}
			set
			{
				if (value != null)
					base.Style = value;
			}
		}
		/// <summary>
		/// Gets or sets the document information (null keeps the current one).
		/// </summary>
		public NDocumentInfo Info
		{
			get
			{
				return m_Info;
			}
			set
			{
				if (value != null)
					m_Info = value;
			}
		}
		/// <summary>
		/// Gets or sets the document permissions (null keeps the current ones).
		/// </summary>
		public NPermissions Permissions
		{
			get
			{
				return m_Permissions;
			}
			set
			{
				if (value != null)
					m_Permissions = value;
			}
		}

		#endregion

		#region ISupportInitialize

		/// <summary>
		/// Nothing to do.
		/// </summary>
		public void BeginInit()
		{
		}
		/// <summary>
		/// Nothing to do.
		/// </summary>
		public void EndInit()
		{
		}

		#endregion

		#region Fields

		private NElementIndex m_ElementIndex;
		private NBackgroundStyle m_BackgroundStyle;
		private NDocumentInfo m_Info;
		private NPermissions m_Permissions;
		private bool m_bEnableServices;

		[NonSerialized]
		private NServiceManager m_ServiceManager;
		[NonSerialized]
		private ArrayList m_Views;

		#endregion
	}

	#endregion
}
