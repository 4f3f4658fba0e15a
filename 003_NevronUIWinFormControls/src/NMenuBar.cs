using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;

using Nevron.UI.WinForm.Docking;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This class represents a default Windows Menu bar. It can interact with the active
	/// mdi child by displaying its window commands.
	/// </summary>
	[ToolboxItem(false)]
	public class NMenuBar : NDockingToolbar, INMdiMenuTarget
	{
		#region Constructors

		/// <summary>
		/// Constructs an instance with a specific command bar manager.
		/// </summary>
		/// <param name="manager">A command bar manager that will manage this command bar.</param>
		public NMenuBar(NCommandBarsManager manager) : base (manager)
		{ CreateMdiCommands(); }

		/// <summary>
		/// Initializes a new instance of the NMenuBar class.
		/// </summary>
		public NMenuBar()
		{ CreateMdiCommands(); }

		#endregion

		#region Properties

		/// <summary>
		/// Specifies whether the Window caption will be changed to reflect the name of 
		/// the active mdi child.
		/// </summary>
		[DefaultValue(false)]
		[Category("MdiTarget")]
		public bool UpdateFormCaption
		{
			set
			{
				if(this.m_bUpdateFormCaption == value)
					return;

				this.m_bUpdateFormCaption = value;
			}

			get
			{
				return this.m_bUpdateFormCaption;
			}
		}

		/// <summary>
		/// Gets/Sets whether the menu bar will interact with the active mdi child 
		/// by displaying a SystemMenu.
		/// </summary>
		[DefaultValue(false)]
		[Category("MdiTarget")]
		public bool MdiEnabled
		{
			set
			{
				if(this.m_bMdiEnabled == value)
					return;

				this.m_bMdiEnabled = value;

				// Disabling only clears commands that were actually inserted. Enabling inserts
				// nothing here; that waits for the next SetMenu call.
				if(!this.m_bMdiMenuSet)
					return;

				if(!value)
				{
					this.ClearMdiMenu();
				}
			}

			get
			{
				return this.m_bMdiEnabled;
			}
		}

		#endregion

		#region Overrides

		#region Overridables
		/// <summary>
		/// Overrides the base implementation to forward the char to the 
		/// command array.
		/// </summary>
		/// <param name="ch">The mnemonic character.</param>
		/// <returns>If one of the commands are acivated true is returned</returns>
		protected override bool ProcessMnemonic(char ch)
		{
			// If alt is not down then exit
			if (ModifierKeys != Keys.Alt)
				return false;

			NCommand comm = null;

			// Find the command that has the appropriate mnemonic
			int cnt = this.m_Commands.Count;
			bool bFound = false;
			for (int i=0;i<cnt;i++)
			{
				comm = this.m_Commands[i] as NCommand;

				// If no command matches, comm still refers to the last command checked, so bFound
				// is what decides whether a match was found.
				if(IsMnemonic(ch,comm.m_Properties.m_sText))
				{
					bFound = true;
					break;
				}
			}

			// No such command, exit
			if(!bFound)
				return false;
		
			// If the command has an dropdown the dropdown, otherwise process the click
			if(comm.m_Commands.Count > 0)
			{
				// The popup takes its keys from the bar's keyboard loop.
				KeyboardTool.SelectCommand(comm);
				EnterLoop();
				comm.m_Parent.SetCommandState(comm,CommandState.DroppedDown);
			}
			else
			{
				NCommandParent top = comm.TopLevelParent;
				if(top is INHookProvider)
				{
					((INHookProvider)top).ExitLoop();
				}

				comm.PerformClick();
			}

			return true;
		}

		/// <summary>
		/// Applies the current style to the specified command
		/// </summary>
		/// <param name="comm">An <see cref="NCommand"/> instance to which to apply the style.</param>
		public override void ApplyStyle(NCommand comm)
		{
			base.ApplyStyle (comm);
			// Menu bar commands never show an arrow. CanAcceptPropertyChange rejects
			// ShowArrowStyle, so this setting cannot be overridden.
			comm.m_Properties.m_ShowArrowStyle = ShowArrowStyle.Never;
		}

		/// <summary>
		/// Determines whether changing the value of the specified property is permitted
		/// </summary>
		/// <param name="propName">The name of the property</param>
		/// <param name="value">The new value of the property that is changing.</param>
		/// <returns>True if the change is accepteble, otherwise false.</returns>
		public override bool CanAcceptPropertyChange(string propName,object value)
		{
			switch(propName)
			{
				case "ShowArrowStyle":
					return false;
			}
			return true;
		}
		#endregion
		#endregion

		#region Internal
		#region INMdiMenuTarget interface

		[EditorBrowsable(EditorBrowsableState.Never)]
		void INMdiMenuTarget.SetMenu(NUIDocument doc)
		{
			if(!this.m_bMdiEnabled)
				return;

			// A null document means no child is active. The MDI commands are removed and the
			// caption is restored.
			if(doc == null)
			{
				this.ClearMdiMenu();
				return;
			}

			// The first document inserts the MDI commands. Later documents only retarget the
			// commands already present, so they are never inserted twice.
			if(this.m_bMdiMenuSet)
			{
				this.UpdateMdiMenu(doc);
			}
			else
			{
				// The flag is set before SetMdiMenuCore runs. If no form is found there, it stays
				// true, so later documents take the update path and no commands are inserted.
				this.m_bMdiMenuSet = true;
				this.SetMdiMenuCore(doc);
			}
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		void INMdiMenuTarget.RefreshMenu()
		{
			this.Refresh();
		}

		[Browsable(false)]
		Form INMdiMenuTarget.Form
		{
			get
			{
				// When the nested member is present, the form is taken from it. Otherwise the
				// owner chain is followed up to the top-level form that owns this bar's form.
				if(this.m_Manager != null && this.m_Manager.m_ParentControl != null)
					return this.m_Manager.m_ParentControl.FindForm();
				
				Form frm = this.FindForm();
				if(frm == null)
					return null;

				while(true)
				{
					Form owner = frm.Owner;
					if(owner == null)
						return frm;

					frm = owner;
				}
			}
		}
		#endregion

		#region CommandRendering
		/// <summary>
		/// Creates a renderer for the control
		/// </summary>
		/// <returns>The created renderer</returns>
		protected override NCommandRenderer CreateRendererCore()
		{
			return new MenuRenderer(this);
		}
		#endregion

		#region Layout
		/// <summary>
		/// A menu has the size of all commands it contains we calculate this size
		/// the layout does not do this
		/// </summary>
		protected internal override void SetSize()
		{
			// The preferred size of the commands is the base size. Docked horizontal bars are then
			// stretched to the dock's width, and vertical bars to its height.
			Size sizeNew = this.m_Layout.GetPrefferedSize();
			Point location = Point.Empty;

			int mainLineHeight = 1;

			if(this.m_bHasCaption)
			{
				mainLineHeight += this.m_CaptionMargin;
			}

			switch(this.m_CommandLayout)
			{
				case CommandLayout.HorizontalWrapping:
					if(this.m_DockStyle != DockStyle.None)
					{
						// If the bar is attached to a dock then 
						// size it to the widhth of the dock
						if(this.Parent != null)
							sizeNew.Width = this.Parent.Width;
					}
					else
					{
						sizeNew.Width += 2;
					}

					// The width never drops below the size held in m_MinSize.
					sizeNew.Width = Math.Max(this.m_MinSize.Width,sizeNew.Width);
					sizeNew.Height += (mainLineHeight+2);

					location.X = 0;
					break;

				case CommandLayout.VerticalWrapping:
					if(this.Parent != null)
						sizeNew.Height = this.Parent.Height;

					sizeNew.Width += 3;
					
					location.Y = 0;
					break;
			}
			
			this.m_DefaultLocation = location;			
			this.Size = sizeNew;

			// The window buttons are placed again after every resize so they follow the new width.
			this.AdjustMdiCommands();
		}
		#endregion

		#region Drag Rafting

		/// <summary>
		/// Overrides the base implementation to add the bar to the dock on which it is dropped
		/// </summary>
		/// <param name="dock">The dock on which it was dropped</param>
		protected internal override void DropOnDock(NToolbarDock dock)
		{	
			// Get the mouse point in the space of the dock
			Point point = dock.PointToClient(Control.MousePosition);

			// Try to find a row under it
			NToolbarRow row = null;

			// find a row to this
			switch(dock.Dock)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					row = dock.RowAtY(point.Y,true);
					break;

				case DockStyle.Left:
				case DockStyle.Right:
					row = dock.RowAtX(point.X,true);
					break;
			}

			// No row under mouse create a new
			if(row == null)
			{
				row = new NToolbarRow(dock);
				
				// Set the correct position
				if(dock.m_Rows.Count > 0)
				{
					NToolbarRow lastRow = dock.m_Rows[dock.m_Rows.Count-1] as NToolbarRow;
					row.m_Bounds.Location = lastRow.m_Bounds.Location;
				}
				
				// Add it to the dock
				dock.AddRow(row);	
			}

			this.m_DockStyle = dock.Dock;
			row.m_DropInfo.m_DropPoint = point;
					
			// If the row is empty just add the toolbar to it
			if(row.m_Toolbars.Count == 0)
			{
				this.m_Manager.m_Toolbars.DockToolbar(dock,this,row,false);
			}
			else
			{
				// An occupied row is never shared. A new row is inserted at that row's index, so
				// the bar goes before it.
				int index = dock.m_Rows.IndexOf(row);

				// insert the new row before the current
				row = new NToolbarRow(dock);
				dock.AddRow(row,index);
				
				this.m_Manager.m_Toolbars.DockToolbar(dock,this,row,false);
			}
					
			// resize to preffered size
			this.SetSize();
		}
		protected override bool CanHavePendant()
		{
			return false;
		}

		internal override void CreateCaptionCommands()
		{
			// The command is created lazily, and it is added only if it is not already in the
			// list, so repeated calls add it once.
			if(this.m_PendantCommand == null)
				this.m_PendantCommand = new NToolbarPendantCommand();

			if(!this.m_Commands.Contains(this.m_PendantCommand))
				this.m_Commands.Add(this.m_PendantCommand);
		}

		internal override void RemoveCaptionCommands()
		{
			if(this.m_PendantCommand == null)
				return;
			
			this.m_Commands.Remove(this.m_PendantCommand);
			this.m_PendantCommand.Dispose();
			this.m_PendantCommand = null;
		}
		#endregion


		protected internal override void UpdateRegion()
		{
		}

		protected internal override void SetLayout(CommandLayout layout,bool update)
		{
			CommandLayout value = layout;

			// Single-row and single-column layouts are turned into their wrapping forms, so a menu
			// bar always wraps.
			switch(value)
			{
				case CommandLayout.HorizontalSingleRow:
					layout = CommandLayout.HorizontalWrapping;
					break;

				case CommandLayout.VerticalSingleColumn:
					layout = CommandLayout.VerticalWrapping;
					break;
			}

			base.SetLayout(layout,update);
			return;
		}

		protected internal override void MakeFloating(Point pt,bool undocking)
		{
			base.MakeFloating (pt,undocking);
			// A floating bar draws its own background, while a docked bar is transparent over the
			// dock.
			this.m_BackgroundType = BackgroundType.ControlSpecific;
		}

		protected internal override void MakeDocked(bool restoreRow)
		{	
			base.MakeDocked (restoreRow);
			this.m_BackgroundType = BackgroundType.Transparent;
		}

		/// <summary>
		/// Perform the dispose method
		/// </summary>
		protected override void PerformDispose()
		{
			// Dispose
			base.PerformDispose ();
			NUIManager.s_MenuTargets.Remove(this);

			// Reset variables
			this.m_MdiForm = null;

			// Commands that are already being disposed are skipped so Dispose is not re-entered
			// for them.
			foreach(NCommand comm in this.m_MdiCommands)
			{
				if(!comm.m_bDisposing)
					comm.Dispose();
			}
			this.m_MdiCommands.Clear();
		}

		/// <summary>
		/// Processes the mnemonics of the menu.
		/// </summary>
		internal NCommand ProcessMnemonic(KeyEventArgs e)
		{
			NCommand comm;
			int cnt = this.m_Commands.Count;
			// The key code is cast straight to a character. For letter keys this gives the
			// uppercase letter.
			char mnemonic = (char)e.KeyCode;

			string text;
			for(int i=0;i<cnt;i++)
			{
				comm = this.m_Commands[i] as NCommand;
				text = comm.m_Properties.m_sText;

				// The search stops at the first command with no text, so commands after it are
				// never matched.
				if(text == null)
					return null;

				if(IsMnemonic(mnemonic,text))
					return comm;
			}
			return null;
		}
		internal void CreateMdiCommands()
		{
			this.m_MdiCommands = new ArrayList();
			NMdiButtonCommand mdiComm = new NMdiButtonCommand(MdiButtonType.Icon);
			this.m_MdiCommands.Add(mdiComm);
			mdiComm = new NMdiButtonCommand(MdiButtonType.Minimize);
			this.m_MdiCommands.Add(mdiComm);
			mdiComm = new NMdiButtonCommand(MdiButtonType.Restore);
			this.m_MdiCommands.Add(mdiComm);
			mdiComm = new NMdiButtonCommand(MdiButtonType.Close);
			this.m_MdiCommands.Add(mdiComm);
		}
		internal void AdjustMdiCommands()
		{
			// Adjust the window buttons
			NCommand comm;
			int cnt = this.m_Commands.Count;
			for(int i=0;i<cnt;i++)
			{
				comm = (NCommand)this.m_Commands[i];
				if(comm.m_CommandType == CommandMeaning.Mdi)
				{
					comm.SetLocation(comm.m_State.m_Bounds.Location);
				}
			}
		}
		protected virtual void UpdateMdiMenu(NUIDocument doc)
		{
			NMdiButtonCommand menu;
			// This assumes CreateMdiCommands has already filled m_MdiCommands with exactly four
			// commands: icon, minimize, restore and close, in that order.
			for(int i=0;i<4;i++)
			{
				menu = (NMdiButtonCommand)this.m_MdiCommands[i];
				menu.m_Document = doc;
			}

			this.SetFormCaption(doc.m_sText );
		}

		protected virtual void SetMdiMenuCore(NUIDocument doc)
		{
			this.m_MdiForm = ((INMdiMenuTarget)this).Form;

			if(this.m_MdiForm == null)
				return;

			// The main window's caption is saved once, before any document name is added, so
			// ResetFormCaption can restore it and SetFormCaption always builds on the bare
			// caption.
			this.m_sFormCaption = this.m_MdiForm.Text;

			// Insert the command
			this.Suspend = true;
			// The first MDI command goes to the front of the list so it sits before every menu
			// item; the other three are appended so they follow the last one.
			NMdiButtonCommand menu = (NMdiButtonCommand)this.m_MdiCommands[0];
			this.m_Commands.Insert(0,menu);			

			menu = (NMdiButtonCommand)this.m_MdiCommands[1];
			this.m_Commands.Add(menu);

			menu = (NMdiButtonCommand)this.m_MdiCommands[2];
			this.m_Commands.Add(menu);

			menu = (NMdiButtonCommand)this.m_MdiCommands[3];
			this.m_Commands.Add(menu);
			
			this.UpdateMdiMenu(doc);
			this.Suspend = false;
			this.UpdateCommands(true,true);
		}

		protected internal virtual void ClearMdiMenu()
		{
			this.m_bMdiMenuSet = false;
			// The caption must be restored while m_MdiForm is still set, because ResetFormCaption
			// does nothing once it is null.
			this.ResetFormCaption();
			this.m_MdiForm = null;
			
			this.Suspend = true;
			int cnt = this.m_Commands.Count;
			// The loop runs backwards so that removing an item does not shift the commands still
			// to be checked.
			for(int i=cnt-1;i>=0;i--)
			{
				NCommand comm = (NCommand)this.m_Commands[i];
				if(comm.m_CommandType == CommandMeaning.Mdi)
				{
					this.m_Commands.Remove(comm);
				}
			}
			this.Suspend = false;
			this.UpdateCommands(true,true);
		}

		protected virtual void SetFormCaption(string docText)
		{
			if(!this.m_bUpdateFormCaption || this.m_MdiForm == null)
				return;

			// With a saved caption of "App" and a document named "Doc1", the window title becomes
			// "App - [Doc1]".
			string text = this.m_sFormCaption + " - [" + docText + "]"; 
			this.m_MdiForm.Text = text;
		}

		protected virtual void ResetFormCaption()
		{
			if(this.m_MdiForm != null)
				this.m_MdiForm.Text = this.m_sFormCaption;
		}

		/// <summary>
		/// Called when a command from the mdi list command dropdown is clicked
		/// </summary>
		protected virtual void OnMdiListCommandClicked(object sender, CommandEventArgs e)
		{
		}
		#endregion
		#region Fields

		internal bool m_bUpdateFormCaption = false;
		internal bool m_bMdiEnabled = false;
		internal string m_sFormCaption;
		internal Form m_MdiForm = null;	
		
		[NonSerialized]internal bool m_bMdiMenuSet;
		[NonSerialized]internal INDocumentManager m_DocumentManager;
		[NonSerialized]internal ArrayList m_MdiCommands;
		#endregion
	}
}
