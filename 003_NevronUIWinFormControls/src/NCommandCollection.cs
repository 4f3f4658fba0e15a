using System;
using System.Collections;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The commands of a command parent (a bar or menu) or the child commands of a command. An
	/// inserted command takes the collection's parent; AfterInsert and AfterRemove are raised
	/// with the command as sender.
	/// </summary>
	public class NCommandCollection : CollectionBase, IDisposable
	{
		#region Constructors
		/// <summary>
		/// Creates the child commands of a command.
		/// </summary>
		public NCommandCollection(NCommand parentCommand)
		{
			m_ParentCommand = parentCommand;
		}
		/// <summary>
		/// Creates the commands of a command parent.
		/// </summary>
		public NCommandCollection(NCommandParent parent)
		{
			m_Parent = parent;
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised after a command is inserted; the sender is the command.
		/// </summary>
		public event EventHandler AfterInsert;
		/// <summary>
		/// Raised after a command is removed; the sender is the command.
		/// </summary>
		public event EventHandler AfterRemove;
		#endregion

		#region Public Methods
		/// <summary>
		/// Adds the command; returns its index.
		/// </summary>
		public int Add(NCommand command)
		{
			return List.Add(command);
		}
		/// <summary>
		/// Inserts the command at the index.
		/// </summary>
		public void Insert(int index, NCommand command)
		{
			List.Insert(index, command);
		}
		/// <summary>
		/// Removes the command.
		/// </summary>
		public void Remove(NCommand command)
		{
			if (List.Contains(command))
				List.Remove(command);
		}
		/// <summary>
		/// Returns whether the command is in the collection.
		/// </summary>
		public bool Contains(NCommand command)
		{
			return List.Contains(command);
		}
		/// <summary>
		/// Returns the index of the command, or -1.
		/// </summary>
		public int IndexOf(NCommand command)
		{
			return List.IndexOf(command);
		}
		/// <summary>
		/// Copies the commands into the array.
		/// </summary>
		public void CopyTo(NCommand[] array, int index)
		{
			List.CopyTo(array, index);
		}
		/// <summary>
		/// Returns the commands of the kinds in the mask; with visibleOnly only those not hidden
		/// through their properties.
		/// </summary>
		public ArrayList GetCommands(CommandMeaning mask, bool visibleOnly)
		{
			ArrayList list = new ArrayList();
			foreach (NCommand command in InnerList)
			{
				if ((command.m_CommandType & mask) == 0)
					continue;
				if (visibleOnly && !command.m_Properties.m_bVisible)
					continue;
				list.Add(command);
			}
			return list;
		}
		/// <summary>
		/// Returns the command that captures the mouse, or null.
		/// </summary>
		public NCommand GetCapture()
		{
			foreach (NCommand command in InnerList)
			{
				if (command.m_State.m_Capture || command.m_State.m_bPushedByMouse)
					return command;
			}
			return null;
		}
		/// <summary>
		/// Returns the commands that did not fit their bar and went into its pendant.
		/// </summary>
		internal ArrayList GetOverflowedCommands()
		{
			ArrayList list = new ArrayList();
			foreach (NCommand command in InnerList)
			{
				if (command.m_State.m_bOverflowed)
					list.Add(command);
			}
			return list;
		}
		/// <summary>
		/// Returns every command to the Default state and off screen, without events; the
		/// commands stay in the collection.
		/// </summary>
		internal void ClearInternal()
		{
			foreach (NCommand command in InnerList)
			{
				command.m_State.m_State = CommandState.Default;
				command.m_State.m_bDisplayed = false;
				command.m_State.m_Capture = false;
				command.m_State.m_bPushedByMouse = false;
			}
		}
		/// <summary>
		/// Disposes every command and empties the collection.
		/// </summary>
		public void DisposeChildren()
		{
			NCommand[] commands = new NCommand[InnerList.Count];
			InnerList.CopyTo(commands);
			for (int i = commands.Length - 1; i >= 0; i--)
				commands[i].Dispose();
			InnerList.Clear();
		}
		/// <summary>
		/// Disposes the commands of the collection.
		/// </summary>
		public void Dispose()
		{
			DisposeChildren();
		}
		#endregion

		#region Indexers
		/// <summary>
		/// Gets the command at the index.
		/// </summary>
		public NCommand this[int index]
		{
			get { return (NCommand)List[index]; }
		}
		/// <summary>
		/// Gets the command in the state, or null.
		/// </summary>
		public NCommand this[CommandState state]
		{
			get
			{
				foreach (NCommand command in InnerList)
				{
					if (command.m_State.m_State == state)
						return command;
				}
				return null;
			}
		}
		/// <summary>
		/// Gets the first command of the kind, or null.
		/// </summary>
		/// <summary>
		/// Gets the displayed command whose bounds hold the point, or null.
		/// </summary>
		public NCommand this[System.Drawing.Point pt]
		{
			get
			{
				foreach (NCommand command in InnerList)
				{
					if (command.m_State.m_bDisplayed && command.m_State.m_Bounds.Contains(pt))
						return command;
				}
				return null;
			}
		}
		public NCommand this[CommandMeaning kind]
		{
			get
			{
				foreach (NCommand command in InnerList)
				{
					if ((command.m_CommandType & kind) != 0)
						return command;
				}
				return null;
			}
		}
		#endregion

		#region Overrides
		protected override void OnValidate(object value)
		{
			if (!(value is NCommand))
				throw new ArgumentException("Only NCommand objects can be added to a NCommandCollection.");
		}
		protected override void OnInsertComplete(int index, object value)
		{
			NCommand command = (NCommand)value;
			command.m_ParentCollection = this;
			command.m_Parent = m_Parent;
			command.Disposed += new EventHandler(OnCommandDisposed);

			if (AfterInsert != null)
				AfterInsert(command, EventArgs.Empty);
		}
		protected override void OnRemoveComplete(int index, object value)
		{
			NCommand command = (NCommand)value;
			command.Disposed -= new EventHandler(OnCommandDisposed);
			if (command.m_ParentCollection == this)
			{
				command.m_ParentCollection = null;
				command.m_Parent = null;
			}

			if (AfterRemove != null)
				AfterRemove(command, EventArgs.Empty);
		}
		protected override void OnClear()
		{
			foreach (NCommand command in InnerList)
			{
				if (command.m_ParentCollection == this)
				{
					command.m_ParentCollection = null;
					command.m_Parent = null;
				}
			}
		}
		protected override void OnClearComplete()
		{
			if (AfterRemove != null)
				AfterRemove(null, EventArgs.Empty);
		}
		/// <summary>
		/// A disposed command leaves the collection.
		/// </summary>
		private void OnCommandDisposed(object sender, EventArgs e)
		{
			if (InnerList.Contains(sender))
				List.Remove(sender);
		}
		#endregion

		#region Fields
		/// <summary>
		/// The bar or menu the commands are on; null for the children of a closed command.
		/// </summary>
		internal NCommandParent m_Parent;
		/// <summary>
		/// The command whose children these are; null for the commands of a parent.
		/// </summary>
		internal NCommand m_ParentCommand;
		#endregion
	}
}
