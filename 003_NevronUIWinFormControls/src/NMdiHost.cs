/*
 * Hosts the MDI client that manages the documents' child windows, and supplies the window menu
 * that acts on the active child. Adding documents is passed straight to the client. Layout and
 * next/previous requests become WM_MDI* messages sent to the client's handle, which the client's
 * own message handler answers. On a resize, the client height from before the change is handed to
 * the client, so minimized children keep their place at the bottom edge. The menu reads the active
 * child's state to enable its commands, and sends each chosen command to that child or back
 * through the host.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A class with advanced MDI implementation
	/// </summary>
	[Browsable(false)]
    [ToolboxItem(false)]
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class NMdiHost : Control
	{
        #region Constructor

        public NMdiHost()
		{
       		//create client
            m_Client = new NMdiClient();
            // The client reads its owner's ClientRectangle when it sizes the frame for a maximized
            // child.
            m_Client.m_Owner = this;
			Controls.Add(m_Client);
			
			//create menu
			m_Menu = new NMdiChildMenu();
			// The menu reaches the active child and the palette provider through this back
			// reference.
			m_Menu.m_Owner = this;
        }

		#endregion

		#region Attach/Detach
		
		public void AddDocument(NUIDocument doc)
		{
			// Activates the new child, so it is shown as soon as it is attached.
			m_Client.AddDocument(doc, true);
		}

		public void AddDocument(NUIDocument doc, bool activate)
		{
			// With activate false the child is only attached and given its cascade position. It is
			// not shown.
			m_Client.AddDocument(doc, activate);
		}

		public void BatchAdd(ArrayList documents)
		{
			// The client attaches every document before it shows any of them, with redraw held
			// off. It then redraws all child frames through this host.
			m_Client.BatchAdd(documents);
		}
        [ NonSerialized ] internal NMdiClient m_Client;
		#endregion

		#region Properties
		
		public NMdiChild ActiveChild
        {
            get
            {
                // Null when no child is active.
                return m_Client.m_ActiveChild;
            }
        }
		
		#endregion
		
		#region Public Methods
		
		public void LayoutMdi(MdiLayout layout)
		{
			// The requests are messages to the client's handle, so nothing happens before that
			// handle exists.
			if (m_Client == null || !m_Client.IsHandleCreated)
				return;

			switch (layout)
			{
				case MdiLayout.Cascade:
					NUser32.SendMessage(m_Client.Handle, (int) NUser32.Messages.WM_MDICASCADE, IntPtr.Zero, IntPtr.Zero);
					break;
				case MdiLayout.TileHorizontal:
					// The client reads a nonzero wParam as one child above the other and zero as
					// side by side. MdiLayout values not listed here are ignored.
					NUser32.SendMessage(m_Client.Handle, (int) NUser32.Messages.WM_MDITILE, (IntPtr) (0x0001), IntPtr.Zero);
					break;
				case MdiLayout.TileVertical:
					NUser32.SendMessage(m_Client.Handle, (int) NUser32.Messages.WM_MDITILE, (IntPtr) (0x0000), IntPtr.Zero);
					break;
				case MdiLayout.ArrangeIcons:
					NUser32.SendMessage(m_Client.Handle, (int) NUser32.Messages.WM_MDIICONARRANGE, IntPtr.Zero, IntPtr.Zero);
					break;
			}
			
			return;
		}

        public void NextWindow(bool forward)
        {
			if (m_Client == null || !m_Client.IsHandleCreated)
				return;

            // An active child is required because its handle names the starting point of the move.
            NMdiChild child = m_Client.m_ActiveChild;

            if (child == null)
                return;

			IntPtr hChild = (child == null) ? IntPtr.Zero : child.Handle;
			// LPARAM 0 moves to the next child, 1 to the previous one.
			IntPtr direction = forward ? (IntPtr) 0 : (IntPtr) 1;

			// The client wraps around its child list: with three children and the active one at
			// index 2, forward gives (2 + 1) % 3 = 0; backward from index 0 gives (0 + 2) % 3 = 2.
			NUser32.SendMessage(m_Client.Handle, (int)NUser32.Messages.WM_MDINEXT, hChild, direction);
		}
		
		/// <summary>
		/// Makes each child recalculate its non-client frame. BatchAdd calls this after showing a
		/// batch.
		/// </summary>
		public void RedrawFrames()
		{
			if(m_Client == null)
				return;
			
			int iCount = m_Client.m_Children.Count;
			for(int i = 0; i < iCount; i ++)
			{
				NMdiChild mdi = (NMdiChild)m_Client.m_Children[i]; 
				NUser32.SendNCCalcSize (mdi.Handle);
			}
		}

		#endregion

		#region Event handlers
		
		protected override void SetBoundsCore(int x , int y, int width, int height, BoundsSpecified specified)
		{
			// The height is read before the base call, which applies the new bounds. For example,
			// going from 500 to 400 makes the client move each minimized child up by 100.
			int clientHeight = ClientRectangle.Height;			
            base.SetBoundsCore (x, y, width, height, specified);

			if (m_Client == null)
				return;

			m_Client.UpdateMinimizedPositions(clientHeight);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);

            if (m_Client == null || m_Client.m_ActiveChild == null)
                return;

            // Focus on the host is passed on by reactivating the current child.
            m_Client.m_ActiveChild.Activate();
        }

        #endregion

		#region Handles

		/// <summary>
		/// Set when the window is destroyed, and cleared again when the window or its handle is
		/// created.
		/// </summary>
		[ NonSerialized ] internal bool m_Destroyed;

		/// <summary>
		/// Only watches these messages; every message still goes to the base handler.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case (int)NUser32.Messages.WM_DESTROY :  
					m_Destroyed = true;
					break;
				case (int)NUser32.Messages.WM_CREATE :
					m_Destroyed = false;
					break;
			}

			base.WndProc(ref m);
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			// Cleared before the base call, so HandleCreated handlers already see false.
			m_Destroyed = false;
			base.OnHandleCreated (e);
		}
		#endregion

		#region Service For designers
		[ NonSerialized ] internal NMdiChildMenu m_Menu;		

		/// <summary>
		/// Gets or sets the palette provider used by the window menu.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public INPaletteProvider PaletteProvider
		{
			get
			{
				return m_PaletteProvider;
			}
			set
			{
				m_PaletteProvider = value;
			}
		}
		[ NonSerialized ] internal INPaletteProvider m_PaletteProvider;

		#endregion
	}

	#region NMdiChildMenu

	/// <summary>
	/// Context menu of window commands for the active MDI child. Its enabled states are refreshed
	/// each time it is shown.
	/// </summary>
	internal class NMdiChildMenu : NContextMenu
	{
		#region Constructor
		
		internal NMdiChildMenu()
		{
			CreateCommands();
		}

		#endregion

		#region Overrides

		protected override void OnCommandClick(object sender, CommandEventArgs e)
		{
			// The command runs before the base click handling.
			ExecuteCommand(e.Command);
			base.OnCommandClick (sender, e);
		}
		
		public override void Show(Point pt)
		{
			UpdateCommands();
			
			// Copied on every Show, so a change to the host's provider applies the next time the
			// menu opens.
			m_Menu.m_OwnerPaletteProvider = m_Owner.m_PaletteProvider;
			
			base.Show(pt);
		}

		#endregion 
		
		#region Implementation

		internal void CreateCommands()
		{
			NCommand comm;
			
			// Each command's ID is a CommandType value, and UpdateCommands and ExecuteCommand
			// switch on that ID. BeginGroup starts the navigation group and the Close group.
			comm = new NCommand();
			comm.m_Properties.m_sText	= "&Restore";
			comm.m_Properties.m_iID	= (int)CommandType.Restore;
			m_Menu.m_Commands.Add(comm);
			
			comm = new NCommand();
			comm.m_Properties.m_sText	= "&Move";
			comm.m_Properties.m_iID	= (int)CommandType.Move;
			m_Menu.m_Commands.Add(comm);

			comm = new NCommand();
			comm.m_Properties.m_sText	= "&Size";
			comm.m_Properties.m_iID	= (int)CommandType.Size;
			m_Menu.m_Commands.Add(comm);

			comm = new NCommand();
			comm.m_Properties.m_sText	= "Mi&nimize";
			comm.m_Properties.m_iID	= (int)CommandType.Minimize;
			m_Menu.m_Commands.Add(comm);

			comm = new NCommand();
			comm.m_Properties.m_sText	= "Ma&ximize";
			comm.m_Properties.m_iID	= (int)CommandType.Maximize;
			m_Menu.m_Commands.Add(comm);

			comm = new NCommand();
			comm.m_Properties.m_sText	= "Next &Window";
			comm.m_Properties.m_bBeginGroup	= true;
			comm.m_Properties.m_iID	= (int)CommandType.NextWindow;
			m_Menu.m_Commands.Add(comm);

			comm = new NCommand();
			comm.m_Properties.m_sText	= "&Previous Window";
			comm.m_Properties.m_iID	= (int)CommandType.PreviousWindow;
			m_Menu.m_Commands.Add(comm);

			comm = new NCommand();
			comm.m_Properties.m_sText	= "&Close";
			comm.m_Properties.m_bBeginGroup	= true;
			comm.m_Properties.m_iID	= (int)CommandType.Close;
			m_Menu.m_Commands.Add(comm);
		}

		internal void UpdateCommands()
		{
			NMdiChild mdiC = m_Owner.m_Client.m_ActiveChild;
			
			// With no active child, the enabled states from the last update stay as they were.
			if (mdiC == null)
				return;

			int iCommCount = m_Menu.m_Commands.Count;
			for(int i = 0; i < iCommCount; i ++)
			{
				NCommand comm = m_Menu.m_Commands[i];
				int type = comm.m_Properties.m_iID;
			    switch (type)
				{
					case (int)CommandType.Restore:
						// Restore is on unless the child is Normal, Move and Size only when it is
						// Normal, and Minimize and Maximize unless the child is already in that
						// state. Next Window, Previous Window and Close are not changed here.
						comm.m_bEnabled = mdiC.m_State != FormWindowState.Normal;
						break;
	                
	                case (int)CommandType.Move:
					case (int)CommandType.Size:
						comm.m_bEnabled = mdiC.m_State == FormWindowState.Normal;
						break;
	                
					case (int)CommandType.Minimize:
						comm.m_bEnabled = mdiC.m_State != FormWindowState.Minimized;
						break;
	                
					case (int)CommandType.Maximize:
						comm.m_bEnabled = mdiC.m_State != FormWindowState.Maximized;
						break;
				}
			}
		}

		internal void ExecuteCommand(NCommand comm)
		{
			if(m_Owner == null)
				return;

			NMdiChild mdiC = m_Owner.m_Client.m_ActiveChild;
			
			if(mdiC == null)
				return;

			int type = comm.m_Properties.m_iID;
			switch (type)
			{
				case (int)CommandType.Restore:
					mdiC.OnRestored();
					break;

				case (int)CommandType.Minimize:
					mdiC.OnMinimized();
					break;

				case (int)CommandType.Maximize:
					mdiC.OnMaximized();
					break;

				case (int)CommandType.Close:
					mdiC.OnClosed();
					break;

				case (int)CommandType.Move:
					// Posted rather than sent, so this call returns without waiting for the child
					// to handle the message.
					NUser32.PostMessage(mdiC.Handle, 0x112, (IntPtr) (0xF010), IntPtr.Zero);
					break;

				case (int)CommandType.Size:
					NUser32.PostMessage(mdiC.Handle , 0x112, (IntPtr) (0xF000), IntPtr.Zero);
					break;

				case (int)CommandType.NextWindow:
					// Goes through the host, so the client's WM_MDINEXT handling restores a
					// maximized child and maximizes the newly active one.
					m_Owner.NextWindow(true);
					break;
				case (int)CommandType.PreviousWindow:
					m_Owner.NextWindow(false);
					break;
			}
		}
		#endregion

		#region Fields

		[ NonSerialized ] internal NMdiHost m_Owner;

		/// <summary>
		/// The values are stored as command IDs in CreateCommands.
		/// </summary>
		internal enum CommandType
		{
			Restore = 0,
			Move = 1,
			Size = 2,
			Minimize = 3,
			Maximize = 4,
			NextWindow = 5,
			PreviousWindow = 6,
			Close = 7
		}

		#endregion
    }
	#endregion
}
