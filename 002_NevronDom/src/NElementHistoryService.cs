using System;
using System.ComponentModel;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.Dom
{
	#region NElementHistoryService
	/// <summary>
	/// A NElementHistoryService object implements a history service according to the Command design pattern.
	/// Each action that constitutes the history is a command that encapsulates the inverse action by which
	/// it can be undone.All records of command instances are kept in two stacks, one for the undo history
	/// and one for the redo history. Whenever a command is created successfully it is pushed to the top of
	/// the undo history stack while the redo history stack is flushed. Each of the undo-able commands
	/// encapsulate changes to elements using reflection to achieve the most flexible history. Each command
	/// also keep a copy of the object that it acts upon, so that it can recover the state changes of that
	/// object. This class allows users to record command instances and canons the records stored in its
	/// undo and redo stacks.
	///</summary>
	public abstract class NElementHistoryService : NService
	{
		#region Construction
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NElementHistoryService() :
			base(NFR.ServiceElementHistory, true)
		{
			Initialize();
		}

		/// <summary>
		/// This constructor allows full control over the start state of the service.
		/// </summary>
		/// <param name="name">Service name.</param>
		/// <param name="started">Defines the start state of the service.</param>
		public NElementHistoryService(string name, bool started) :
			base(name, started)
		{
			Initialize();
		}
		#endregion

		#region Events
		/// <summary>
		/// OperationRecordingRequested Event.
		/// </summary>
		public event EventHandler OperationRecordingRequested;

		/// <summary>
		/// OperationRecorded Event.
		/// </summary>
		public event EventHandler OperationRecorded;

		/// <summary>
		/// UndoExecuted Event.
		/// </summary>
		public event EventHandler UndoExecuted;

		/// <summary>
		/// RedoExecuted Event.
		/// </summary>
		public event EventHandler RedoExecuted;

		/// <summary>
		/// TransactionStarted Event.
		/// </summary>
		public event EventHandler TransactionStarted;

		/// <summary>
		/// TransactionRolledback Event.
		/// </summary>
		public event EventHandler TransactionRolledback;

		/// <summary>
		/// TransactionCommited Event.
		/// </summary>
		public event EventHandler TransactionCommited;
		#endregion

		#region Methods

		#region Public
		/// <summary>
		/// Dumps the undo and the redo stack to the respective list boxes.
		/// </summary>
		/// <param name="undoList">Undo list box.</param>
		/// <param name="redoList">Redo List box.</param>
		public virtual void DumpToListBoxes( ListBox undoList, ListBox redoList )
		{
			if ( undoList == null )
				throw new ArgumentNullException( "undoList" );
			if ( redoList == null )
				throw new ArgumentNullException( "redoList" );

			undoList.Items.Clear();

			foreach( NOperation oper in m_UndoStack )
			{
				undoList.Items.Add( oper.Description );
			}

			redoList.Items.Clear();

			foreach( NOperation oper in m_RedoStack )
			{
				redoList.Items.Add( oper.Description );
			}
		}

		/// <summary>
		/// Dumps the undo and the redo stack to the respective tree views.
		/// </summary>
		/// <param name="undoTree">Undo tree.</param>
		/// <param name="redoTree">Redo tree.</param>
		public virtual void DumpToTrees( TreeView undoTree, TreeView redoTree )
		{
			if ( undoTree == null )
				throw new ArgumentNullException( "undoTree" );
			if ( redoTree == null )
				throw new ArgumentNullException( "redoTree" );

			undoTree.Nodes.Clear();

			TreeNode un = new TreeNode( "UndoCommands" );
			undoTree.Nodes.Add( un );

			foreach( NOperation oper in m_UndoStack )
			{
				oper.ToTreeNode( un );
			}

			redoTree.Nodes.Clear();

			TreeNode rn = new TreeNode( "RedoCommands" );
			redoTree.Nodes.Add( rn );

			foreach( NOperation oper in m_RedoStack )
			{
				oper.ToTreeNode( rn );
			}

		}

		/// <summary>
		/// This method determines whether the record service can redo the last ununduned command.
		/// </summary>
		/// <returns>True if the record service can redo the last ununduned command, false if not.</returns>
		public virtual bool CanRedo()
		{
			if( Status != NServiceStatus.Started )
				return false;
			if( IsUndoingOrRedoing )
				return false;

			// Redo is refused while any transaction is open, so a redo can never interleave with
			// operations being collected into an uncommitted transaction.
			return m_RedoStack.Count != 0 && m_TransactionStack.Count == 0;
		}

		/// <summary>
		/// This method determines whether the record service can undo the last unuduned command.
		/// </summary>
		/// <returns>True if the history service can undo the last unuduned command, false if not.</returns>
		public virtual bool CanUndo()
		{
			if( Status != NServiceStatus.Started )
				return false;
			if( IsUndoingOrRedoing )
				return false;

			// Undo is refused while a transaction is open because the operations recorded so far
			// sit in the transaction, not on the undo stack, and popping the stack would undo an
			// older entry instead.
			return m_UndoStack.Count != 0 && m_TransactionStack.Count == 0;
		}

		/// <summary>
		/// This method determines whether a new operation can be recorded.
		/// </summary>
		public virtual bool CanRecord()
		{
			if( Status != NServiceStatus.Started )
				return false;

			// Recording is blocked during undo and redo so that the property and state changes
			// made by replaying an operation are not captured again as new history entries.
			return !IsUndoingOrRedoing;
		}

		/// <summary>
		/// This method will undo the last command in the undo stack. The command is then transferred to the
		/// redo stack.
		/// </summary>
		public virtual bool Undo()
		{
			if ( !CanUndo() )
				return false;

			try
			{
				// This flag makes CanRecord return false for the duration of the undo, which
				// suppresses recording of the changes the operation itself makes.
				m_bIsUndoing = true;

				// Pop it from the undo stack
				NOperation oper = m_UndoStack.Pop();

				// Undo it
				oper.Undo( this );

				// Push it to the redo stack
				m_RedoStack.Push( oper );

				// End Undoing
				m_bIsUndoing = false;
			}
			catch( Exception )
			{
				// Restart the history service
				Restart();

				// Signal failure
				return false;
			}

			// Fire an event
			OnUndoExecuted();

			// Signal success
			return true;
		}

		/// <summary>
		/// This method will redo the last command in the redo stack. The command is then transferred back to the
		/// undo stack.
		/// </summary>
		public virtual bool Redo()
		{
			if ( !CanRedo() )
				return false;

			try
			{
				// Setting this flag blocks recording while the operation is replayed, for the same
				// reason as in Undo.
				m_bIsRedoing = true;

				// Get the top command in the redo stack
				NOperation oper = m_RedoStack.Pop();

				// Redo it
				oper.Redo( this );

				// Push it to the undo stack
				m_UndoStack.Push( oper );

				// Enforce depth
				m_UndoStack.EnforceDepth( m_nDepth );

				// End redoing
				m_bIsRedoing = false;
			}
			catch( Exception )
			{
				// Restart the history service
				Restart();

				// Signal failure
				return false;
			}

			// Fire an event
			OnRedoExecuted();

			// Signal success
			return true;
		}
		#endregion

        #region Recording
		/// <summary>
		/// Records an NElementPropertyChangeOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="element">Element.</param>
		/// <param name="propertyName">Property name.</param>
		public virtual void RecordElementPropertyChange( string desc, INElement element, string propertyName )
		{
            // The event is raised before the CanRecord check, so listeners see every request,
            // including those made during undo or redo that are then dropped.
            OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NElementPropertyChangeOperation newOper = new NElementPropertyChangeOperation( desc, element, propertyName );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NElementStateChangeOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="element">Element.</param>
		/// <param name="hint">Hint.</param>
		public virtual void RecordElementStateChange( string desc, INElement element, string hint )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NElementStateChangeOperation newOper = new NElementStateChangeOperation( desc,
				element, hint );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NElementStateChangeOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="element">Element.</param>
		/// <param name="fieldNames">Field names.</param>
		/// <param name="hint">Hint.</param>
		public virtual void RecordElementStateChange( string desc, INElement element, string[] fieldNames, string hint )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NElementStateChangeOperation newOper = new NElementStateChangeOperation( desc,
				element, fieldNames, hint );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NAttributePropertyChangeOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="element">Element.</param>
		/// <param name="attributeName">Attribute name.</param>
		/// <param name="propertyName">Property name.</param>
		public virtual void RecordAttributePropertyChange( string desc, INElement element, string attributeName, string propertyName )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NAttributePropertyChangeOperation newOper = new NAttributePropertyChangeOperation( desc,
				element, attributeName, propertyName );
			RecordOperation( newOper );
		}


		/// <summary>
		/// Records an NAttributeStateChangeOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="element">Element.</param>
		/// <param name="attributeName">Attribute name.</param>
		/// <param name="hint">Hint.</param>
		public virtual void RecordAttributeStateChange( string desc, INElement element, string attributeName, string hint )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NAttributeStateChangeOperation newOper = new NAttributeStateChangeOperation( desc,
				element, attributeName, hint );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NAttributeStateChangeOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="element">Element.</param>
		/// <param name="attributeName">Attribute name.</param>
		/// <param name="fieldNames">Field names.</param>
		/// <param name="hint">Hint.</param>
		public virtual void RecordAttributeStateChange( string desc, INElement element, string attributeName, string[] fieldNames, string hint )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NAttributeStateChangeOperation newOper = new NAttributeStateChangeOperation( desc,
				element, attributeName, fieldNames, hint );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NInsertElementOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="composite">Composite.</param>
		/// <param name="element">Element.</param>
		/// <param name="index">index.</param>
		public virtual void RecordInsertElement( string desc, INElementComposite composite, INElement element, int index)
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NInsertElementOperation newOper = new NInsertElementOperation( desc, composite, element, index );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NRemoveElementOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="composite">Composite.</param>
		/// <param name="element">Element.</param>
		public virtual void RecordRemoveElement( string desc, INElementComposite composite, INElement element )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NRemoveElementOperation newOper = new NRemoveElementOperation( desc, composite, element );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an NSetElementIndexOperation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="desc">Command description.</param>
		/// <param name="container">Container.</param>
		/// <param name="element">Element.</param>
		/// <param name="index">New index.</param>
		public virtual void RecordSetElementIndex( string desc,INElementContainer container,INElement element,int index )
		{
			OnOperationRecordingRequested();

			if ( !CanRecord() )
				return;

			NSetElementIndexOperation newOper = new NSetElementIndexOperation( desc, container, element, index );
			RecordOperation( newOper );
		}

		/// <summary>
		/// Records an operation. The method does nothing if the history service is not in the
		/// recording state.
		/// </summary>
		/// <param name="operation">Operation to record.</param>
		public virtual void RecordOperation( NOperation operation )
		{
			// The null check runs before CanRecord, so a null operation throws even when recording
			// is disabled.
			if ( operation == null )
				throw new ArgumentNullException( "operation" );

			// Return if recording is disabled
			if ( !CanRecord() )
				return;

			// transaction has been explicitly begun ?
			if ( m_TransactionStack.Count != 0 )
			{
				// Only the innermost open transaction receives the operation. An outer transaction
				// gets it later, when the inner one commits and is itself recorded through this
				// method.
				NTransaction transaction = m_TransactionStack.Peek() as NTransaction;
				transaction.Operations.Add( operation );
			}
			else
			{
				// Add the operation to the undo stack and
				m_UndoStack.Push( operation );

				// Enforce depth
				m_UndoStack.EnforceDepth( m_nDepth );

				// Clear the redo stack
				m_RedoStack.Clear();
			}
			// The event is raised both for operations added to a transaction and for those pushed
			// onto the undo stack.
			OnOperationRecorded();
		}
		#endregion

        #region Transactions
		/// <summary>
		/// Transactions can be used to merge multiple commands into one command and are thus useful when there
		/// is a need to do so. Transactions are implemented as explicit transaction scopes and can even be nested.
		/// </summary>
		/// <param name="desc">Transaction description.</param>
		public virtual void StartTransaction( string desc )
		{
			// While undoing or redoing, no transaction is pushed. A Commit or Rollback made in the
			// same state also returns early, so the pairs stay balanced.
			if ( !CanRecord() )
				return;

			NTransaction newOper = new NTransaction( desc );
			m_TransactionStack.Push( newOper );
			OnStartTransaction();
		}

		/// <summary>
		/// Commits the transaction that is currently executed on the top of the transaction stack. The method does
		/// nothing if the history is not in the recording state.
		/// </summary>
		public virtual bool Commit()
		{
			if ( !CanRecord() )
				return false;

			if ( m_TransactionStack.Count == 0 )
				throw new InvalidOperationException( "StartTransaction - Commit/Rollback pairs must match" );

			// The transaction is popped before RecordOperation is called. The call then sees the
			// next outer transaction, or an empty transaction stack, and routes the commit
			// accordingly.
			NTransaction transaction = (NTransaction)m_TransactionStack.Pop();

			// An empty transaction is discarded instead of being recorded, so a start and commit
			// with no changes leaves no history entry and does not clear the redo stack.
			if ( transaction.Operations.Count != 0 )
				RecordOperation( transaction );

			OnCommit();
			return true;
		}

		/// <summary>
		/// Rolls back the transaction that is currently executed on the top of the transaction stack. The method does
		/// nothing if the history is not in the recording state.
		/// </summary>
		public virtual void Rollback()
		{
			if ( !CanRecord() )
				return;

			if ( m_TransactionStack.Count == 0 )
				throw new InvalidOperationException( "A transaction must have been started in order to roll it back" );

			//Get the top transaction in the transaction stack
			NTransaction transaction = (NTransaction)m_TransactionStack.Pop();

			try
			{
				// Rolling back reverts the changes already made within the transaction. Setting
				// the undoing flag stops those reverting changes from being recorded into an
				// enclosing transaction.
				m_bIsUndoing = true;

				// Undo the transaction
				transaction.Undo( this );

				m_bIsUndoing = false;
			}
			catch( Exception )
			{
				// Restart the history service
				Restart();
			}

			// The Rollback event is raised whether the undo succeeded or failed and triggered
			// Restart.
			OnRollback();
		}
		#endregion

		#region Abstract
		/// <summary>
		/// Finds an element by it's unique id
		/// </summary>
		/// <param name="uid">Unique id of the element</param>
		/// <returns>The element with the specified uid</returns>
		/// <remarks>Must be overriden in derived classes to provide proper search mechanism. The element might be
		/// nested deep in some tree container structure.</remarks>
		public abstract INElement GetElementFromUniqueId( Guid uid );
		#endregion

		#region Events
		/// <summary>
		/// Raises the OperationRecordingRequested event.
		/// </summary>
		protected virtual void OnOperationRecordingRequested()
		{
			if ( OperationRecordingRequested != null )
				OperationRecordingRequested( this,null );
		}

		/// <summary>
		/// Raises the OperationRecorded event.
		/// </summary>
		protected virtual void OnOperationRecorded()
		{
			if ( OperationRecorded != null )
				OperationRecorded( this,null );
		}

		/// <summary>
		/// Raises the UndoExecuted event.
		/// </summary>
		protected virtual void OnUndoExecuted()
		{
			if ( UndoExecuted != null )
				UndoExecuted( this,null );
		}

		/// <summary>
		/// Raises the RedoExecuted event.
		/// </summary>
		protected virtual void OnRedoExecuted()
		{
			if ( RedoExecuted != null )
				RedoExecuted( this,null );
		}

		/// <summary>
		/// Raises the TransactionStarted event.
		/// </summary>
		protected virtual void OnStartTransaction()
		{
			if ( TransactionStarted != null )
				TransactionStarted( this,null );
		}

		/// <summary>
		/// Raises the TransactionCommited event.
		/// </summary>
		protected virtual void OnCommit()
		{
			if ( TransactionCommited != null )
				TransactionCommited( this,null );
		}

		/// <summary>
		/// Raises the TransactionRolledback event.
		/// </summary>
		protected virtual void OnRollback()
		{
			if ( TransactionRolledback != null )
				TransactionRolledback( this,null );
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Stopping discards all history and clears the in-progress flags, so the service never
		/// restarts with stale operations.
		/// </summary>
		protected override void OnStop()
		{
			m_TransactionStack.Clear();
			m_UndoStack.Clear();
			m_RedoStack.Clear();
			m_bIsRedoing = false;
			m_bIsUndoing = false;

			base.OnStop();
		}
		#endregion
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the maximum number of undo levels.
		/// </summary>
		[Browsable( false )]
		public int MaxUndoLevels
		{
			get
			{
				return m_nDepth;
			}
			set
			{
				// Zero and negative depths are rejected, so the undo stack can always hold at
				// least one operation.
				if ( value <= 0 )
					throw new ArgumentOutOfRangeException( "value must be larger than 0" );

				m_nDepth = value;
				// When the limit is lowered, the existing undo stack is trimmed immediately, not
				// on the next push.
				m_UndoStack.EnforceDepth( m_nDepth );
			}
		}

		/// <summary>
		/// Provides access to the internal undo operations stack.
		/// </summary>
		[Browsable( false )]
		public NOperationStack UndoStack
		{
			get
			{
				return m_UndoStack;
			}
		}

		/// <summary>
		/// Provides access to the internal redo operations stack.
		/// </summary>
		[Browsable( false )]
		public NOperationStack RedoStack
		{
			get
			{
				return m_RedoStack;
			}
		}

		/// <summary>
		/// Provides access to the internal transaction stack.
		/// </summary>
		[Browsable( false )]
		public NOperationStack TransactionStack
		{
			get
			{
				return m_TransactionStack;
			}
		}

		/// <summary>
		/// Indicates whether the history service is currently undoing.
		/// </summary>
		[Browsable( false )]
		public bool IsUndoing
		{
			get
			{
				return m_bIsUndoing;
			}
		}

		/// <summary>
		/// Indicates whether the history service is currently redoing.
		/// </summary>
		[Browsable( false )]
		public bool IsRedoing
		{
			get
			{
				return m_bIsRedoing;
			}
		}

		/// <summary>
		/// Indicates whether the history service is undoing or redoing.
		/// </summary>
		[Browsable( false )]
		public bool IsUndoingOrRedoing
		{
			get
			{
				return m_bIsUndoing || m_bIsRedoing;
			}
		}
		#endregion

		#region Utilities
		/// <summary>
		/// Initializes the NElementHistoryService object.
		/// </summary>
		private void Initialize()
		{
			// Initial variable values
			m_nDepth = 100;
			// Three independent stacks: transactions still being built, undoable operations, and
			// redoable operations.
			m_TransactionStack = new NOperationStack();
			m_UndoStack = new NOperationStack();
			m_RedoStack = new NOperationStack();
			m_bIsUndoing = false;
			m_bIsRedoing = false;
		}
		#endregion

		#region Fields
		/// <summary>
		/// A stack, which stores the initiated transaction in order to commit them with exactly one single record.
		/// </summary>
		internal NOperationStack m_TransactionStack;
		/// <summary>
		/// A stack, which stores the undo-able operations, recorded so far.
		/// </summary>
		internal NOperationStack m_UndoStack;
		/// <summary>
		/// A stack, which stores the redo-able operations, recorded so far.
		/// </summary>
		internal NOperationStack m_RedoStack;
		/// <summary>
		/// The undo depth, i.e. how many times the service can be undone
		/// </summary>
		internal int m_nDepth;
		/// <summary>
		/// Indicates if the history service is currently undoing.
		/// </summary>
		[NonSerialized]
		internal bool m_bIsUndoing;
		/// <summary>
		/// Indicates if the history service is currently redoing.
		/// </summary>
		[NonSerialized]
		internal bool m_bIsRedoing;
		#endregion
	}
	#endregion

	#region NElementPropertyChangeOperation
	/// <summary>
	/// A NElementPropertyChangeOperation defines an protperty change operation for an element.
	/// </summary>
	public class NElementPropertyChangeOperation : NOperation
	{
		#region Construction
		/// <summary>
		/// Initializes an NElementPropertyChangeOperation object. NElementPropertyChangeOperation objects model
		/// an operation that needs to replace the value of a given property on a given element.
		/// </summary>
		/// <param name="description">Operation description.</param>
		/// <param name="element">Element.</param>
		/// <param name="propertyName">Property name.</param>
		public NElementPropertyChangeOperation( string description, INElement element, string propertyName )
			: base( description )
		{
			// set the unique id of the element
			m_ElementUniqueId = element.UniqueId;

			// set the name of the property
			m_sPropertyName = propertyName;

			// create a copy of the property value
			m_PropertyValueCopy = NReflector.GetPropertyValueCopy(element, propertyName);
		}
		#endregion

		#region Methods
		/// <summary>
		/// Executes the operation on the element that has to be acted upon and updates the property value copy,
		/// that can be used subsequently to Undo and or Redo this command.
		/// </summary>
		/// <param name="service">History service.</param>
		public override void Execute(NElementHistoryService service)
		{
			// Execute must be passed the service because the element is resolved by unique id and
			// not held by reference, so the operation stays valid after the element object has
			// been replaced.
			if (service == null)
				throw new ArgumentNullException("service");

			// lookup the element by its unique ID
			INElement element = service.GetElementFromUniqueId(m_ElementUniqueId);
			if (element == null)
				throw new InvalidOperationException("Failed to resolve element");

			// set the property
			m_PropertyValueCopy = NReflector.ReplacePropertyValue(element, m_sPropertyName, m_PropertyValueCopy);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the unique id of the element that this operation operates on.
		/// </summary>
		public Guid ElementUniqueId
		{
			get
			{
				return m_ElementUniqueId;
			}
		}

		/// <summary>
		/// Gets the property name.
		/// </summary>
		public string PropertyName
		{
			get
			{
				return m_sPropertyName;
			}
		}

		/// <summary>
		/// Gets the property value copy.
		/// </summary>
		public object PropertyValueCopy
		{
			get
			{
				return m_PropertyValueCopy;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// Unique id of element.
		/// </summary>
		internal Guid m_ElementUniqueId;
		/// <summary>
		/// The property name.
		/// </summary>
		internal string m_sPropertyName;
		/// <summary>
		/// The property value copy.
		/// </summary>
		internal object m_PropertyValueCopy;
		#endregion
	}
	#endregion

	#region NElementStateChangeOperation
	/// <summary>
	/// A NElementStateChangeOperation defines the changes that an object makes when it changes its properties.
	/// </summary>
	public class NElementStateChangeOperation : NOperation
	{
		#region Construction
		/// <summary>
		/// Initializes the NElementStateChangeOperation. This contstructor creates an operation that copies all of the
		/// objects fields, including the ones in the base class.
		/// </summary>
		/// <param name="description">Operation description.</param>
		/// <param name="element">Element.</param>
		/// <param name="hint">Hint.</param>
		public NElementStateChangeOperation( string description, INElement element, string hint )
			: base( description )
		{
			// Passing only a hint captures the whole element as a clone, while the field-list
			// overload captures just the named fields.
			m_ElementUniqueId = element.UniqueId;
			m_sHint = hint;
			m_bStateChange = true;
			m_FieldNames = null;
			m_FieldValuesCopies = null;

			// create a copy of the element
			m_ElementCopy = element.Clone() as INElement;
		}

		/// <summary>
		/// Initializes the NElementStateChangeOperation. This contstructor creates an operation that copies all the
		/// specified fields.
		/// </summary>
		/// <param name="description">Operation description.</param>
		/// <param name="element">Element.</param>
		/// <param name="fields">Field names.</param>
		/// <param name="hint">Hint.</param>
		public NElementStateChangeOperation(string description, INElement element, string[] fields, string hint)
			: base( description )
		{
			m_ElementUniqueId = element.UniqueId;
			m_sHint = hint;
			m_bStateChange = false;
			m_ElementCopy = null;
			// The names array is cloned so that later changes to the caller's array cannot change
			// which fields get restored.
			m_FieldNames = (string[])fields.Clone();
			m_FieldValuesCopies = new object[fields.Length];

			// create copies of specified fields
			for (int i = 0; i < m_FieldNames.Length; i++)
			{
				// create a copy of the field value
				m_FieldValuesCopies[i] = NReflector.GetFieldValueCopy(element, m_FieldNames[i]);
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Executes the operation on the element that has to be acted upon and updates the element copy, that
		/// can be used subsequently to Undo and or Redo this command.
		/// </summary>
		/// <param name="service">History service.</param>
		public override void Execute(NElementHistoryService service)
		{
			if (service == null)
				throw new ArgumentNullException("service");

			// lookup the element by its unique ID
			INElement element = service.GetElementFromUniqueId(m_ElementUniqueId);
			if (element == null)
				throw new InvalidOperationException("Failed to resolve element");

			// pass the hint to the element if the hint callback is supported
			INHistoryStateCallback callback = element as INHistoryStateCallback;
			// The callback is notified before and after the restore, so the element can prepare
			// for and react to a bulk field overwrite.
			if (callback != null)
				callback.OnStateChangingFromHistory(m_sHint);

			if (m_bStateChange)
			{
				// clone the element
				object clonedElement = element.Clone();

				// restore the stored state into the element
				NReflector.DeepCopyFields(m_ElementCopy, element, null,
										  NReflectorFlags.Public | NReflectorFlags.NonPublic | NReflectorFlags.Instance | NReflectorFlags.Static,
										  NReflectorFlags.NonPublic | NReflectorFlags.Static);

				// set the cloned element as the new element copy
				m_ElementCopy = clonedElement;
			}
			else
			{
				// restore selected fields
				for (int i = 0; i < m_FieldNames.Length; i++)
				{
					// set the new value and update the old one
					m_FieldValuesCopies[i] = NReflector.ReplaceFieldValue(element, m_FieldNames[i], m_FieldValuesCopies[i]);
				}
			}

			if (callback != null)
				callback.OnStateChangedFromHistory(m_sHint);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the unique id of the element that this operation will operate on.
		/// </summary>
		public Guid ElementUniqueId
		{
			get
			{
				return m_ElementUniqueId;
			}
		}

		/// <summary>
		/// Gets the hint for this operation.
		/// </summary>
		public string Hint
		{
			get
			{
				return m_sHint;
			}
		}

		/// <summary>
		/// Gets whether this is a state change operation.
		/// </summary>
		public bool StateChange
		{
			get
			{
				return m_bStateChange;
			}
		}

		/// <summary>
		/// Gets the element copy.
		/// </summary>
		public object ElementCopy
		{
			get
			{
				return m_ElementCopy;
			}
		}

		/// <summary>
		/// Gets the field names.
		/// </summary>
		public string[] FieldNames
		{
			get
			{
				return m_FieldNames;
			}
		}

		/// <summary>
		/// Gets the field values copies.
		/// </summary>
		public object[] FieldValuesCopies
		{
			get
			{
				return m_FieldValuesCopies;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// Unique id of element.
		/// </summary>
		internal Guid m_ElementUniqueId;
		/// <summary>
		/// The hint.
		/// </summary>
		internal string m_sHint;
		/// <summary>
		/// Whether this is a state change operation.
		/// </summary>
		internal bool m_bStateChange;
		/// <summary>
		/// The element copy.
		/// </summary>
		internal object m_ElementCopy;
		/// <summary>
		/// The field values copies.
		/// </summary>
		internal object[] m_FieldValuesCopies;
		/// <summary>
		/// The field names.
		/// </summary>
		internal string[] m_FieldNames;
		#endregion
	}
	#endregion

	#region NInsertElementOperation
	/// <summary>
	/// Models the operation to insert an element inside an element composite
	/// </summary>
	public class NInsertElementOperation : NOperation
	{
		#region Construction
		/// <summary>
		/// Constructs an insert element operation
		/// </summary>
		/// <param name="description">Operation description.</param>
		/// <param name="composite">Element composite.</param>
		/// <param name="element">Element to insert.</param>
		/// <param name="index">Index at which the element is inserted.</param>
		public NInsertElementOperation( string description, INElementComposite composite, INElement element, int index)
			: base( description )
		{
			m_CompositeUniqueId = composite.UniqueId;
			// The element itself is kept, so Redo puts back the object that callers hold.
			m_ElementCopy = element;
			m_nElementIndex = index;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Undoes the operation
		/// </summary>
		/// <param name="service">History service</param>
		public override void Undo( NElementHistoryService service )
		{
			if( service == null )
				throw new ArgumentNullException( "service" );

			// lookup the composite by its unique ID
			INElementComposite composite = service.GetElementFromUniqueId(m_CompositeUniqueId) as INElementComposite;
			if( composite == null )
				throw new InvalidOperationException( "Failed to resolve composite" );

			// remove the element from the composite
			composite.RemoveChildAt(m_nElementIndex);
		}

		/// <summary>
		/// Redoes the operation
		/// </summary>
		/// <param name="service">History service</param>
		public override void Redo( NElementHistoryService service )
		{
			if( service == null )
				throw new ArgumentNullException( "service" );

			// lookup the composite by its unique ID
			INElementComposite composite = service.GetElementFromUniqueId(m_CompositeUniqueId) as INElementComposite;
			if( composite == null )
				throw new InvalidOperationException( "Failed to resolve composite" );

			// insert the element in the right place
			composite.InsertChild(m_nElementIndex, m_ElementCopy);
		}
		#endregion

        #region Properties
		public Guid CompositeUniqueId
		{
            get
            {
                return m_CompositeUniqueId;
            }
		}

		public int ElementIndex
		{
            get
            {
                return m_nElementIndex;
            }
		}

		public INElement ElementCopy
		{
            get
            {
                return m_ElementCopy;
            }
		}
        #endregion

        #region Fields
        /// <summary>
		/// The unique ID of the composite under which the element will be inserted
		/// </summary>
		internal Guid m_CompositeUniqueId;
		/// <summary>
		/// The index of the element in the container nodes.
		/// </summary>
		internal int m_nElementIndex;
		/// <summary>
		/// The element that has to be inserted
		/// </summary>
		internal INElement m_ElementCopy;
		#endregion
	}
	#endregion

	#region NRemoveElementOperation
	/// <summary>
	/// Models the operation to remove an element from an element composite
	/// </summary>
	public class NRemoveElementOperation : NOperation
	{
		#region Construction
		/// <summary>
		/// Constructs a remove element operation
		/// </summary>
		/// <param name="description">Operation description.</param>
		/// <param name="composite">Element composite.</param>
		/// <param name="element">Element to remove.</param>
		public NRemoveElementOperation(string description, INElementComposite composite, INElement element)
			: base(description)
		{
			m_CompositeUniqueId = composite.UniqueId;
			m_ElementCopy = element;
			// The index is taken at construction, so this operation must be created before the
			// element is actually removed.
			m_nElementIndex = composite.IndexOfChild(element);
		}
		#endregion

		#region Methods
		/// <summary>
		/// Undoes the operation
		/// </summary>
		/// <param name="service">History service</param>
		public override void Undo(NElementHistoryService service)
		{
			if (service == null)
				throw new ArgumentNullException("service");

			// lookup the composite by its unique ID
			INElementComposite composite = service.GetElementFromUniqueId(m_CompositeUniqueId) as INElementComposite;
			if (composite == null)
				throw new InvalidOperationException("Failed to resolve composite");

			// insert the element in the right place
			composite.InsertChild(m_nElementIndex, m_ElementCopy);
		}

		/// <summary>
		/// Redoes the operation
		/// </summary>
		/// <param name="service">History service</param>
		public override void Redo(NElementHistoryService service)
		{
			if (service == null)
				throw new ArgumentNullException("service");

			// lookup the composite by its unique ID
			INElementComposite composite = service.GetElementFromUniqueId(m_CompositeUniqueId) as INElementComposite;
			if (composite == null)
				throw new InvalidOperationException("Failed to resolve composite");

			// remove the element from the composite
			composite.RemoveChildAt(m_nElementIndex);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the unique id of the element composite from which an element will be removed.
		/// </summary>
		public Guid CompositeUniqueId
		{
			get
			{
				return m_CompositeUniqueId;
			}
		}

		/// <summary>
		/// Gets the index of the element to be removed.
		/// </summary>
		public int ElementIndex
		{
			get
			{
				return m_nElementIndex;
			}
		}

		/// <summary>
		/// Gets the element that will be removed.
		/// </summary>
		public INElement ElementCopy
		{
			get
			{
				return m_ElementCopy;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// The unique ID of the composite from which the element will be removed
		/// </summary>
		internal Guid m_CompositeUniqueId;
		/// <summary>
		/// The index of the element in the container nodes.
		/// </summary>
		internal int m_nElementIndex;
		/// <summary>
		/// The element that has to be removed
		/// </summary>
		internal INElement m_ElementCopy;
		#endregion
	}
	#endregion

	#region NSetElementIndexOperation
	/// <summary>
	/// Models an operation to set the index of an element inside an element container. 
	/// </summary>
	public class NSetElementIndexOperation : NOperation
	{
		#region Construction
		/// <summary>
		/// Constructs a set element index operation.
		/// </summary>
		/// <param name="description">Operation description.</param>
		/// <param name="container">Element container.</param>
		/// <param name="element">Element.</param>
		/// <param name="index">The new index for the element.</param>
		public NSetElementIndexOperation( string description, INElementContainer container, INElement element, int index )
			: base( description )
		{
			m_ElementUniqueId = element.UniqueId;
			m_ContainerUniqueId = container.UniqueId;
			// The current index is read at construction, so the operation must be created before
			// the index changes in order to capture the original position.
			m_nCurElementIndex = container.IndexOfChild(element);
			m_nNewElementIndex = index;
		}
        #endregion

        #region Methods
		/// <summary>
		/// Undoes the operation
		/// </summary>
		/// <param name="service">History service</param>
		public override void Undo( NElementHistoryService service )
		{
			if( service == null )
				throw new ArgumentNullException( "service" );

			// lookup the container by its unique ID
			INElementContainer container = service.GetElementFromUniqueId(m_ContainerUniqueId) as INElementContainer;
			if( container == null )
				throw new InvalidOperationException( "Failed to resolve container" );

			// get the element
			INElement element = container.GetChildFromUniqueId(m_ElementUniqueId);
			if (element == null)
				throw new InvalidOperationException("Failed to resolve element");

			// set child index
			container.SetChildIndex(element, m_nCurElementIndex);
		}

		/// <summary>
		/// Redoes the operation
		/// </summary>
		/// <param name="service">History service</param>
		public override void Redo( NElementHistoryService service )
		{
			if (service == null)
				throw new ArgumentNullException("service");

			// lookup the container by its unique ID
			INElementContainer container = service.GetElementFromUniqueId(m_ContainerUniqueId) as INElementContainer;
			if (container == null)
				throw new InvalidOperationException("Failed to resolve container");

			// get the element
			INElement element = container.GetChildFromUniqueId(m_ElementUniqueId);
			if (element == null)
				throw new InvalidOperationException("Failed to resolve element");

			// set child index
			container.SetChildIndex(element, m_nNewElementIndex);
		}
        #endregion

        #region Properties
		/// <summary>
		/// Gets the unique id of the container, which contains the element.
		/// </summary>
		public Guid ContainerUniqueId
		{
			get
			{
				return m_ContainerUniqueId;
			}
		}

		/// <summary>
		/// Gets the unique id of the element. 
		/// </summary>
		public Guid ElementUniqueId
		{
			get
			{
				return m_ElementUniqueId;
			}
		}

		/// <summary>
		/// Gets the current index of the element.
		/// </summary>
		public int CurElementIndex
		{
			get
			{
				return m_nCurElementIndex;
			}
		}

		/// <summary>
		/// Gets the new index of the element.
		/// </summary>
		public int NewElementIndex
		{
			get
			{
				return m_nNewElementIndex;
			}
		}
        #endregion

        #region Fields
        /// <summary>
		/// The unique ID of the element container, which will set the index of the element.
		/// </summary>
		internal Guid m_ContainerUniqueId;
		/// <summary>
		/// The unique ID of the element that is subject to change the index.
		/// </summary>
		internal Guid m_ElementUniqueId;
		/// <summary>
		/// The current index of the element in the container.
		/// </summary>
		internal int m_nCurElementIndex;
		/// <summary>
		/// The new element index.
		/// </summary>
		internal int m_nNewElementIndex;
		#endregion
	}
	#endregion

	#region Transaction
	/// <summary>
	/// A NTransaction object is an operation, which consists of multiple operations. 
	/// </summary>
	/// <remarks>
	/// Transactions can be used to merge multiple commands into one command and are thus useful when there
	/// is a need to do so.
	/// </remarks>
	public class NTransaction : NOperation
	{
        #region Construction
		/// <summary>
		/// Constructs a transaction operation.
		/// </summary>
		/// <param name="description">Operation description.</param>
        public NTransaction( string description )
			: base( description )
		{
			m_Operations = new NOperationList( );
		}
        #endregion

        #region Methods
		/// <summary>
		/// Stores the operation in a TreeNode object.
		/// </summary>
		/// <param name="parent">TreeNode object.</param>
		public override void ToTreeNode( TreeNode parent )
		{
			TreeNode treeNode = new TreeNode( m_sDescription );
			parent.Nodes.Add( treeNode );

			foreach( NOperation oper in m_Operations )
			{
				oper.ToTreeNode( treeNode );
			}
		}

		/// <summary>
		/// This method will undo all the operations in the transaction.
		/// </summary>
		public override void Undo(NElementHistoryService service)
		{
			//Undo the operations in the transaction from the last one to the first
			for( int i = m_Operations.Count - 1; i >= 0; i-- )
			{
				NOperation oper = m_Operations[i];
				oper.Undo( service );
			}
		}

		/// <summary>
		/// This method will redo all the operations in the transaction.
		/// </summary>
        public override void Redo(NElementHistoryService service)
		{
			//Redo the operations in the transaction from the first one to the last
			for( int i = 0; i < m_Operations.Count; i++)
			{
				NOperation oper = m_Operations[i];
				oper.Redo( service );
			}
		}
        #endregion

        #region Properties
		/// <summary>
		/// Provides access to the internal operation list.
		/// </summary>
		public NOperationList Operations
		{
            get
            {
                return m_Operations;
            }
		}
        #endregion

        #region Fields
        /// <summary>
        /// An operation list that stores all the operartations.
        /// </summary>
		internal NOperationList m_Operations;
		#endregion
	}
	#endregion
}
