/*
 * Holds the properties shared by a group of commands, the list of commands generated from it and a
 * tree of nested contexts. Each nested context gets its parent link from the insert and remove
 * handlers of its collection. Running a context goes through Execute, which asks CanExecute and
 * then OnExecuted. Each of these looks first for its own handler, then for the parent context's,
 * and then for the manager reached through the parent collection. ExecuteCommand stores the
 * calling command in m_Tag while Execute runs. Changes to the shortcut or image list are pushed to
 * every generated command, and the parents of those commands are then refreshed.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using Nevron.Utility;
using Nevron.UI;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Holds the properties and the execution events shared by a group of commands.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	[DefaultProperty("Properties")]
	public class NCommandContext : Component, INCommandBarsObject, INShortcutProvider, INSerializable, ICloneable
	{
		#region Fields
		internal int			m_nRangeID;			// The id of the range this context belongs to
		internal bool			m_bEditorBrowsable;	// When set to false this context will not appear in the Manager's customize dlg
		internal NCommandProperties	m_Properties;		// Holds all common properties of the context

		[NonSerialized]
		internal NCommandContextCollection
								m_arrContexts;		// Holds sub contexts
		[NonSerialized]
		internal NCommandContextCollection
								m_ParentCollection;	// The collection this context belongs to
		[NonSerialized]
		internal NCommandContext
								m_ParentContext;	// The parent context
		[NonSerialized]
		internal ArrayList		m_arrCommands;		// The commands generated from this context
		/// <summary>
		/// ExecuteCommand sets this and then restores it around Execute, so Executing and Executed
		/// handlers can read the calling command here. When the context runs from a shortcut, this
		/// is null.
		/// </summary>
		[NonSerialized]
		internal object			m_Tag;				// The command that executes this context
		internal string			m_sTooltipText;		// The tooltip to be displayed when hovering a command
		internal ContextType	m_ContextType;		// The type of the context

		/// <summary>
		/// These are keys into the component's Events list. They are static, so all contexts share
		/// the same two keys, and the static constructor creates each of them once.
		/// </summary>
		private static object	m_EventExecuting;
		private static object	m_EventExecuted;
		#endregion

		#region Constructor
		public NCommandContext()
		{
			m_nRangeID = -1;
			m_sTooltipText = null;
			m_bEditorBrowsable = true;
			m_arrCommands = new ArrayList();
			m_arrContexts = new NCommandContextCollection(this);
			// Nested contexts get their ParentContext only through these handlers. Each handler
			// casts sender to a context and writes to it, so the collection must raise them with
			// the inserted or removed context as sender.
			m_arrContexts.AfterInsert += new EventHandler(ArrayAfterInsert);
			m_arrContexts.AfterRemove += new EventHandler(ArrayAfterRemove);
			m_ContextType = ContextType.Simple;
			m_ParentCollection = null;
			m_Properties = new NCommandProperties();
			// This subscription lets Shortcut and ImageList edits on the shared properties reach
			// the commands that were already generated.
			m_Properties.PropertyChanged += new CommandPropertyChangedEventHandler(OnPropertiesPropertyChanged);
		}
		static NCommandContext()
		{
			m_EventExecuting = new object();
			m_EventExecuted = new object();
		}
		/// <summary>
		/// Only the Shortcut and ImageList property names cause any work. Any other name leaves the
		/// commands and their parents untouched. SetImageList is virtual, so a subclass such as the
		/// combo box context also passes the new list to its own control before the commands get
		/// it.
		/// </summary>
		private void OnPropertiesPropertyChanged(object sender, CommandPropertyChangedEventArgs e)
		{
			bool bUpdateCommands = false;
			switch(e.PropertyName)
			{
				case "Shortcut":
				{
					PropagateShortcut();
					bUpdateCommands = true;
					break;
				}
				case "ImageList":
				{
					SetImageList(m_Properties.m_ctxImageList);
					PropagateImageList();
					bUpdateCommands = true;
					break;
				}
			}
		
			if(bUpdateCommands)
				UpdateCommands();
		}
		
		#endregion
		
		#region Overridden
		/// <summary>
		/// Clearing the list drops the context's references to its commands. It does not reset the
		/// m_Context back-reference that each command holds.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				m_arrCommands.Clear();
				m_arrContexts.Dispose();
			}
			base.Dispose (disposing);
		}
		/// <summary>
		/// Returns a string that represents the current object.
		/// </summary>
		/// <returns>
		/// A string that represents the current object.
		/// </returns>
		public override string ToString()
		{
			// Falls back to a fixed name when no text is set. An empty string is still returned as
			// is.
			if(m_Properties.m_sText != null)
				return m_Properties.m_sText;

			return "NCommandContext";
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Builds the copy with the runtime type's parameterless constructor. It returns null when
		/// that constructor throws or the type is not a context. Only the properties, range,
		/// tooltip, browsable flag and tag are copied. The generated commands, nested contexts and
		/// parent links are not copied, so the clone starts detached.
		/// </summary>
		public virtual object Clone()
		{
			Type type = this.GetType();
			NCommandContext cli;
			try
			{
				cli = Activator.CreateInstance(type) as NCommandContext;
				if(cli == null)
					return null;
			}
			catch
			{
				return null;
			} 

			cli.m_Properties.Copy(m_Properties);
			cli.m_nRangeID = m_nRangeID;
			cli.m_sTooltipText = m_sTooltipText;
			cli.m_bEditorBrowsable = m_bEditorBrowsable;
			cli.m_Tag = m_Tag;
			return cli;
		}
		public virtual NSerializationData GetSerializationData()
		{
			NCommandContextData ctxData = new NCommandContextData();
			ctxData.Context = this;
			return ctxData;
		}
		/// <summary>
		/// Always builds a plain NCommandContext. It writes the property fields directly, so no
		/// PropertyChanged propagation runs, and the new context has no commands at that point.
		/// When sc is null, the shortcut keeps its default value.
		/// </summary>
		public static NCommandContext CreateContext(string text, int id, ImageList images, int imageIndex, 
			int rangeID, NShortcut sc, bool beginGroup)
		{
			NCommandContext ctx = new NCommandContext();

			ctx.m_nRangeID = rangeID;
			ctx.m_Properties.m_idCmd = id;
			ctx.m_Properties.m_ctxImageList = images;
			ctx.m_Properties.m_nImageIndex = imageIndex;
			ctx.m_Properties.m_bBeginGroup = beginGroup;
			ctx.m_Properties.m_sText = text;
			if(sc != null)
				ctx.m_Properties.m_Shortcut = sc;

			return ctx;
		}
		/// <summary>
		/// Returns false when an Executing handler cancels. Otherwise the result comes from
		/// OnExecuted, which is also false when no Executed handler exists anywhere up the chain
		/// and no manager is reached.
		/// </summary>
		public virtual bool Execute()
		{
			if(!CanExecute())
				return false;

			return OnExecuted(new CommandContextEventArgs(this));
		}
		public virtual bool CanExecute()
		{
			CommandContextCancelEventArgs e = new CommandContextCancelEventArgs(this);
			return OnExecuting(e);
		}
		/// <summary>
		/// The value goes to every generated command. The refresh then redraws each parent that
		/// hosts them.
		/// </summary>
		public virtual void SetEnabled(bool enable)
		{
			foreach(NCommand comm in m_arrCommands)
				comm.SetEnabled(enable);

			UpdateCommands();
		}
		/// <summary>
		/// Only the first generated command is read, so the commands are expected to agree. With no
		/// commands the context reports enabled (true), while GetChecked reports false.
		/// </summary>
		public virtual bool GetEnabled()
		{
			if(m_arrCommands.Count == 0)
				return true;

			return ((NCommand)m_arrCommands[0]).IsEnabledInternal;
		}
		public virtual void SetChecked(bool check)
		{
			foreach(NCommand comm in m_arrCommands)
				comm.IsCheckedInternal = check;

			UpdateCommands();
		}
		public virtual bool GetChecked()
		{
			if(m_arrCommands.Count == 0)
				return false;

			return ((NCommand)m_arrCommands[0]).IsCheckedInternal;
		}
		/// <summary>
		/// A command that is already in the list is ignored. In design mode the change service is
		/// fetched and used without a null check, so one must be available there. The designer is
		/// notified before and after the command is attached.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public void AddCommand(NCommand comm)
		{
			if(m_arrCommands.Contains(comm))
				return;

			IComponentChangeService cs = null;
			if(this.DesignMode)
			{
				cs = this.GetService(typeof(IComponentChangeService)) as IComponentChangeService;
				cs.OnComponentChanging(comm, null);
			}

			m_arrCommands.Add(comm);
			comm.m_Context = this;

			if(this.DesignMode)
				cs.OnComponentChanged(comm, null, null, null);
		}
		/// <summary>
		/// A command that is not in the list is ignored. Removing one clears its back-reference to
		/// this context.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public void RemoveCommand(NCommand comm)
		{
			if(m_arrCommands.IndexOf(comm) == -1)
				return;

			m_arrCommands.Remove(comm);
			comm.m_Context = null;
		}
		/// <summary>
		/// Returns a snapshot array, so changes to the array do not affect the context's list.
		/// </summary>
		public NCommand[] GetCommands()
		{
			NCommand[] arrCommands = new NCommand[m_arrCommands.Count];
			m_arrCommands.CopyTo(arrCommands);
			return arrCommands;
		}
		/// <summary>
		/// Walks depth-first, adding each child and then all of its descendants. For example,
		/// children A (which holds A1) and B give A, A1, B.
		/// </summary>
		public NCommandContext[] GetNestedContexts()
		{
			ArrayList list = new ArrayList();
			NCommandContext context;
			int iCount, i;
			for(i = 0, iCount = m_arrContexts.Count; i < iCount; i++)
			{
				context = m_arrContexts[i];
				list.Add(context);
				// call recursively to obtain all the nested contexts
				if(context.m_arrContexts.Count != 0)
					list.AddRange(GetNestedContexts(context));
			}

			NCommandContext[] arrContexts = new NCommandContext[list.Count];
			list.CopyTo(arrContexts);
			return arrContexts;
		}
		/// <summary>
		/// Descends only into children of the given type. Under non-matching children A (holding
		/// matching A1) and B, A1 is not returned.
		/// </summary>
		public NCommandContext[] GetNestedContexts(ContextType type)
		{
			ArrayList list = new ArrayList();
			NCommandContext context;
			int iCount, i;
			for(i = 0, iCount = m_arrContexts.Count; i < iCount; i++)
			{
				context = m_arrContexts[i];
				if(context.ContextType == type)
				{
					list.Add(context);
					// call recursively to obtain all the nested contexts
					if(context.m_arrContexts.Count != 0)
						list.AddRange(GetNestedContexts(context, type));
				}
			}

			NCommandContext[] arrContexts = new NCommandContext[list.Count];
			list.CopyTo(arrContexts);
			return arrContexts;
		}
		/// <summary>
		/// Collects each distinct parent once, so a parent hosting several commands of this context
		/// is refreshed only one time.
		/// </summary>
		public void UpdateCommands()
		{
			ArrayList	arrParents = new ArrayList();
			NCommand	comm;
			int i,iCount;
			for(i = 0, iCount = m_arrCommands.Count; i < iCount; i++)
			{
				comm = (NCommand)m_arrCommands[i];
				if(comm.m_Parent != null)
					if(!arrParents.Contains(comm.m_Parent))
						arrParents.Add(comm.m_Parent);
			}
			for(i = 0, iCount = arrParents.Count; i < iCount; i++)
			{
				NCommandParent parent = (NCommandParent)arrParents[i];
				parent.UpdateCommands(true, true);
			}
		}
		#endregion
	
		#region Events
		/// <summary>
		/// Fired when a command is about to be executed. Set the Cancel property of the EventArgs to true to prevent the command from being executed.
		/// </summary>
		[Description("Fired when a command is about to be executed. Set the Cancel property of the EventArgs to true to prevent the command from being executed.")]
		[Category("Nevron.CommandContext")]
		public event CommandContextCancelEventHandler Executing
		{
			add
			{
				Events.AddHandler(m_EventExecuting, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventExecuting, value);
			}
		}
		/// <summary>
		/// Fired when a command has been executed.
		/// </summary>
		[Description("Fired when a command has been executed.")]
		[Category("Nevron.CommandContext")]
		public event CommandContextEventHandler Executed
		{
			add
			{
				Events.AddHandler(m_EventExecuted, value);
			}
			remove
			{
				Events.RemoveHandler(m_EventExecuted, value);
			}
		}
		#endregion

		#region Object - Object
		/// <summary>
		/// Makes the component's protected GetService available to other classes in the assembly.
		/// </summary>
		internal object GetServiceInternal(Type type)
		{
			return this.GetService(type);
		}
		private ArrayList GetNestedContexts(NCommandContext parent)
		{
			ArrayList list = new ArrayList();
			if(parent.m_arrContexts.Count == 0)
				return list;
			NCommandContext context;
			int iCount, i;
			for(i = 0, iCount = parent.m_arrContexts.Count; i < iCount; i++)
			{
				context = parent.m_arrContexts[i];
				list.Add(context);
				// call recursively to obtain all the nested contexts
				if(context.m_arrContexts.Count != 0)
					list.AddRange(GetNestedContexts(context));
			}
			return list;
		}
		private ArrayList GetNestedContexts(NCommandContext parent, ContextType type)
		{
			ArrayList list = new ArrayList();
			NCommandContext context;
			int iCount, i;
			for(i = 0, iCount = parent.m_arrContexts.Count; i < iCount; i++)
			{
				context = parent.m_arrContexts[i];
				if(context.ContextType == type)
				{
					list.Add(context);
					// call recursively to obtain all the nested contexts
					if(context.m_arrContexts.Count != 0)
						list.AddRange(GetNestedContexts(context, type));
				}
			}
			return list;
		}
		internal bool IsDesignMode
		{
			get
			{
				return DesignMode;
			}
		}
		/// <summary>
		/// Gives every generated command the same shortcut object that the context holds.
		/// </summary>
		internal void PropagateShortcut()
		{
			foreach(NCommand comm in m_arrCommands)
			{
				comm.m_Properties.m_Shortcut = m_Properties.m_Shortcut;
			}
		}
		/// <summary>
		/// Commands flagged as having their own image keep their image list. Every other command
		/// receives the context's list.
		/// </summary>
		internal void PropagateImageList()
		{
			foreach(NCommand comm in m_arrCommands)
			{
				if(!comm.m_Properties.m_bIndividualImage)
					comm.SetImageList(m_Properties.m_ctxImageList);
			}
		}
		private void ArrayAfterInsert(object sender, EventArgs e)
		{
			NCommandContext context = sender as NCommandContext;
			context.m_ParentContext = this;
		}
		private void ArrayAfterRemove(object sender, EventArgs e)
		{
			NCommandContext context = sender as NCommandContext;
			context.m_ParentContext = null;
		}
		#endregion

		#region Protected and Internal
		/// <summary>
		/// The previous tag is restored after Execute, so a nested execution started from a handler
		/// does not leave its command behind in m_Tag.
		/// </summary>
		protected internal virtual bool ExecuteCommand(NCommand comm)
		{
			object tag = m_Tag;
			m_Tag = comm;

			bool bRet = Execute();

			m_Tag = tag;

			return bRet;
		}
		/// <summary>
		/// Runs the context with no calling command, so m_Tag is null while the handlers run.
		/// </summary>
		protected internal virtual void OnShortcut()
		{
			ExecuteCommand(null);
		}
		protected internal virtual void SetImageList(ImageList value)
		{
			m_Properties.m_ctxImageList = value;
		}
		/// <summary>
		/// A handler on this context decides alone, and nothing further up the chain is asked.
		/// Without a handler, the parent context is asked, and then the manager. With no parent
		/// collection or no manager, execution is allowed.
		/// </summary>
		protected internal virtual bool OnExecuting(CommandContextCancelEventArgs e)
		{
			CommandContextCancelEventHandler handler = Events[m_EventExecuting] as CommandContextCancelEventHandler;
			if(handler != null)
			{
				handler(this, e);
				return !e.Cancel;
			}
			if(m_ParentContext != null)
			{
				return m_ParentContext.OnExecuting(e);
			}
			if(m_ParentCollection == null)
				return true;
			if(m_ParentCollection.m_Manager == null)
				return true;
			return m_ParentCollection.m_Manager.m_Manager.OnCommandContextExecuting(e);
		}
		/// <summary>
		/// Reports true once any Executed handler runs. It bubbles up the same way as OnExecuting,
		/// but ends with false when no collection or manager is reached.
		/// </summary>
		protected internal virtual bool OnExecuted(CommandContextEventArgs e)
		{
			CommandContextEventHandler handler = Events[m_EventExecuted] as CommandContextEventHandler;
			if(handler != null)
			{
				handler(this, e);
				return true;
			}
			if(m_ParentContext != null)
			{
				return m_ParentContext.OnExecuted(e);
			}
			if(m_ParentCollection == null)
				return false;
			if(m_ParentCollection.m_Manager == null)
				return false;
			return m_ParentCollection.m_Manager.m_Manager.OnCommandContextExecuted(e);
		}
		#endregion
		
		#region Properties
		[Browsable(false)]
		public NCommandBarsManager Manager
		{
			// Nested contexts do not hold a manager link themselves. Only the top context's parent
			// collection leads to it.
			get
			{	
				NCommandContext cont = TopContext;
				if(cont.m_ParentCollection == null)
					return null;

				if(cont.m_ParentCollection.m_Manager == null)
					return null;

				return cont.m_ParentCollection.m_Manager.m_Manager;
			}
		}
		/// <summary>
		/// The designer does not serialize this. The shortcut is stored as part of Properties.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NShortcut Shortcut
		{
			get
			{	
				return m_Properties.m_Shortcut;
			}
			set
			{
				m_Properties.m_Shortcut = value;
			}
		}
		[Browsable(false)]
		public string Description
		{
			get
			{
				return "Context: " + m_Properties.m_sText;
			}
		}
		#endregion
		
		#region Context Properties
		/// <summary>
		/// Gets or sets the id of the range this context belongs to.
		/// </summary>
		[DefaultValue(-1)]
		[Category("Nevron.CommandContext")]
		[Description("Gets or sets the id of the range this context belongs to.")]
		public int RangeID
		{
			get
			{
				return m_nRangeID;
			}
			set
			{
				// Setting the current value again skips refreshing the command parents.
				if(value == m_nRangeID)
					return;
				
				m_nRangeID = value;
				UpdateCommands();
			}
		}
		/// <summary>
		/// Gets or sets the text that will be displayed when the mouse hovers a command sharing this context. 
		/// </summary>
		[DefaultValue(null)]
		[Category("Nevron.CommandContext")]
		[Description("Gets or sets the text that will be displayed when the mouse hovers a command sharing this context.")]
		public string TooltipText
		{
			get
			{
				return m_sTooltipText;
			}
			set
			{
				m_sTooltipText = value;
			}
		}
		[Browsable(false)]
		public ContextType ContextType
		{
			get
			{
				return m_ContextType;
			}
		}
		/// <summary>
		/// Gets nested contexts for this context.
		/// </summary>
		[Category("Nevron.CommandContext")]
		[Description("Gets nested contexts for this context.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NCommandContextCollection Contexts
		{
			get
			{
				return m_arrContexts;
			}
		}
		/// <exclude/>
		[NObfuscatorVisibleAttribute(false)]
		private bool ShouldSerializeContexts()
		{
			// The designer writes Contexts only when there is at least one nested context.
			return (m_arrContexts.Count > 0);
		}

		[Browsable(false)]
		public NCommandContext ParentContext
		{
			get
			{
				return m_ParentContext;
			}
		}
		[Browsable(false)]
		public NCommandContext TopContext
		{
			get
			{
				if(m_ParentContext == null)
					return this;

				// Climbs the parent links until it reaches a context with no parent. For C nested
				// in B nested in A, starting at C gives A.
				NCommandContext ctx = m_ParentContext, 
					parent = this;
				while(true)
				{
					ctx = parent.m_ParentContext;
					if(ctx == null)
						return parent;
					if(ctx.m_ParentContext == null)
						return ctx;
					parent = ctx;
				}
			}
		}
		[Browsable(false)]
		public bool IsTopLevel
		{
			get
			{
				return (m_ParentContext == null);
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether the context will appear in the "Customize" dialog of the NCommandBarsManager.
		/// </summary>
		[DefaultValue(true)]
		[Category("Nevron.CommandContext")]
		[Description("Gets or sets a value indicating whether the context will appear in the \"Customize\" dialog of the NCommandBarsManager.")]
		public bool EditorBrowsable
		{
			get
			{
				return m_bEditorBrowsable;
			}
			set
			{
				m_bEditorBrowsable = value;
			}
		}
		/// <summary>
		/// Gets or sets the command properties for this context.
		/// </summary>
		[Category("Nevron.CommandContext")]
		[Description("Gets or sets the command properties for this context.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NCommandProperties Properties
		{
			get
			{
				return m_Properties;
			}
			set
			{
				m_Properties = value;
			}
		}
		/// <exclude/>
		[NObfuscatorVisibleAttribute(false)]
		private bool ShouldSerializeProperties()
		{
			return NUISystem.ShouldSerializeObject(m_Properties);
		}
		#endregion

		#region Second names
		/// <summary>
		/// These are internal aliases that return the same fields under other names.
		/// </summary>
		internal NCommandProperties m_Info { get { return m_Properties; } }
		internal ArrayList m_Commands { get { return m_arrCommands; } }
		internal int m_RangeID { get { return m_nRangeID; } }
		internal bool m_bVisibleInEditor { get { return m_bEditorBrowsable; } }
		internal ContextType m_Type { get { return m_ContextType; } }
		internal string m_sTooltip { get { return m_sTooltipText; } }
		internal bool m_bDesignMode { get { return IsDesignMode; } }
		#endregion
	}
}
