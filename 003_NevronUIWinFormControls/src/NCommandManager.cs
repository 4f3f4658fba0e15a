using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel.Design;

using Nevron.Utility.UI;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a class defining what events should be fired by a command when certain action happen.
	/// </summary>
	[Serializable]
	public class NCommandEventPermissions
	{
		#region Constructors

		public NCommandEventPermissions()
		{
			// Every event and bubbling is enabled by default, which matches the DefaultValue(true)
			// attributes on the properties.
			m_bFireClick = true;
			m_bFirePopup = true;
			m_bFireClosePopup = true;
			m_bFireSelect = true;
			m_bFireDeselect = true;
			m_bFireQueryUIState = true;
			m_bAllowBubbledEvents = true;
		}
		#endregion

		#region Public methods

		/// <summary>
		/// This method sets all properties to the specified value.
		/// </summary>
		/// <param name="value"></param>
		public void SetAll(bool value)
		{
			// Bubbling is switched together with the fire flags, so SetAll(false) also stops
			// events from reaching the parent and the manager.
			m_bFireClick = value;
			m_bFirePopup = value;
			m_bFireClosePopup = value;
			m_bFireSelect = value;
			m_bFireDeselect = value;
			m_bFireQueryUIState = value;
			m_bAllowBubbledEvents = value;
		}
		/// <summary>
		/// This method copies the values of the specified event permissions object.
		/// </summary>
		/// <param name="permissions"></param>
		public void Copy(NCommandEventPermissions permissions)
		{
			// Copies the fields from the argument onto this instance, so the direction is from the
			// permissions argument into this object.
			NUISystem.CopyFields(permissions, this);
		}
		#endregion

		#region Public properties
		[Description("Gets or sets a value whether the command will fire a Click event.")]
		[DefaultValue(true)]
		public bool FireClick
		{
			get
			{
				return m_bFireClick;
			}
			set
			{
				m_bFireClick = value;
			}
		}
		[Description("Gets or sets a value whether the command will fire a Popup event.")]
		[DefaultValue(true)]
		public bool FirePopup
		{
			get
			{
				return m_bFirePopup;
			}
			set
			{
				m_bFirePopup = value;
			}
		}
		[Description("Gets or sets a value whether the command will fire a ClosePopup event.")]
		[DefaultValue(true)]
		public bool FireClosePopup
		{
			get
			{
				return m_bFireClosePopup;
			}
			set
			{
				m_bFireClosePopup = value;
			}
		}
		[Description("Gets or sets a value whether the command will fire a Select event.")]
		[DefaultValue(true)]
		public bool FireSelect
		{
			get
			{
				return m_bFireSelect;
			}
			set
			{
				m_bFireSelect = value;
			}
		}
		[Description("Gets or sets a value whether the command will fire a Deselect event.")]
		[DefaultValue(true)]
		public bool FireDeselect
		{
			get
			{
				return m_bFireDeselect;
			}
			set
			{
				m_bFireDeselect = value;
			}
		}
		[Description("Gets or sets a value whether the command will fire a QueryUIState event.")]
		[DefaultValue(true)]
		public bool FireQueryUIState
		{
			get
			{
				return m_bFireQueryUIState;
			}
			set
			{
				m_bFireQueryUIState = value;
			}
		}
		[Description("Gets or sets a value whether the command will bubble an event up to its parent and command bars manager.")]
		[DefaultValue(true)]
		public bool AllowBubble
		{
			get
			{
				return m_bAllowBubbledEvents;
			}
			set
			{
				m_bAllowBubbledEvents = value;
			}
		}
		#endregion

		#region Fields

		internal bool m_bFireClick;
		internal bool m_bFirePopup;
		internal bool m_bFireClosePopup;
		internal bool m_bFireSelect;
		internal bool m_bFireDeselect;
		internal bool m_bFireQueryUIState;
		internal bool m_bAllowBubbledEvents;
		#endregion

		#region Second names
		internal bool m_bSelect { get { return m_bFireSelect; } }
		internal bool m_bPopup { get { return m_bFirePopup; } }
		internal bool m_bDeselect { get { return m_bFireDeselect; } }
		internal bool m_bClick { get { return m_bFireClick; } }
		internal bool m_bQueryUIState { get { return m_bFireQueryUIState; } }
		internal bool m_bIndirect { get { return m_bAllowBubbledEvents; } }
		#endregion
	};
	/// <summary>
	/// This class is reponsible for administrating the command ranges 
	/// and command contexts of the command bars manager
	/// </summary>
	[TypeConverterAttribute(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class NCommandManager : IDisposable, INPropertyPageProvider
	{	
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NCommandManager(NCommandBarsManager manager)
		{
			// The collection is built with a null owner, and the manager is attached through the
			// field on the next line. Contexts at manager level therefore have no parent context.
			m_arrContexts = new NCommandContextCollection(null);
			m_arrContexts.m_CommandManager = this;
			m_arrRanges = new NRangeCollection(this);
			
			m_CommandBarsManager = manager;
		}
		/// <summary>
		/// Destructor
		/// </summary>
		~NCommandManager()
		{
			// The finalizer passes false, so it never walks the context and range collections.
			Dispose(false);
		}
		/// <summary>
		/// Converts this command manager to the appropriate string representation.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "Command Manager";
		}
		/// <summary>
		/// This method retrieves the command context with the specified id if any.
		/// </summary>
		/// <param name="id"></param>
		/// <returns></returns>
		public NCommandContext GetContext(int id)
		{
			foreach(NCommandContext context in m_arrContexts)
			{
				// Returns the first context with a matching id. Duplicate ids beyond the first are
				// never returned, and null is returned when none match.
				if(context.m_Info.m_ID == id)
					return context;
			}

			return null;
		}
		/// <summary>
		/// This method retrieves all contexts with the specified range id
		/// </summary>
		/// <param name="rangeID">Range id</param>
		/// <param name="includeNonBrowsable"></param>
		/// <returns></returns>
		public ArrayList GetContextsByRangeID(int rangeID, bool includeNonBrowsable)
		{
			ArrayList ret = new ArrayList();

			int count = m_arrContexts.Count;
			for(int i = 0; i < count; i++)
			{
				NCommandContext context = m_arrContexts[i];
				if(context.m_RangeID == rangeID)
				{
					// Unlike GetEditorBrowsableContexts, this does not check whether the range
					// itself is browsable.
					if(context.m_bVisibleInEditor || includeNonBrowsable)
						ret.Add(context);
				}
			}

			return ret;	
		}
		/// <summary>
		/// This method retrieves all browsable contexts
		/// </summary>
		/// <returns></returns>
		public ArrayList GetEditorBrowsableContexts()
		{
			ArrayList ret = new ArrayList();

			int count = m_arrContexts.Count;
			for(int i = 0; i < count; i++)
			{
				NCommandContext context = m_arrContexts[i];
				
				if(context.m_bVisibleInEditor)
				{
					// A context with range id -1 belongs to no range and is listed whenever it is
					// editor-visible. Otherwise its range must also be editor-browsable.
					if(context.m_RangeID == -1 || IsRangeEditorBrowsable(context.m_RangeID))
						ret.Add(context);
				}
			}

			return ret;
		}
		/// <summary>
		/// This method retrieves a list of commnads with the specified ID
		/// </summary>
		/// <param name="id"></param>
		/// <returns></returns>
		public ArrayList GetCommandsByID(int id)
		{
			// Only commands reachable through toolbars are searched. The result may hold several
			// commands that share one id.
			ArrayList commands = GetAllCommands();

			ArrayList ret = new ArrayList();

			int count = commands.Count;
			for(int i = 0; i < count; i++)
			{
				NCommand cmd = (NCommand)commands[i];
				if(cmd.m_Info.m_ID == id)
					ret.Add(cmd);
			}

			return ret;
		}
		/// <summary>
		/// This method retrieves a list of all toolbar commands managed by this command manager
		/// </summary>
		/// <returns></returns>
		public ArrayList GetAllCommands()
		{
			return GetAllCommands(false);
		}
		/// <summary>
		/// This method retrieves a list of all toolbar commands managed by this command manager
		/// </summary>
		/// <param name="visibleOnly"></param>
		/// <returns></returns>
		public ArrayList GetAllCommands(bool visibleOnly)
		{
			ArrayList toolbarCmds = new ArrayList();
			
			// The order of the result follows the toolbar order, then each toolbar's own command
			// order.
			int count = this.m_CommandBarsManager.m_Toolbars.Count;
			for(int i = 0; i < count; i++)
			{
				NToolbar toolbar = this.m_CommandBarsManager.m_Toolbars[i];
				toolbarCmds.AddRange(toolbar.GetCommands(visibleOnly));
			}

			return toolbarCmds;
		}
		/// <summary>
		/// This method retrieves all command contexts of the specified type
		/// </summary>
		/// <param name="type"></param>
		/// <returns></returns>
		public ArrayList GetContexts(ContextType type)
		{
			ArrayList nContexts = new ArrayList();

			int count = m_arrContexts.Count;
			for(int i = 0; i < count; i++)
			{
				NCommandContext context = m_arrContexts[i];
				if(context.m_Type == type)
					nContexts.Add(context);
			}

			return nContexts;
		}
		/// <summary>
		/// This method processes the specified key combination and returns true
		/// if it was processed by a command or a command context.
		/// </summary>
		/// <param name="e"></param>
		/// <returns></returns>
		public bool ProcessShortcut(KeyEventArgs e)
		{			
			//check for context shortcuts first
			foreach(NCommandContext context in m_arrContexts)
			{
				//test the key and modifier keys
				if(context.m_Info.m_Shortcut.m_Key == e.KeyCode && 
					context.m_Info.m_Shortcut.m_Modifiers == e.Modifiers)
				{
					context.OnShortcut();
					return true;
				}
			}

			//now check commands
            ArrayList commands = GetAllCommands();

			int count = commands.Count;
			for(int i = 0; i < count; i++)
			{
				// The cast uses "as", but the result is dereferenced without a check. Every item
				// from GetAllCommands must be an NCommand.
				NCommand cmd = commands[i] as NCommand;
				
				//test the key and modifier keys
				if(cmd.m_Info.m_Shortcut.m_Key == e.KeyCode && 
				   cmd.m_Info.m_Shortcut.m_Modifiers == e.Modifiers)
				{
					cmd.OnShortcut();
					return true;
				} 
			}

			return false;
		}
		/// <summary>
		/// This method determines whether the range with the specified ID is visible in the 
		/// property browser editor.
		/// </summary>
		/// <param name="rangeID"></param>
		/// <returns></returns>
		public bool IsRangeEditorBrowsable(int rangeID)
		{
			int count = m_arrRanges.Count;
			for(int i = 0; i < count; i++)
			{
				NRange range = m_arrRanges[i];
				if(range.m_ID == rangeID)
					return range.m_bVisibleInEditor;
			}

			// An unknown range id counts as not browsable. Contexts referring to a missing range
			// are hidden from GetEditorBrowsableContexts.
			return false;
		}
		/// <summary>
		/// Returns every command of the managed toolbars to the Default state before a palette is
		/// applied, so no command stays drawn hovered or pressed in the old colours.
		/// </summary>
		internal void ResetCommandStates()
		{
			foreach (NCommand command in GetAllCommands(false))
			{
				command.m_State.m_State = CommandState.Default;
				command.m_State.m_bPushedByMouse = false;
			}
		}
		internal void UpdatePopuPalettes()
		{
			ArrayList combos = GetContexts(ContextType.ComboBox);

			for(int i = 0; i < combos.Count; i++)
			{
                // Every context of type ComboBox is assumed to be an NComboBoxCommandContext. Any
                // other class would give null here and fail on the next line.
                NComboBoxCommandContext comboContext = combos[i] as NComboBoxCommandContext;
				// Each combo list's palette receives a copy of the manager's palette, not a shared
				// reference.
				comboContext.m_ComboBox.m_List.m_Renderer.m_Palette.Copy(this.m_CommandBarsManager.m_Palette);
			}
		}
		/// <summary>
		/// This method retrieves all commands in the specified command collection with the ID specified
		/// </summary>
		/// <param name="commands"></param>
		/// <param name="id"></param>
		/// <returns></returns>
		public static ArrayList GetCommandsFromID(ArrayList commands, int id)
		{
			ArrayList ids = new ArrayList();

			// The foreach cast throws if the list holds anything that is not an NCommand.
			foreach(NCommand cmd in commands)
			{
				if(cmd.m_Info.m_ID == id)
				{
					ids.Add(cmd);
				}
			}

			return ids;
		}
		#endregion

		#region Commands and Ranges

		/// <summary>
		/// Editor settings page
		/// </summary>
		[System.ComponentModel.BrowsableAttribute(false)]
		public NPropertyPage PropertyPage
		{
			get
			{
				// A new property page is created on every read of this property.
				NCommandManagerPropertyPage settingsPage = new NCommandManagerPropertyPage(this);
				return settingsPage;
			}
		}
		#endregion

		#region Fields

		[NonSerialized]
		internal NCommandContextCollection	m_arrContexts;
		[NonSerialized]
		internal NRangeCollection			m_arrRanges;
		
		[NonSerialized]
		internal NCommandBarsManager			m_CommandBarsManager;
		[NonSerialized]
		internal bool						m_bDisposed;

		#endregion

		#region Second names
		internal NCommandBarsManager m_Manager { get { return m_CommandBarsManager; } }
		#endregion

		#region IDisposable Members

		protected void Dispose(bool disposing)
		{
			// Guards against a second Dispose, for example an explicit call followed by a late
			// finalizer, disposing the contexts twice.
			if (m_bDisposed)
				return;

			// The contexts and ranges are touched only on an explicit Dispose. On the finalizer
			// path they may already have been collected, so only the flag is set.
			if (disposing)
			{
				// Each context is disposed before the collection is cleared. Clearing first would
				// drop the references and leave the contexts undisposed.
				for(int i = 0, count = m_arrContexts.Count; i < count; i++)
					m_arrContexts[i].Dispose();

				m_arrContexts.Clear();
				m_arrRanges.Clear();
			}

			m_bDisposed = true;
		}
		public void Dispose()
		{

			Dispose(true);
			// After an explicit dispose, finalization is suppressed. The finalizer would only
			// repeat a call that the disposed flag already turns into a no-op.
			System.GC.SuppressFinalize(this);
		}

		#endregion
	}

}
