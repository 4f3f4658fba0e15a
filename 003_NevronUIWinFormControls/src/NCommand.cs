using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.ComponentModel.Design;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <remarks>
	/// <strong>NCommand</strong> objects are what the commands bars consist of.
	/// They are flat lightweight components, that mimic the behavior 
	/// of Windows controls like buttons, checkboxes, radiobuttons.
	/// <br/>
	/// <br/>
	/// NCommand objects do not consist of one unit which can be styled 
	/// or behave properly, but are essentially a collection of visual 
	/// parts (e.g. the text label is one part, the image label is another etc.).
	/// </remarks>
	[Serializable]
	[TypeConverter(typeof(NCommandConverter))]
	[DesignTimeVisible(false)]
	[DefaultProperty("Text")]
	[ToolboxItem(false)]
	[Designer(typeof(NCommandDesigner))]
	public class NCommand : Component, ICloneable, INRendererProvider, 
					   INPaletteProvider, INCommandCollection, INCommandBarsObject,
					   INPropertyPageProvider, INSerializable
	{
		#region Fields
		[NonSerialized]
		internal NCommandParent m_Parent;
		[NonSerialized]
		internal NCommandContext m_Context;
		[NonSerialized]
		internal NCommandCollection m_ParentCollection;
		[NonSerialized]
		internal NMenuWindow m_Menu;
		[NonSerialized]
		internal NCommandCollection m_Commands;
		[NonSerialized]
		internal NCommandState m_State;
		internal NCommandProperties m_Properties;
		internal CommandMeaning m_CommandType;
		[NonSerialized]
		internal bool m_bDisposing;
		[NonSerialized]
		internal bool m_bInternalUpdate;
		internal bool m_bOwnState;
		internal bool m_bEnabled;
		internal bool m_bChecked;
		internal bool m_bOwnMetrics;
		internal bool m_bOwnPaint;

		private static object m_EventClick;
		private static object m_EventSelect;
		private static object m_EventDeselect;
		private static object m_EventPopup;
		private static object m_EventClosePopup;
		private static object m_EventMeasure;
		private static object m_EventDraw;
		private static object m_EventQueryUIState;
		#endregion

		#region Constructors
		/// <summary>
		/// Standard constructor.
		/// </summary>
		public NCommand()
		{
			InitDefault();
		}
		/// <summary>
		/// Constructor with one parameter.
		/// </summary>
		/// <param name="props">
		/// The properties of the newly constructed NCommand object.
		/// </param>
		public NCommand(NCommandProperties props)
		{
			InitDefault();
			// Copy the properties
			m_Properties.m_Owner = this;
			// The owner is set before copying, so the copied values belong to this command and not
			// to the source.
			m_Properties.Copy(props);
			// Set the visual state visibility flag
			m_State.m_bVisible = m_Properties.m_bVisible;
		}
		#endregion

		#region Event controll
		/// <summary>
		/// Each key object is a unique key into the component's Events list and is shared by every
		/// instance.
		/// </summary>
		static NCommand()
		{
			m_EventClick = new object();
			m_EventSelect = new object();
			m_EventDeselect = new object();
			m_EventPopup = new object();
			m_EventClosePopup = new object();
			m_EventMeasure = new object();
			m_EventDraw = new object();
			m_EventQueryUIState = new object();
		}
		#endregion

		#region Initialization
		/// <summary>
		/// Initializes the default state of the command.
		/// </summary>
		protected internal virtual void InitDefault()
		{
			m_Properties = new NCommandProperties(this);
			m_State = new NCommandState(this);
			m_CommandType = CommandMeaning.Normal;
			m_Commands = new NCommandCollection(this);
			m_ParentCollection = null;
			m_bOwnState = true;
			m_bEnabled = true;
			m_bChecked = false;
		}
		#endregion

		#region Events
		/// <summary>
		/// Occures when the command is pushed.
		/// </summary>
		[DescriptionAttribute("Fired when the NCommand is clicked(executed).")]
		[CategoryAttribute("Nevron.Command")]
		public event CommandEventHandler Click
		{
			add
			{
				Events.AddHandler(m_EventClick, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventClick, value);
			}
		}
		/// <summary>
		/// Occures when the command is selected.
		/// </summary>
		[DescriptionAttribute("Fired when the NCommand is hovered(selected).")]
		[CategoryAttribute("Nevron.Command")]
		public event CommandEventHandler Select
		{
			add
			{
				Events.AddHandler(m_EventSelect, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventSelect, value);
			}
		}
		/// <summary>
		/// Occures when the command is deselected.
		/// </summary>
		[DescriptionAttribute("Fired when the NCommand is unhovered(deselected).")]
		[CategoryAttribute("Nevron.Command")]
		public event CommandEventHandler Deselect
		{
			add
			{
				Events.AddHandler(m_EventDeselect, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventDeselect, value);
			}
		}
		/// <summary>
		/// Occures when the command needs to show its child menu.
		/// </summary>
		[DescriptionAttribute("Fired when the NCommand is about to show its child menu.")]
		[CategoryAttribute("Nevron.Command")]
		public event CommandEventHandler Popup
		{
			add
			{
				Events.AddHandler(m_EventPopup, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventPopup, value);
			}
		}
		/// <summary>
		/// Occures when the command needs to revert to normal state.
		/// </summary>
		[DescriptionAttribute("Fired when the NCommand closes its child menu.")]
		[CategoryAttribute("Nevron.Command")]
		public event CommandEventHandler ClosePopup
		{
			add
			{
				Events.AddHandler(m_EventClosePopup, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventClosePopup, value);
			}
		}
		/// <summary>
		/// Occures when the command needs to be measured.
		/// </summary>
		[DescriptionAttribute("Fired when the NCommand needs measuring (works only if the \"OwnMeasure\" flag is set to true).")]
		[CategoryAttribute("Nevron.Command")]
		public event MeasureCommandEventHandler Measure
		{
			add
			{
				Events.AddHandler(m_EventMeasure, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventMeasure, value);
			}
		}
		/// <summary>
		/// Occures when the command needs to be painted.
		/// </summary>
		[CategoryAttribute("Nevron.Command")]
		[DescriptionAttribute("Fired when the NCommand needs painting (works only if the \"OwnPaint\" flag is set to true).")]
		public event DrawCommandEventHandler Paint
		{
			add
			{
				Events.AddHandler(m_EventDraw, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventDraw, value);
			}
		}
		/// <summary>
		/// Fires just before the command is painted.
		/// </summary>
		[CategoryAttribute("Nevron.Command")]
		[DescriptionAttribute("Fired just before the command is painted. Use this event if you want to dynamically update its state.")]
		public event QueryCommandUIStateEventHandler QueryUIState
		{
			add
			{
				Events.AddHandler(m_EventQueryUIState, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventQueryUIState, value);
			}
		}
		#endregion

		#region Event invocation
		/// <summary>
		/// Invokes the Selected event.
		/// </summary>
		protected internal virtual void OnSelect()
		{
			// Each event can be turned off through the controllable-events flags. A disabled event
			// skips both the local handler and any bubbling.
			if (!m_Properties.m_ControllableEvents.m_bSelect)
				return;

			CommandEventHandler evHandler = Events[m_EventSelect] as CommandEventHandler;
			if (evHandler != null)
				evHandler(this, new CommandEventArgs(this));
		}
		/// <summary>
		/// Invokes the Popup event.
		/// </summary>
		protected internal virtual void OnPopup()
		{
			if (!m_Properties.m_ControllableEvents.m_bPopup)
				return;

			CommandEventHandler evHandler = Events[m_EventPopup] as CommandEventHandler;
			CommandEventArgs args = new CommandEventArgs(this);
			if (evHandler != null)
			{
				evHandler(this, args);
				// A local handler that cancels the popup also keeps the bar and manager from being
				// told. The menu is still shown by ShowMenu.
				if (args.m_bCancel)
					return;
			}
            
			if (!m_Properties.m_ControllableEvents.m_bIndirect)
				return;

			NCommandParent pParentBar = TopLevelParent;
			if (pParentBar != null)
			{
				pParentBar.OnCommandPopup(args);
				if (args.m_bCancel)
					return;
			}

			if (pParentBar != null && pParentBar.m_Manager != null)
				pParentBar.m_Manager.OnCommandPopup(args);
		}
		/// <summary>
		/// Invokes the Deselected event.
		/// </summary>
		protected internal virtual void OnDeselect()
		{
			if (!m_Properties.m_ControllableEvents.m_bDeselect)
				return;

			CommandEventHandler evHandler = Events[m_EventDeselect] as CommandEventHandler;
			if (evHandler != null)
				evHandler(this, new CommandEventArgs(this));
		}
		/// <summary>
		/// Invokes the Pushed event.
		/// </summary>
		protected virtual void OnClick()
		{
			// Disabled commands ignore clicks and shortcuts.
			if (!m_bEnabled)
				return;

			// A pendant clone, marked by a ParamCommand with m_bOwnState false, passes the click
			// on to its source command. The source then raises its own events, so the clone's
			// Click handlers and flags are never consulted.
			if (m_Properties.m_ParamCommand is NCommand && !m_bOwnState)
			{
				CallParamClick();
				return;
			}

			if (!m_Properties.m_ControllableEvents.m_bClick)
				return;

			CommandEventHandler evHandler = Events[m_EventClick] as CommandEventHandler;
			CommandEventArgs args = new CommandEventArgs(this);
			if (evHandler != null)
			{
				evHandler(this, args);
				if (args.m_bCancel)
					return;
			}
            
			// The indirect flag controls whether the click, once the local handler has not
			// cancelled it, bubbles on to the context, then the top-level bar, then the manager. A
			// context that reports it executed the command stops the chain.
			if (!m_Properties.m_ControllableEvents.m_bIndirect)
				return;

			if (m_Context != null && m_Context.ExecuteCommand(this))
				return;

			NCommandParent pParentBar = TopLevelParent;
			if (pParentBar == null)
				return;

			// The same args object is passed on, so a bar handler that cancels it keeps the
			// manager from seeing the click.
			pParentBar.OnCommandClick(args);
			if (args.m_bCancel)
				return;

			if (pParentBar.m_Manager != null)
				pParentBar.m_Manager.OnCommandClicked(args);
		}
		/// <summary>
		/// Invokes the event on the parameter command.
		/// </summary>
		protected virtual void CallParamClick()
		{
			if (m_Properties.m_ParamCommand is NCommand)
				((NCommand)m_Properties.m_ParamCommand).PerformClick();
		}
		/// <summary>
		/// Invokes the Measure event.
		/// </summary>
		/// <param name="args"></param>
		protected internal virtual void OnMeasure(MeasureCommandEventArgs args)
		{
			MeasureCommandEventHandler handler = Events[m_EventMeasure] as MeasureCommandEventHandler;
			if (handler == null)
				return;
        
			handler(this, args);
		}
		/// <summary>
		/// Invoked when the shortcut of the command is pressed.
		/// </summary>
		protected internal virtual void OnShortcut()
		{
			OnClick();
		}
		/// <summary>
		/// Invokes the QueryUIState event.
		/// </summary>
		/// <param name="state">State of the UI.</param>
		protected internal virtual void OnQueryUIState(ref NCommandUIState state)
		{
			if (!m_Properties.m_ControllableEvents.m_bQueryUIState)
				return;

			QueryCommandUIStateEventHandler qhandler = Events[m_EventQueryUIState] as QueryCommandUIStateEventHandler;
			QueryCommandUIStateEventArgs args;
			// When a local QueryUIState handler exists, it alone decides. The manager is not asked
			// and the indirect flag is ignored. The handler's result is copied back into the
			// caller's state before it is applied.
			if (qhandler != null)
			{
				args = new QueryCommandUIStateEventArgs(this, state);
				qhandler(this, args);
				state.Copy(args.UIState);
				state.Apply();
				return;
			}

			if (!m_Properties.m_ControllableEvents.m_bIndirect)
				return;

			NCommandBarsManager m = Manager;
			if (m != null)
				m.OnQueryCommandUIState(ref state);

			// Applied here even when there is no manager. PerformClick applies it again only if it
			// reports Changed.
			state.Apply();
		}
		#endregion

		#region String conversion
		public override string ToString()
		{
			// Empty text falls back to a fixed label, so designers and lists never show a blank
			// entry.
			if (m_Properties.m_sText.Length > 0)
				return m_Properties.m_sText;
            
			return "Nevron.Command";
		}
		#endregion

		#region Misc
		/// <summary>
		/// Checks if the given comand is child of the current one.
		/// </summary>
		/// <param name="comm">
		/// The command to check.
		/// </param>
		/// <returns>
		/// Returns true if the command is child and false otherwise.
		/// </returns>
		public bool Contains(NCommand comm)
		{
			// Searches the direct children first, then every subtree depth-first. The cost grows
			// with the size of the whole tree.
			if (m_Commands.Contains(comm))
				return true;

			NCommand child;
			int cCount = m_Commands.Count;

			for (int i = 0; i < cCount; i++)
			{
				child = m_Commands[i];
				if (child.Contains(comm))
					return true;
			}

			return false;
		}
		/// <summary>
		/// Creates an NCommand from the given context.
		/// </summary>
		/// <param name="context">
		/// The context from which to clone the user interface for the new context.
		/// </param>
		/// <returns></returns>
		public static NCommand FromContext(NCommandContext context)
		{
			if (context == null)
				return null;

			NCommand command;

			// In design mode, commands are created through the designer host so they become sited
			// components. The host is assumed to exist.
			bool bDesign = context.m_bDesignMode;
			IDesignerHost iHost = null;

			if (bDesign)
				iHost = context.GetServiceInternal(typeof(IDesignerHost)) as IDesignerHost;

			switch (context.m_ContextType)
			{
				case ContextType.ComboBox:
					if (bDesign)
						command = iHost.CreateComponent(typeof(NComboBoxCommand)) as NCommand;
					else
						command = new NComboBoxCommand();
					NComboBoxCommandContext cbcc = context as NComboBoxCommandContext;
					NComboBoxCommand cbc = command as NComboBoxCommand;
					// A combo context carries combo settings that a plain command lacks. Here the
					// context and command types are assumed to match the ComboBox case.
					cbc.HostedControl.InitFromCombo(cbcc.m_Combo);
					cbc.m_iMinDropDownWidth = cbcc.m_iMinDropDownWidth;
					cbc.m_iMaxDropDownHeight = cbcc.m_iMaxDropDownHeight;
					break;
				case ContextType.ListBox:
					if (bDesign)
						command = iHost.CreateComponent(typeof(NListBoxCommand)) as NCommand;
					else
						command = new NListBoxCommand();
					break;
				default:
					if (bDesign)
						command = iHost.CreateComponent(typeof(NCommand)) as NCommand;
					else
						command = new NCommand();
					break;
			}

			// Properties, style, visibility, checked and enabled all come from the context. The
			// command is then registered with it, and children are built recursively from child
			// contexts in the same order.
			command.m_Properties.Copy(context.m_Properties);
			command.SetImageList(command.m_Properties.m_ImageList);
			command.m_State.m_Style = context.m_Properties.m_Style;
			command.m_State.m_bVisible = context.m_Properties.m_bVisible;
			command.m_bChecked = context.GetChecked();
			command.SetEnabled(context.GetEnabled());

			context.AddCommand(command);

			foreach (NCommandContext child in context.m_arrContexts)
			{
				NCommand childComm = FromContext(child);
				command.m_Commands.Add(childComm);
			}

			return command;
		}
		/// <summary>
		/// Performs a deep copy of the given command.
		/// </summary>
		public static NCommand FromCommand(NCommand comm)
		{
			return comm.Clone() as NCommand;
		}
		/// <summary>
		/// Disposes the command.
		/// </summary>
		/// <param name="disposing">
		/// Indicates if managed resources should be disposed.
		/// </param>
		protected override void Dispose(bool disposing)
		{
			// Set first, so TopLevelParent and TopLevelCommand return null for the rest of
			// disposal.
			m_bDisposing = true;
			if (disposing)
			{
				// An open submenu is closed before the children are disposed, so the menu window
				// does not keep references to disposed commands.
				if (m_State.m_State == CommandState.DroppedDown)
					CloseMenu();

				if (m_Context != null)
					m_Context.RemoveCommand(this);

				// Disposal runs backwards, so children that remove themselves from the collection
				// while being disposed do not shift the indices still to be visited.
				for (int i = m_Commands.Count - 1; i >= 0; i--)
					m_Commands[i].Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion
        
		#region Parent nulling
		internal void RemoveChildCommandsRecursive(NCommand pComm)
		{
			// Walks down the chain of open submenus first, so the deepest dropped-down child is
			// torn down before its own parent menu window is disposed.
			NCommand pDropCommand = pComm.m_Commands[CommandState.DroppedDown];
			if (pDropCommand != null)
				RemoveChildCommandsRecursive(pDropCommand);

			foreach (NCommand comm in pComm.m_Menu.m_Commands)
				comm.m_Parent = null;

			// The menu's command list is detached before the collection is cleared, so clearing it
			// does not touch the menu window's copy of the children.
			pComm.m_Menu.m_Commands = null;
			pComm.m_Commands.ClearInternal();
			pComm.m_Menu.Dispose();
			pComm.m_Menu = null;
		}
		#endregion

		#region Invalidations
		/// <summary>
		/// Used internally.
		/// </summary>
		internal void InvalidateCommand(bool measure, InvalidationType type)
		{
			if (m_Parent == null)
				return;

			switch (type)
			{
				// Bounds relayouts the parent without a full repaint and repaints only this
				// command. None relayouts only. Total relayouts and repaints everything. A command
				// with no parent is ignored.
				case InvalidationType.Bounds:
					m_Parent.UpdateCommands(measure, false);
					m_Parent.InvalidateCommand(this);
					break;
				case InvalidationType.None:
					m_Parent.UpdateCommands(measure, false);
					break;
				case InvalidationType.Total:
					m_Parent.UpdateCommands(measure, true);
					break;
			}
		}
		#endregion

		#region Misc
		internal bool ShowArrow()
		{
			// Inside a menu window, any command with children always shows the submenu arrow,
			// whatever ShowArrowStyle says.
			if (m_Parent is NMenuWindow && m_Commands.Count > 0)
				return true;

			switch (m_Properties.m_ShowArrowStyle)
			{
				case ShowArrowStyle.Default: 
					return m_Commands.Count > 0;
				case ShowArrowStyle.Always:
					return true;
				default:
					return false;
			}
		}
		#endregion

		#region Drop-down
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="pt"></param>
		/// <param name="bArrow"></param>
		/// <returns></returns>
		internal bool DroppedDown(Point pt, bool bArrow)
		{
			// The explicit Always and Never behaviours take precedence over everything else.
			// Inside a menu window, a command drops down exactly when it has children.
			if (m_Properties.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
				return true;
			else if (m_Properties.m_DropDownBehaviour == DropDownBehaviour.NeverDropDown)
				return false;

			if (m_Parent is NMenuWindow)
				return m_Commands.Count > 0;

			int iCount = (int)this.m_Commands.Count;
			bool bDrop = iCount > 0;

			if (m_Properties.m_DropDownBehaviour == DropDownBehaviour.AlwaysDropDown)
				return true;

			bool bShow = this.ShowArrow();
			Rectangle rect = this.m_Parent.m_Renderer.GetArrowRect(this);
			bool bInside = rect.Contains(pt);
            
			switch (m_Properties.m_DropDownBehaviour)
			{
				case DropDownBehaviour.Default:
					// On a bar with a visible split arrow and children, only a press inside the
					// arrow rectangle opens the submenu. A press elsewhere counts as a click.
					if (bArrow && bShow)
					{
						if (bDrop)
							return bInside;

						return bDrop;
					
					}
					else
						return bDrop;

				case DropDownBehaviour.NeverDropDown:
					return false;
			}
			return false;
		}
		#endregion

		#region State handling
		/// <summary>
		/// Performs the click operation on the NCommand and also invokes the Click event.
		/// </summary>
		public virtual void PerformClick()
		{
			if (!m_bEnabled)
				return;

			OnClick();

            
			// After a click, the UI state is queried again so handlers can update things like
			// checked or enabled in reaction to the click. The command is repainted only when
			// something changed.
			NCommandUIState state = new NCommandUIState(this);
			OnQueryUIState(ref state);
			if (!state.Changed)
				return;
			
			state.Apply();

			if (m_Parent != null)
				m_Parent.InvalidateCommand(this);
		}
		#endregion

		#region Image/Tooltip Retrieval
		/// <summary>
		/// Gets the image for the current state of the command.
		/// </summary>
		protected internal virtual Image GetImage()
		{
			// An explicit Image always wins over the image list. Hover and pushed indexes apply
			// only when they are not -1. An index outside the list yields no image instead of
			// throwing. For example, with 3 images, index 3 returns null.
			if (m_Properties.m_Image != null)
				return m_Properties.m_Image;

			ImageList list = m_Properties.m_ImageList;
			// Without a list of its own or of its bar, the command takes the manager's list.
			if (list == null && m_Parent != null && m_Parent.m_Manager != null)
				list = m_Parent.m_Manager.m_imageList;

			if (list == null)
				return null;

			int iIndex = m_Properties.m_ImageIndex;
                
			switch (this.m_State.m_State)
			{
				case CommandState.Hovered:
					if (m_Properties.m_HoverImageIndex != -1)
						iIndex = m_Properties.m_HoverImageIndex;
					break;
				case CommandState.Pushed:
					if (m_Properties.m_PushedImageIndex != -1)
						iIndex = m_Properties.m_PushedImageIndex;
					break;
			}

			if (iIndex < 0 || iIndex > list.Images.Count - 1)
				return null;

			return list.Images[iIndex];
		}

		/// <summary>
		/// Gets the tooltip for the command.
		/// </summary>
		protected internal virtual string GetTooltip()
		{
			string sText = "", sShort = "";


			// When bound to a context, the context's tooltip is used and the command's own is
			// ignored. An empty result falls back to the command text.
			if (m_Context != null)
			{
				if (m_Context.m_sTooltip != null)
					sText = m_Context.m_sTooltip;
			}
			else
				sText = m_Properties.m_sTooltip;

			if (sText == null || sText.Length == 0)
				sText = m_Properties.m_sText;

			if (!m_Properties.m_Shortcut.IsEmpty())
				sShort = m_Properties.m_Shortcut.ToString();

			// The shortcut is appended with no space. For example, text "Open" with a Ctrl+O
			// shortcut gives "Open(" followed by the shortcut's string form and ")".
			if (sShort.Length > 0)
				sText += "(" + sShort + ")";

			return sText;
		}
		#endregion

		#region Paint
		/// <summary>
		/// Invokes the draw event.
		/// </summary>
		/// <param name="g">
		/// The graphics object to paint to.
		/// </param>
		protected internal virtual void OnPaint(Graphics g)
		{
			DrawCommandEventHandler handler = Events[m_EventDraw] as DrawCommandEventHandler;
			if (handler == null)
				return;

			DrawCommandEventArgs args = new DrawCommandEventArgs(this, g);
			handler(this, args);
		}
		#endregion

		#region Setters
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="pt"></param>
		protected internal virtual void SetLocation(Point pt)
		{
			m_State.m_Bounds.Location = pt;
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="value"></param>
		protected internal virtual void SetEnabled(bool value)
		{
			m_bEnabled = value;
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="visible"></param>
		/// <param name="defaultAlso"></param>
		protected internal virtual void SetVisibility(bool visible, bool defaultAlso)
		{
			m_State.m_bVisible = visible;
			if (defaultAlso)
				m_Properties.m_bVisible = visible;
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="sz"></param>
		protected internal virtual void SetSize(Size sz)
		{
			m_State.m_Bounds.Size = sz;
		}
		#endregion
        
		#region Popup/close popup
		/// <summary>
		/// Shows the popup window for the command.
		/// </summary>
		/// <param name="animate">
		/// Indicates if showing the window should be animated.
		/// </param>
		protected internal virtual void ShowMenu(bool animate)
		{
			if (this.DesignMode || NCommandBarsManager.m_bFakeAnimation)
				animate = false;

			// The parent is suspended while the menu is built, so re-parenting every child does
			// not trigger a relayout of the bar for each one. It is released only after Show
			// returns. An exception from OnPopup or CreateMenu leaves it suspended.
			m_Parent.Suspend = true;

			// Popup handlers run before the menu window exists, so they can still add or remove
			// child commands and the menu will show the updated list.
			OnPopup();

			m_Menu = CreateMenu();

			// Each child takes on the menu's style and the menu as its parent. From then on its
			// invalidations go to the menu window and no longer to the bar.
			foreach (NCommand comm in m_Commands)
			{
				m_Menu.ApplyStyle(comm);
				comm.m_Parent = m_Menu;
			}

			// The menu and this command share one collection instance. CloseMenu relies on this
			// when it detaches the menu's list and clears this one.
			m_Menu.m_Commands = m_Commands;
			m_Commands.m_Parent = m_Menu;
        
			m_Menu.Show(this, animate);
			m_Parent.Suspend = false;
		}
		/// <summary>
		/// Hides the popup window for the command.
		/// </summary>
		protected internal virtual void CloseMenu()
		{
			if (m_Menu == null)
				return;

			// Any open nested submenu is closed from the bottom up before this menu goes away;
			// otherwise child menu windows would stay open with no owner.
			NCommand pDropCommand = m_Commands[CommandState.DroppedDown];
			if (pDropCommand != null)
				RemoveChildCommandsRecursive(pDropCommand);

			// Children are reparented to no parent while the menu closes, so later invalidations
			// from them stop at InvalidateCommand's null-parent check instead of reaching a
			// disposed window.
			foreach (NCommand comm in m_Menu.m_Commands)
				comm.m_Parent = null;

			m_Menu.m_Commands = null;
			m_Commands.ClearInternal();
			m_Commands.m_Parent = null;

			m_Menu.Dispose();
			m_Menu = null;

			// ClosePopup is raised only after the menu is disposed and m_Menu is null, so handlers
			// see the command in its closed state. It is not filtered by the controllable-events
			// flags, unlike Select, Popup and Click.
			CommandEventHandler evClose = Events[m_EventClosePopup] as CommandEventHandler;
			if (evClose != null)
				evClose(this, new CommandEventArgs(this));
		}
		#endregion

		#region CreateMenu
		/// <summary>
		/// Used internally.
		/// </summary>
		protected internal virtual NMenuWindow CreateMenu()
		{
			try
			{
				// A MenuType set on the command overrides the global default menu type. The type
				// must derive from NMenuWindow and have a public parameterless constructor.
				Type tMenuType = m_Properties.m_MenuType != null ? m_Properties.m_MenuType : NUIManager.Instance.m_tDefaultMenuType;
				NMenuWindow menu = (NMenuWindow)Activator.CreateInstance(tMenuType);

				menu.m_Manager = this.m_Parent.m_Manager;
				menu.m_iDropDownMargin = m_Properties.m_NMenuProperties.m_iDropDownMargin;

				menu.m_Properties.Copy(m_Properties.m_NMenuProperties);
				// The menu palette comes from the menu properties if one is set, otherwise from
				// the parent renderer. It is copied, so later changes to the source do not reach
				// an open menu.
				NPalette pal = m_Properties.m_NMenuProperties.m_Palette != null ? 
							   m_Properties.m_NMenuProperties.m_Palette : m_Parent.m_Renderer.m_Palette;

				menu.m_Renderer.m_Palette.Copy(pal);
                
				menu.BackColor = pal.m_ColorTable.m_Menu.Color;

				return menu;
			}
			catch(Exception e)
			{
				// Any failure is rethrown as ArgumentException carrying only the message; the
				// original stack is not kept.
				throw new ArgumentException("Could not create menu; error was: " + e.Message);
			}
		}
		#endregion

		#region SetImageList
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="list"></param>
		protected internal virtual void SetImageList(ImageList list)
		{
			m_Properties.m_ImageList = list;
		}
		#endregion

		#region PropertyPage Retrieval
		/// <summary>
		/// Retrieves an instance of the NPropertyPage that could be used to edit the NCommand object.
		/// </summary>
		[Browsable(false)]
		public virtual NPropertyPage PropertyPage
		{
			get
			{
				NCommandPropertyPage page = new NCommandPropertyPage();
				page.Initialize(this);

				return page;
			}
		}
		#endregion

		#region Cloning
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <returns></returns>
		public virtual object Clone()
		{
			NCommand ret;
			// At design time the copy is created through the designer host, so it is sited and
			// serialized like any other component. Children are cloned recursively by the same
			// rule.
			if (DesignMode)
			{
				IDesignerHost iHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
				ret = iHost.CreateComponent(typeof(NCommand)) as NCommand;
			}
			else
				ret = new NCommand(this.m_Properties);

			ret.m_Properties.Copy(this.m_Properties);
			ret.m_State.m_Style = this.m_State.m_Style;
			ret.m_State.m_bVisible = this.m_Properties.m_bVisible;
			ret.m_bEnabled = m_bEnabled;
			ret.m_bChecked = m_bChecked;

			for (int i = 0; i < m_Commands.Count; i++)
			{
				NCommand comm = m_Commands[i];
				ret.m_Commands.Add(comm.Clone() as NCommand);
			}

			// A clone of a context-bound command joins the same context, so context-wide changes
			// to enabled or checked reach it as well.
			if (m_Context != null)
			{
				m_Context.m_Commands.Add(ret);
				ret.m_Context = m_Context;
			}

			return ret;
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		/// <param name="from">The parent of the clone operation</param>
		/// <returns></returns>
		protected internal virtual NCommand CloneForPendant(NCommand from)
		{
			// Builds a pendant copy: it starts from the source's properties and keeps a link to
			// the source through ParamCommand. It does not own its state, so OnClick forwards
			// clicks to the source. Each child becomes a pendant of its own source child.
			NCommand ret = new NCommand(from.m_Properties);

			ret.m_Properties.m_ParamCommand = from;
			ret.m_State.m_Style = from.m_State.m_Style;
			ret.m_State.m_bVisible = from.m_Properties.m_bVisible;
			ret.m_bChecked = from.m_bChecked;
			ret.m_bEnabled = from.m_bEnabled;
			ret.m_bOwnState = false;
			ret.m_State.m_bVisPendForVis = true;

			for (int i = 0; i < from.m_Commands.Count; i++)
			{
				NCommand comm = from.m_Commands[i];
				ret.m_Commands.Add(comm.CloneForPendant(comm));
			}

			return ret;
		}
		#endregion

		#region Non-serialized properties
		/// <summary>
		/// Gets the parent command bars manager.
		/// </summary>
		[Browsable(false)]
		public NCommandBarsManager Manager
		{
			get
			{
				// Uses the direct parent's manager while the command is shown. Otherwise it falls
				// back to the top-level bar's manager, for example while the command sits in a
				// closed submenu.
				if (m_Parent != null)
					return m_Parent.m_Manager;

				NCommandParent pTopParent = TopLevelParent;
				if (pTopParent != null)
					return pTopParent.m_Manager;

				return null;
			}
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ApplyPalette(NPalette pal)
		{
			// Do nothing!
		}
		/// <summary>
		/// Specifies how the control participates in inheriting palettes from its ancestors and which elements of the renderer are inherited.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public PaletteInheritance PaletteInheritance
		{
			get
			{
				return PaletteInheritance.All;
			}
			set
			{
			}
		}
		/// <summary>
		/// Gets or sets the renderer that should be used for painting this command.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[Description("Gets the Parent's renderer.")]
		public NUIRenderer Renderer
		{
			get
			{
				if (m_Parent != null)
					return m_Parent.m_Renderer;

				NCommandParent pTopParent = TopLevelParent;
				if (pTopParent == null)
					return null;

				return pTopParent.m_Renderer;
			}
			set
			{
			}
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public NPalette Palette
		{
			get
			{
				NUIRenderer iRen = this.Renderer;
				if (iRen == null)
					return null;
				return iRen.m_Palette;
			}
			set
			{
				// The palette always comes from the renderer and cannot be set per command.
				throw new ArgumentException("You are not allowed to set the Palette through a NCommand object.");
			}
		}
		#endregion

        #region INSerializable Members
        /// <summary>
        /// Implementation of the INSerializable interface.
        /// </summary>
        public virtual NSerializationData GetSerializationData()
        {
            NCommandData data = new NCommandData();
            data.Command = this;

            return data;
        }
        #endregion

        #region Internal Properties
        /// <summary>
		/// Used internally.
		/// </summary>
		internal bool m_bCompleteDirection
		{
			get
			{
				// Only normal and control-host commands report true.
				return this.m_CommandType == CommandMeaning.Normal ||
					   this.m_CommandType == CommandMeaning.ControlHost;
			}
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		internal bool DesignMode
		{
			get
			{
				return base.DesignMode;
			}
		}
		#endregion
		#region Non-browsable properties
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[Browsable(false)]
		public NCommandParent Parent
		{
			get
			{
				return m_Parent;
			}
		}
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[Browsable(false)]
		public NCommandCollection ParentCollection
		{
			get
			{
				return m_ParentCollection;
			}
		}
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[Browsable(false)]
		public NCommand ParentCommand
		{
			get
			{
				if (m_ParentCollection == null)
					return null;

				return m_ParentCollection.m_ParentCommand;
			}
		}
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[Browsable(false)]
		public NCommandParent TopLevelParent
		{
			get
			{
				// Returns null while disposing, so events fired during teardown do not bubble to a
				// bar or manager that may already be going away.
				if (m_bDisposing)
					return null;

				NCommand pTopCommand = this.TopLevelCommand;
				if (pTopCommand == null)
					return null;

				return pTopCommand.m_Parent;
			}
		}
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[Browsable(false)]
		public NCommand TopLevelCommand
		{
			get
			{
				if (m_bDisposing)
					return null;

				if (m_ParentCollection == null)
					return this;

				NCommand pArgComm = m_ParentCollection.m_ParentCommand;

				if (pArgComm == null)
					return this;

				// Climbs the ParentCollection chain until a command has no owning command. That
				// outermost command's m_Parent is the bar that receives bubbled events.
				while(true)
				{
					if (pArgComm.m_ParentCollection == null)
						return pArgComm;

					NCommand pNewArgComm = pArgComm.m_ParentCollection.m_ParentCommand;
					if (pNewArgComm == null)
						return pArgComm;
					pArgComm = pNewArgComm;

				}
			}
		}
		#endregion

		#region Context
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[DefaultValue(null)]
		[Browsable(false)]
		public virtual NCommandContext Context
		{
			get
			{
				return m_Context;
			}
			set
			{
				if (this.m_Context == value)
					return;

				// Assigning a context goes through the context's AddCommand, which is expected to
				// set m_Context. Setting the same context again does nothing.
				value.AddCommand(this);
			}
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		protected internal virtual void UpdateFromContext()
		{
		}
		#endregion
		#region Browsable properties
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[DefaultValue(true)]
		[CategoryAttribute("Nevron.Command")]
		[Description("Gets or sets a value whether the command is enabled.")]
		public virtual bool Enabled
		{
			get
			{
				return m_bEnabled;
			}
			set
			{
				if (value == m_bEnabled)
					return;

				// When bound to a context, the change goes through the context so every command
				// sharing it is updated. Otherwise only this command changes and repaints.
				if (m_Context != null)
					m_Context.SetEnabled(value);
				else
				{
					SetEnabled(value);
					InvalidateCommand(false, InvalidationType.Bounds );
				}
			}
		}
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[DefaultValue(false)]
		[CategoryAttribute("Nevron.Command")]
		[Description("Gets or sets a value whether the command is checked.")]
		public virtual bool Checked
		{
			get
			{
				return m_bChecked;
			}
			set
			{
				if (value == m_bChecked)
					return;

				if (m_Context != null)
					m_Context.SetChecked(value);
				else
				{
					if (m_Parent != null)
					{
						// The parent may veto a Checked change with an exception, for example to
						// enforce radio-style groups.
						if (!m_Parent.CanAcceptPropertyChange("Checked", value))
							throw new ArgumentException("The parent of this command does not accepts this property value!");
					}

					m_bChecked = value;
					InvalidateCommand(false, InvalidationType.Bounds );
				}

			}
		}

		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[NDesignOnlyBrowsable(true)]
		[CategoryAttribute("Nevron.Command")]
		[Description("Gets the commands associated with this command.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual NCommandCollection Commands
		{
			get
			{
				return m_Commands;
			}
		}

		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[NDesignOnlyBrowsable(true)]
		[DefaultValue(false)]
		[CategoryAttribute("Nevron.Command")]
		[Description("Gets or sets a value whether painting will be handled by the command itself.")]
		public virtual bool OwnPaint
		{
			get
			{
				return this.m_bOwnPaint;
			}
			set
			{
				m_bOwnPaint = value;
			}
		}
		/// <summary>
		/// VISUAL DESIGNER SUPPORT
		/// </summary>
		[NDesignOnlyBrowsable(true)]
		[DefaultValue(false)]
		[CategoryAttribute("Nevron.Command")]
		[Description("Gets or sets a value whether measuring will be handled by the command itself.")]
		public virtual bool OwnMeasure
		{
			get
			{
				return this.m_bOwnMetrics;
			}
			set
			{
				m_bOwnMetrics = value;
			}
		}
		#endregion
		#region Serialization-related

		internal bool IsParamCommandForChild
		{
			get
			{
				foreach (NCommand comm in m_Commands)
				{
					if (comm.m_Properties.m_bHasParamCommand)
						return true;
				}

				return false;
			}
		}
		/// <summary>
		/// Used internally.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Gets or sets the common properties for the NCommand.")]
		[CategoryAttribute("Nevron.Command")]
		public NCommandProperties Properties
		{
			get
			{
				return m_Properties;
			}
			set
			{
				if (value == null)
					throw new ArgumentException("Cannot set CommandProperties as null.");

				// A new properties object is adopted as is and its owner is repointed to this
				// command.
				m_Properties = value;
				m_Properties.m_Owner = this;
			}
		}

		[NObfuscatorVisible(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(m_Properties);
		}

		/// <summary>
		/// Used internally.
		/// </summary>
		[Browsable(false)]
		public NCommandState VisualState
		{
			get
			{
				return m_State;
			}
		}
		#endregion
		#region Second names and flags of other parts
		/// <summary>
		/// Gets the control the command hosts; an ordinary command hosts none.
		/// </summary>
		[Browsable(false)]
		public virtual Control Control
		{
			get { return null; }
		}
		internal NCommandProperties m_InnerCommand { get { return m_Properties; } }
		internal NCommandProperties m_Info { get { return m_Properties; } }
		internal NCommandProperties m_Props { get { return m_Properties; } }
		internal NCommandCollection m_arrCommands { get { return m_Commands; } }
		internal CommandMeaning m_Meaning { get { return m_CommandType; } }
		internal bool m_bUserDraw { get { return m_bOwnPaint; } }
		internal bool m_bUserMeasureHandler { get { return m_bOwnMetrics; } }
		internal bool m_Enabled { get { return m_bEnabled; } }
		internal bool m_bEffectiveEnabled { get { return m_bEnabled; } }
		internal bool m_Checked { get { return m_bChecked; } }
		internal bool IsEnabledInternal
		{
			get { return m_bEnabled; }
			set { m_bEnabled = value; }
		}
		internal bool IsCheckedInternal
		{
			get { return m_bChecked; }
			set { m_bChecked = value; }
		}
		internal bool m_Designing { get { return DesignMode; } }
		internal bool PointInDropDownSpan(Point pt, bool bArrow)
		{
			return DroppedDown(pt, bArrow);
		}
		internal bool HasDropArrow()
		{
			return ShowArrow();
		}
		internal bool HasDropDownStyle()
		{
			return ShowArrow();
		}
		/// <summary>Set while the mouse went down on the command; cleared when focus leaves it.</summary>
		internal bool l1l1I11I11;
		/// <summary>Whether the command is measured again each time its menu pops up.</summary>
		internal bool m_bMeasureOnPopup;
		#endregion
	}
}
