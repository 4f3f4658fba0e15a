using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	#region CommandEventArgs
	/// <summary>
	/// Data of the events of a command; a handler may cancel the bubbling of the event.
	/// </summary>
	public class CommandEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the command.
		/// </summary>
		public CommandEventArgs(NCommand command)
		{
			m_Command = command;
		}
		/// <summary>
		/// Gets the command.
		/// </summary>
		public NCommand Command
		{
			get { return m_Command; }
		}
		/// <summary>
		/// Gets or sets whether the event goes no further.
		/// </summary>
		public bool Cancel
		{
			get { return m_bCancel; }
			set { m_bCancel = value; }
		}
		internal NCommand m_Command;
		internal bool m_bCancel;
	}
	/// <summary>
	/// Handles the events of a command.
	/// </summary>
	public delegate void CommandEventHandler(object sender, CommandEventArgs e);
	#endregion

	#region CommandContextEventArgs
	/// <summary>
	/// Data of the events of a command context.
	/// </summary>
	public class CommandContextEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the context.
		/// </summary>
		public CommandContextEventArgs(NCommandContext context)
		{
			m_Context = context;
		}
		/// <summary>
		/// Gets the context.
		/// </summary>
		public NCommandContext Context
		{
			get { return m_Context; }
		}
		internal NCommandContext m_Context;
	}
	/// <summary>
	/// Handles the events of a command context.
	/// </summary>
	public delegate void CommandContextEventHandler(object sender, CommandContextEventArgs e);

	/// <summary>
	/// Data of the cancellable events of a command context.
	/// </summary>
	public class CommandContextCancelEventArgs : CommandContextEventArgs
	{
		/// <summary>
		/// Creates the data for the context.
		/// </summary>
		public CommandContextCancelEventArgs(NCommandContext context) : base(context)
		{
		}
		/// <summary>
		/// Gets or sets whether the action is cancelled.
		/// </summary>
		public bool Cancel
		{
			get { return m_bCancel; }
			set { m_bCancel = value; }
		}
		private bool m_bCancel;
	}
	/// <summary>
	/// Handles the cancellable events of a command context.
	/// </summary>
	public delegate void CommandContextCancelEventHandler(object sender, CommandContextCancelEventArgs e);
	#endregion

	#region Property changes
	/// <summary>
	/// Data of the event raised before a property of a command changes; a handler may cancel the
	/// change.
	/// </summary>
	public class CommandPropertyChangingEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the property of the command.
		/// </summary>
		public CommandPropertyChangingEventArgs(string propertyName, object newValue, NCommand command)
		{
			m_sPropertyName = propertyName;
			m_NewValue = newValue;
			m_Command = command;
		}
		/// <summary>Gets the name of the property.</summary>
		public string PropertyName
		{
			get { return m_sPropertyName; }
		}
		/// <summary>Gets the value the property is about to take.</summary>
		public object NewValue
		{
			get { return m_NewValue; }
		}
		/// <summary>Gets the command.</summary>
		public NCommand Command
		{
			get { return m_Command; }
		}
		/// <summary>Gets or sets whether the change is cancelled.</summary>
		public bool Cancel
		{
			get { return m_bCancel; }
			set { m_bCancel = value; }
		}
		private string m_sPropertyName;
		private object m_NewValue;
		private NCommand m_Command;
		private bool m_bCancel;
	}
	/// <summary>
	/// Handles the event raised before a property of a command changes.
	/// </summary>
	public delegate void CommandPropertyChangingEventHandler(object sender, CommandPropertyChangingEventArgs e);

	/// <summary>
	/// Data of the event raised after a property of a command changed.
	/// </summary>
	public class CommandPropertyChangedEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the property of the command.
		/// </summary>
		public CommandPropertyChangedEventArgs(string propertyName, object oldValue, NCommand command)
		{
			m_sPropertyName = propertyName;
			m_OldValue = oldValue;
			m_Command = command;
		}
		/// <summary>Gets the name of the property.</summary>
		public string PropertyName
		{
			get { return m_sPropertyName; }
		}
		/// <summary>Gets the value the property had.</summary>
		public object OldValue
		{
			get { return m_OldValue; }
		}
		/// <summary>Gets the command.</summary>
		public NCommand Command
		{
			get { return m_Command; }
		}
		private string m_sPropertyName;
		private object m_OldValue;
		private NCommand m_Command;
	}
	/// <summary>
	/// Handles the event raised after a property of a command changed.
	/// </summary>
	public delegate void CommandPropertyChangedEventHandler(object sender, CommandPropertyChangedEventArgs e);
	#endregion

	#region Measure and draw
	/// <summary>
	/// Data of the Measure event of a command: the handler sets the size the command takes.
	/// </summary>
	public class MeasureCommandEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the command measured on the graphics.
		/// </summary>
		public MeasureCommandEventArgs(NCommand command, Graphics graphics)
		{
			m_Command = command;
			m_Graphics = graphics;
		}
		/// <summary>Gets the command.</summary>
		public NCommand Command
		{
			get { return m_Command; }
		}
		/// <summary>Gets the graphics to measure on.</summary>
		public Graphics Graphics
		{
			get { return m_Graphics; }
		}
		/// <summary>Gets or sets the size of the command.</summary>
		public Size Size
		{
			get { return m_Size; }
			set { m_Size = value; }
		}
		internal NCommand m_Command;
		internal Graphics m_Graphics;
		/// <summary>The measured size of the command.</summary>
		internal Size m_Size;
		/// <summary>The size a measure handler asked for.</summary>
		internal Size m_EventSize;
		/// <summary>The width of the image part.</summary>
		internal int m_ImageWidth;
		/// <summary>The width of the text part.</summary>
		internal int m_TextWidth;
	}
	/// <summary>
	/// Handles the Measure event of a command.
	/// </summary>
	public delegate void MeasureCommandEventHandler(object sender, MeasureCommandEventArgs e);

	/// <summary>
	/// Data of the Draw event of a command.
	/// </summary>
	public class DrawCommandEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the command drawn on the graphics.
		/// </summary>
		public DrawCommandEventArgs(NCommand command, Graphics graphics)
		{
			m_Command = command;
			m_Graphics = graphics;
		}
		/// <summary>Gets the command.</summary>
		public NCommand Command
		{
			get { return m_Command; }
		}
		/// <summary>Gets the graphics to draw on.</summary>
		public Graphics Graphics
		{
			get { return m_Graphics; }
		}
		private NCommand m_Command;
		private Graphics m_Graphics;
	}
	/// <summary>
	/// Handles the Draw event of a command.
	/// </summary>
	public delegate void DrawCommandEventHandler(object sender, DrawCommandEventArgs e);
	#endregion

	#region QueryCommandUIState
	/// <summary>
	/// Data of the QueryUIState event: the handler changes UIState to enable, check or change the
	/// image of the command.
	/// </summary>
	public class QueryCommandUIStateEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the command and its current state.
		/// </summary>
		public QueryCommandUIStateEventArgs(NCommand command, NCommandUIState state)
		{
			m_Command = command;
			UIState = state;
		}
		/// <summary>Gets the command.</summary>
		public NCommand Command
		{
			get { return m_Command; }
		}
		/// <summary>
		/// The state of the command, changed by the handler.
		/// </summary>
		public NCommandUIState UIState;
		private NCommand m_Command;
	}
	/// <summary>
	/// Handles the QueryUIState event.
	/// </summary>
	public delegate void QueryCommandUIStateEventHandler(object sender, QueryCommandUIStateEventArgs e);
	#endregion
}
