/*
 * Routes node change notifications to two sets of listeners: handlers attached to one node, kept
 * in a hashtable that maps each node to its own delegate storage, and broadcast handlers, kept in
 * one delegate storage. Both sets are keyed by the same integer event keys. Each Fire method
 * returns early when the service is not Started or the node filter rejects the node. Otherwise it
 * builds one argument object and passes it first to the node's own listeners and then to the
 * broadcast listeners. The Changing variants return whether the change may go ahead, and a
 * listener vetoes it by setting Cancel. Per-node listeners are registered by event name, which the
 * name-to-key map built in Initialize translates into the integer key.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Nevron.Utility;

namespace Nevron.Dom
{

	/// <summary>
	/// Summary description for NNodeEventSink.
	/// </summary>
	public class NNodeEventSinkService : NService
	{
		#region Constructors

		/// <summary>
		/// Uses the service name from NFR and passes true as the started argument to the base
		/// service.
		/// </summary>
		public NNodeEventSinkService() : base(NFR.ServiceNodeEventSink, true)
		{
			// Initialize must run in every constructor, because the storages and the name map stay
			// null until it does, and any subscription or Fire call would fail without them.
			this.Initialize();
		}
		public NNodeEventSinkService(string name, bool started) : base(name, started)
		{
			this.Initialize();
		}

		#endregion

		#region Events
		/// <summary>
		/// Each key is registered once, when the type is first used. The same integer keys index
		/// the broadcast storage, every per-node storage and the name map, so an event key means
		/// the same thing in all three places.
		/// </summary>
		public static int keyNodePropertyChanging = NNameRegistry.RegisterName("NodePropertyChanging");
		public static int keyNodePropertyChanged = NNameRegistry.RegisterName("NodePropertyChanged");
		public static int keyNodeInserted = NNameRegistry.RegisterName("NodeInserted");
		public static int keyNodeRemoved = NNameRegistry.RegisterName("NodeRemoved");
		public static int keyNodeIndexChanged = NNameRegistry.RegisterName("NodeIndexChanged");
		public static int keyNodeAttributePropertyChanging = NNameRegistry.RegisterName("NodeAttributePropertyChanging");
		public static int keyNodeAttributePropertyChanged = NNameRegistry.RegisterName("NodeAttributePropertyChanged");
		public static int keyNodeAttributeChanged = NNameRegistry.RegisterName("NodeAttributeChanged");

		/// <summary>
		/// Subscriptions go into m_BroadcastedEvents under the matching key instead of a
		/// field-backed event, so the Fire methods can look them up by key. Synchronized on an
		/// instance accessor locks the service instance while adding or removing. These handlers
		/// receive the event for every node that passes the filter.
		/// </summary>
		public event NodePropertyCancelEventHandler NodePropertyChanging
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodePropertyChanging, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodePropertyChanging, value);
			}
		}
		public event NodePropertyEventHandler NodePropertyChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodePropertyChanged, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodePropertyChanged, value);
			}
		}
		public event ChildNodeEventHandler NodeInserted
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodeInserted, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodeInserted, value);
			}
		}
		public event ChildNodeEventHandler NodeRemoved
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodeRemoved, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodeRemoved, value);
			}
		}
		public event ChildNodeEventHandler NodeIndexChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodeIndexChanged, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodeIndexChanged, value);
			}
		}
		public event NodeAttributePropertyCancelEventHandler NodeAttributePropertyChanging
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodeAttributePropertyChanging, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodeAttributePropertyChanging, value);
			}
		}
		public event NodeAttributePropertyEventHandler NodeAttributePropertyChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodeAttributePropertyChanged, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodeAttributePropertyChanged, value);
			}
		}
		public event NodeAttributeEventHandler NodeAttributeChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_BroadcastedEvents.AddDelegate(NNodeEventSinkService.keyNodeAttributeChanged, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_BroadcastedEvents.RemoveDelegate(NNodeEventSinkService.keyNodeAttributeChanged, value);
			}
		}
		#endregion

		#region Properties

		/// <summary>
		/// When this is null every node passes. When it is set, each Fire method stays silent for
		/// any node whose Filter call returns false.
		/// </summary>
		[Browsable(false), DefaultValue(null)]
		public INFilter NodeFilter
		{
			get
			{
				return this.m_NodeFilter;
			}
			set
			{
				this.m_NodeFilter = value;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Returns true when the change may proceed. Not started or filtered out both return true,
		/// so they never block a change. Node listeners and broadcast listeners share one args
		/// object, so a broadcast listener sees a Cancel set by a node listener and can clear it
		/// again. Only the final value of Cancel after both sets have run decides the result.
		/// </summary>
		public virtual bool FireNodePropertyChanging(INNode node, string propertyName, object newValue)
		{
			// Cancel if not started
			if (this.Status != NServiceStatus.Started)
				return true;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return true;

			// Create arguments
			NNodePropertyCancelEventArgs args = new NNodePropertyCancelEventArgs(node, propertyName, newValue);

			// Fire node listener
			NodePropertyCancelEventHandler specificListeners = this.GetNodeEventListener(keyNodePropertyChanging, node) as NodePropertyCancelEventHandler;
			// Node-specific listeners run before broadcast listeners. If the node has no storage,
			// GetNodeEventListener returns null and this step is skipped.
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodePropertyChanging) as NodePropertyCancelEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Return status
			return !args.Cancel;

		}
		/// <summary>
		/// Follows the same gate-then-dispatch order as the Changing variant, but has no result
		/// because the change has already happened.
		/// </summary>
		public virtual void FireNodePropertyChanged(INNode node, string propertyName)
		{
			// Check if not started
			if (this.Status != NServiceStatus.Started)
				return;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return;

			// Create arguments
			NNodePropertyEventArgs args = new NNodePropertyEventArgs(node, propertyName);
		
			// Fire node listener
			NodePropertyEventHandler specificListeners = this.GetNodeEventListener(keyNodePropertyChanged, node) as NodePropertyEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodePropertyChanged) as NodePropertyEventHandler;
			if (specificListeners != null)
				specificListeners(args);
		}

		/// <summary>
		/// The filter is tested against the inserted child, not the parent. Per-node listeners are
		/// also looked up for the child, so listeners registered on the parent do not receive its
		/// children's insertions.
		/// </summary>
		public virtual void FireNodeInserted(INNode node, INNode parent)
		{
			// Check if not started
			if (this.Status != NServiceStatus.Started)
				return;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return;

			// Create arguments
			NChildNodeEventArgs args = new NChildNodeEventArgs(node, parent);
		
			// Fire node listener
			ChildNodeEventHandler specificListeners = this.GetNodeEventListener(keyNodeInserted, node) as ChildNodeEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodeInserted) as ChildNodeEventHandler;
			if (specificListeners != null)
				specificListeners(args);
		}
		/// <summary>
		/// The removed node's own listeners are still fired here. Their registration in the
		/// listener map is not cleared by this call.
		/// </summary>
		public virtual void FireNodeRemoved(INNode node, INNode parent)
		{
			// Check if not started
			if (this.Status != NServiceStatus.Started)
				return;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return;

			// Create arguments
			NChildNodeEventArgs args = new NChildNodeEventArgs(node, parent);
		
			// Fire node listener
			ChildNodeEventHandler specificListeners = this.GetNodeEventListener(keyNodeRemoved, node) as ChildNodeEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodeRemoved) as ChildNodeEventHandler;
			if (specificListeners != null)
				specificListeners(args);
		}
		/// <summary>
		/// Reuses the child-node argument type, so handlers get the node and its parent but no old
		/// or new index.
		/// </summary>
		public virtual void FireNodeIndexChanged(INNode node, INNode parent)
		{
			// Check if not started
			if (this.Status != NServiceStatus.Started)
				return;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return;

			// Create arguments
			NChildNodeEventArgs args = new NChildNodeEventArgs(node, parent);
		
			// Fire node listener
			ChildNodeEventHandler specificListeners = this.GetNodeEventListener(keyNodeIndexChanged, node) as ChildNodeEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodeIndexChanged) as ChildNodeEventHandler;
			if (specificListeners != null)
				specificListeners(args);
		}
		/// <summary>
		/// Same veto rules as FireNodePropertyChanging, with the attribute name added to the
		/// arguments. Not started or filtered out return true.
		/// </summary>
		public virtual bool FireNodeAttributePropertyChanging(INNode node, string attributeName, string propertyName, object newValue)
		{
			// Cancel if not started
			if (this.Status != NServiceStatus.Started)
				return true;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return true;

			// Create arguments
			NNodeAttributePropertyCancelEventArgs args = new NNodeAttributePropertyCancelEventArgs(node, attributeName, propertyName, newValue);

			// Fire node listener
			NodeAttributePropertyCancelEventHandler specificListeners = this.GetNodeEventListener(keyNodeAttributePropertyChanging, node) as NodeAttributePropertyCancelEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodeAttributePropertyChanging) as NodeAttributePropertyCancelEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Return status
			return !args.Cancel;

		}
		public virtual void FireNodeAttributePropertyChanged(INNode node, string attributeName, string propertyName)
		{
			// Check if not started
			if (this.Status != NServiceStatus.Started)
				return;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return;

			// Create arguments
			NNodeAttributePropertyEventArgs args = new NNodeAttributePropertyEventArgs(node, attributeName, propertyName);
		
			// Fire node listener
			NodeAttributePropertyEventHandler specificListeners = this.GetNodeEventListener(keyNodeAttributePropertyChanged, node) as NodeAttributePropertyEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodeAttributePropertyChanged) as NodeAttributePropertyEventHandler;
			if (specificListeners != null)
				specificListeners(args);
		}
		/// <summary>
		/// Reports a change of a whole attribute, whereas the AttributeProperty variants report a
		/// single property inside it. The dispatch order is the same.
		/// </summary>
		public virtual void FireNodeAttributeChanged(INNode node, string attributeName)
		{
			// Check if not started
			if (this.Status != NServiceStatus.Started)
				return;

			// Check if node filtered
			if (this.m_NodeFilter != null && !this.m_NodeFilter.Filter(node))
				return;

			// Create arguments
			NNodeAttributeEventArgs args = new NNodeAttributeEventArgs(node, attributeName);
		
			// Fire node listener
			NodeAttributeEventHandler specificListeners = this.GetNodeEventListener(keyNodeAttributeChanged, node) as NodeAttributeEventHandler;
			if (specificListeners != null)
				specificListeners(args);

			// Fire broadcast listeners
			specificListeners = this.m_BroadcastedEvents.GetDelegate(keyNodeAttributeChanged) as NodeAttributeEventHandler;
			if (specificListeners != null)
				specificListeners(args);
		}
		#region Event Listener Support
		/// <summary>
		/// Accepts only the event names stored in m_NodeEventToKeyMap, and any other name throws
		/// ArgumentException. For example, "NodeInserted" resolves to keyNodeInserted and is then
		/// stored through the protected integer overload. A null name throws from
		/// Hashtable.Contains before the name check.
		/// </summary>
		public virtual void AddNodeEventListener(string eventName, INNode node, Delegate eventHandler)
		{
			if (!this.m_NodeEventToKeyMap.Contains(eventName))
				throw new ArgumentException("The specified event name is not an event for which you can add a listener", "eventName");

			int eventKey = (int)this.m_NodeEventToKeyMap[eventName];

			this.AddNodeEventListener(eventKey, node, eventHandler);
		}
		/// <summary>
		/// Unknown names throw here as well, so a misspelled name is reported rather than silently
		/// ignored.
		/// </summary>
		public virtual void RemoveNodeEventListener(string eventName, INNode node, Delegate eventHandler)
		{
			if (!this.m_NodeEventToKeyMap.Contains(eventName))
				throw new ArgumentException("The specified event name is not an event for which you can remove a listener", "eventName");

			int eventKey = (int)this.m_NodeEventToKeyMap[eventName];

			this.RemoveNodeEventListener(eventKey, node, eventHandler);
		}
		/// <summary>
		/// The node itself is the hashtable key, so its Equals and GetHashCode decide which
		/// registrations share one storage. The storage is created lazily on the first listener for
		/// that node.
		/// </summary>
		protected virtual void AddNodeEventListener(int eventKey, INNode node, Delegate eventHandler)
		{
			if (node == null)
				throw new ArgumentNullException("node");

			NDelegateStorage storage = this.m_NodeToListenersMap[node] as NDelegateStorage;

			// Create delegate storage if none for the specified node
			if (storage == null)
			{
				storage = new NDelegateStorage();
				this.m_NodeToListenersMap[node] = storage;
			}

			storage.AddDelegate(eventKey, eventHandler);
		}
		/// <summary>
		/// Removing from a node that has no storage is a no-op. Once the last delegate is gone, the
		/// node's entry is dropped, so the map only holds nodes that still have listeners.
		/// </summary>
		protected virtual void RemoveNodeEventListener(int eventKey, INNode node, Delegate eventHandler)
		{
			if (node == null)
				throw new ArgumentNullException("node");

			NDelegateStorage storage = this.m_NodeToListenersMap[node] as NDelegateStorage;

			// Check for null
			if (storage == null)
				return;

			storage.RemoveDelegate(eventKey, eventHandler);
			// remove the storage if it is empty
			if (storage.IsEmpty())
				this.m_NodeToListenersMap.Remove(node);
		}
		/// <summary>
		/// Returns null when the node has no storage, because the Hashtable indexer yields null for
		/// a missing key. Every Fire method calls this, so passing a null node to a Fire method
		/// throws ArgumentNullException once the status and filter checks pass.
		/// </summary>
		protected virtual Delegate GetNodeEventListener(int eventKey, INNode node)
		{
			if (node == null)
				throw new ArgumentNullException("node");

			// Try to get the delegate storage
			NDelegateStorage storage = this.m_NodeToListenersMap[node] as NDelegateStorage;

			// If storage is null, do nothing
			if (storage == null)
				return null;

			// Return delegate
			return storage.GetDelegate(eventKey);
		}
		#endregion
		#endregion

		#region Protected Properties
		/// <summary>
		/// Exposes the same instances as the fields, so subclasses that override the virtual
		/// methods work on the live storages.
		/// </summary>
		protected NDelegateStorage BroadcastedEvents
		{
			get
			{
				return this.m_BroadcastedEvents;
			}
		}
		protected Hashtable NodeToListenersMap
		{
			get
			{
				return this.m_NodeToListenersMap;
			}
		}
		protected Hashtable NodeEventToKeyMap
		{
			get
			{
				return this.m_NodeEventToKeyMap;
			}
		}
		#endregion
		
		#region Fields
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected NDelegateStorage m_BroadcastedEvents;
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected Hashtable m_NodeToListenersMap;
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected Hashtable m_NodeEventToKeyMap;
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected INFilter m_NodeFilter;
		#endregion

		#region Implementation
		/// <summary>
		/// Also resets the filter to null and replaces all storages, so every subscription and
		/// per-node listener made before the call is discarded.
		/// </summary>
		private void Initialize()
		{
			// Clear vars
			this.m_NodeFilter = null;

			// Create storages
			this.m_BroadcastedEvents = new NDelegateStorage();
			// Maps each node to its own delegate storage. Entries are added by
			// AddNodeEventListener and dropped once they become empty.
			this.m_NodeToListenersMap = new Hashtable();
			this.m_NodeEventToKeyMap = new Hashtable();

			// Initialize the event map
			this.m_NodeEventToKeyMap["NodePropertyChanging"] = NNodeEventSinkService.keyNodePropertyChanging;
			this.m_NodeEventToKeyMap["NodePropertyChanged"] = NNodeEventSinkService.keyNodePropertyChanged;
			this.m_NodeEventToKeyMap["NodeInserted"] = NNodeEventSinkService.keyNodeInserted;
			this.m_NodeEventToKeyMap["NodeRemoved"] = NNodeEventSinkService.keyNodeRemoved;
			this.m_NodeEventToKeyMap["NodeIndexChanged"] = NNodeEventSinkService.keyNodeIndexChanged;
			this.m_NodeEventToKeyMap["NodeAttributePropertyChanging"] = NNodeEventSinkService.keyNodeAttributePropertyChanging;
			this.m_NodeEventToKeyMap["NodeAttributePropertyChanged"] = NNodeEventSinkService.keyNodeAttributePropertyChanged;
			this.m_NodeEventToKeyMap["NodeAttributeChanged"] = NNodeEventSinkService.keyNodeAttributeChanged;
		}
		#endregion
	}
}
