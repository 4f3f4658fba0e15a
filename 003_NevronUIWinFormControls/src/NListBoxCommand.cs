/*
 * A command whose popup shows a multi-select list above a text row. Each time the menu is created,
 * the context fills the list, and the context also supplies the list width and the row's
 * description. Mouse-up or Enter commits the selection. The commit closes the menu, checks the
 * context's Executing handlers and then hands the selected count to the context. A pendant copy
 * sends its commit to the command it was cloned from.
 */
namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using Nevron.Utility;
	using Nevron.UI;

	#region NListBoxCommand

	/// <summary>
	/// A command that shows a multi-select list in its popup.
	/// </summary>
	public sealed class NListBoxCommand : NCommand
	{
		#region Fields
		/// <summary>
		/// This list is the control hosted by m_ListHost. Its selection drives the text row and the
		/// commit.
		/// </summary>
		internal		NPopupListBox				m_List;
		internal		NControlHostCommand			m_ListHost;
		/// <summary>
		/// This text row sits under the list. It shows the description and the number of selected
		/// items.
		/// </summary>
		internal		NCommand					m_DummyComm;
		#endregion

		#region Constructor
		public NListBoxCommand()
		{
			m_List = new NPopupListBox();
			m_List.MouseUp += new MouseEventHandler(OnListMouseUp);
			m_List.SelectedIndexChanged += new EventHandler(OnSelectionChanged);
			m_List.DrawMode = DrawMode.Normal;
			m_List.Border.Style = BorderStyle3D.None;

			m_ListHost = new NControlHostCommand();
			m_ListHost.m_bMeasureOnPopup = true;
			m_ListHost.m_bCheckable = true;
			// The preferred size of 200 is overridden each time the popup measures, because
			// OnHostListMeasure sets the list size itself.
			m_ListHost.Measure += new MeasureCommandEventHandler(OnHostListMeasure);
			m_ListHost.m_Properties.m_bFocusable = false;
			m_ListHost.m_Properties.m_bHighlighting = false;
			m_ListHost.m_iPrefferedWidth = 200;
			m_ListHost.m_iPrefferedHeight = 200;
			m_ListHost.SetControl(m_List);
			m_arrCommands.Add(m_ListHost);
			
			m_DummyComm = new NCommand();
			m_DummyComm.m_bMeasureOnPopup = true;
			m_DummyComm.Measure += new MeasureCommandEventHandler(OnDummyMeasure);
			m_DummyComm.m_Properties.m_bImmediateAction = true;
			m_DummyComm.m_Properties.m_bFocusable = false;
			m_DummyComm.m_Properties.m_bHighlighting = false;
			m_arrCommands.Add(m_DummyComm);
		}
		#endregion

		#region Overridden
		/// <summary>
		/// Marks the clone as a pendant and links it back to this command, so that its commits go
		/// to this command's context.
		/// </summary>
		protected internal override NCommand CloneForPendant(NCommand from)
		{
			NListBoxCommand cli = this.Clone() as NListBoxCommand;
			cli.m_State.m_bIsPendant = true;
			cli.m_Properties.m_From = from;

			return cli;
		}
		public override NSerializationData GetSerializationData()
		{
			NListBoxCommandData serialData = new NListBoxCommandData();
			serialData.Command = this;
			return serialData;
		}
		/// <summary>
		/// The new instance builds its own list, host and text row. The context is assigned
		/// directly, so the context's command list does not include the clone.
		/// </summary>
		public override object Clone()
		{
			NListBoxCommand cli = new NListBoxCommand();
			cli.m_Properties.Copy(m_Properties);
			cli.m_Context = m_Context;

			return cli;
		}

		/// <summary>
		/// Clears and refills the list each time the menu is built, so items from an earlier popup
		/// never remain.
		/// </summary>
		protected internal override NMenuWindow CreateMenu()
		{
			NMenuWindow menu = base.CreateMenu();
			menu.m_lifHook.KeyDown += new KeyEventHandler(OnMenuKeyDown);
			PopulateList();
			menu.m_Origin.m_bAlignToMonitor = false;
			menu.m_Origin.m_bCenterOnParent = false;
			return menu;
		}
		/// <summary>
		/// Preselects the first item, so the text row starts at one action whenever the list has
		/// items.
		/// </summary>
		protected internal override void ShowMenu(bool animate)
		{
			base.ShowMenu (animate);
			if(m_List.Items.Count > 0)
				m_List.SetSelected(0, true);
		}
		#endregion

		#region Helpers
		private void PopulateList()
		{
			m_List.Items.Clear();
			NListBoxCommandContext cont = m_Context as NListBoxCommandContext;
			if(cont == null)
				return;
			cont.PopulateList(m_List);
		}
		private int QueryListWidth()
		{
			NListBoxCommandContext cont = m_Context as NListBoxCommandContext;
			if(cont == null)
				return m_ListHost.m_iPrefferedWidth;

			return cont.QueryListWidth(m_List);
		}
		/// <summary>
		/// Gives "Undo" when there is no list box context or when the context returns null.
		/// </summary>
		private string QueryDescription()
		{
			NListBoxCommandContext cont = m_Context as NListBoxCommandContext;
			if(cont == null)
				return "Undo";

			string desc = cont.QueryDescription(m_List);
			if(desc == null)
				return "Undo";

			return desc;
		}
		private void OnSelectionCommited(int selectionCount)
		{
			if(m_State.m_bIsPendant)
			{
				NListBoxCommand mine = m_Properties.m_From as NListBoxCommand;
				if(mine != null)
					mine.OnSelectionCommited(selectionCount);
				return;
			}
			
			NListBoxCommandContext cont = m_Context as NListBoxCommandContext;
			if(cont == null)
				return;

			cont.OnSelectionCommited(selectionCount);
		}
		/// <summary>
		/// The selected count is read before the menu loop exits. A cancel from Executing stops the
		/// commit, and with nothing selected the context is not called.
		/// </summary>
		internal void OnCommitSelection()
		{
			if(m_Parent == null)
				return;
			NCommandParent topParent = TopLevelParent;
			if((topParent is INHookProvider) == false)
				return;
			int iSelectionCount = m_List.SelectedIndices.Count;
			((INHookProvider)topParent).ExitLoop();

			if(m_Context != null)
			{
				CommandContextCancelEventArgs e = new CommandContextCancelEventArgs(m_Context);
				m_Context.OnExecuting(e);
				if(e.Cancel)
					return;
			}

			if(iSelectionCount > 0)
				this.OnSelectionCommited(iSelectionCount);
		}
		#endregion

		#region NCommand Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override NCommandCollection Commands
		{
			get
			{
				throw new ArgumentException("You do not have access to the command collection of the predefined NListBoxCommand!");
			}
		}
		#endregion

		#region Event Handlers
		/// <summary>
		/// The row is as wide as the list and always 24 pixels high.
		/// </summary>
		private void OnDummyMeasure(object sender, MeasureCommandEventArgs e)
		{
			e.m_Size.Width = m_List.Width;
			e.m_Size.Height = 24;
			e.m_EventSize = e.m_Size;
		}
		/// <summary>
		/// Width is at least 150, so the default context, which returns 0, gives 150. Height is 14
		/// per item, capped at 150. For example, 5 items give 70 and 20 items give 150.
		/// </summary>
		private void OnHostListMeasure(object sender, MeasureCommandEventArgs e)
		{
			int iWidth = Math.Max(150, QueryListWidth());
			int iHeight = m_List.Items.Count * 14;

			iHeight = Math.Min(150, iHeight);

			Size size = new Size(iWidth, iHeight);

			m_List.Size = size;
			e.m_Size = m_List.Size;
		}
		/// <summary>
		/// The selection is kept as a run from the top, and iCurr is its last index. Down extends
		/// the run, or selects item 0 when nothing is selected. Up drops the last item and scrolls
		/// when that item is the top row. PageDown stops at the last item: iCurr 3 with a page of
		/// 10 and 8 items selects up to 7. Any exception thrown inside is ignored.
		/// </summary>
		private void OnMenuKeyDown(object sender, KeyEventArgs e)
		{
			int iSelectionCount = m_List.SelectedIndices.Count, iCurr = 0, iMove = 0;

			// read defaults
			if(iSelectionCount > 0)
				iCurr = m_List.SelectedIndices[iSelectionCount - 1];

			int iPageItems = m_List.m_iPageSize; 
			int iTopIndex = m_List.TopIndex; 

			try
			{
				switch(e.KeyCode)
				{
					case Keys.Down :
					{
						if(iCurr + 1 < m_List.Items.Count)
						{
							if(iSelectionCount == 0)
								m_List.SetSelected(iCurr, true);
							else
								m_List.SetSelected(iCurr + 1, true);
						}
						e.Handled = true;
						break;
					}
					case Keys.Up :
					{
						if(iCurr > 0)
						{
							m_List.SetSelected(iCurr, false);
							if(iCurr == iTopIndex)
								m_List.TopIndex --;
						}
						e.Handled = true;
						break;
					}
					case Keys.PageDown :
					{
						iMove = Math.Min(iCurr + iPageItems, m_List.Items.Count - 1);
						m_List.SelectWithUpdate(iCurr, iMove);
						e.Handled = true;
						break;
					}
					case Keys.PageUp :
					{
						iCurr = Math.Max(0, iCurr - iPageItems);

						m_List.FillSelection(iCurr + 1, Math.Min(iCurr + iPageItems, m_List.Items.Count - 1));
						m_List.TopIndex = Math.Max(0, iCurr);

						e.Handled = true;
						break;
					}
					case Keys.Enter :
					{
						OnCommitSelection();
						break;
					}
					case Keys.Right :
					{
						break;
					}
						
				}
			}
			catch
			{
			}
			
		}
		private void OnListMouseUp(object sender, MouseEventArgs e)
		{
			OnCommitSelection();
		}
		/// <summary>
		/// Builds text such as "Undo 3 Actions". The row is repainted only while it is shown in a
		/// parent.
		/// </summary>
		private void OnSelectionChanged(object sender, EventArgs e)
		{
			m_DummyComm.Properties.m_sText = QueryDescription() + " " + m_List.SelectedIndices.Count + " Actions";
			if(m_DummyComm.m_Parent != null)
				m_DummyComm.m_Parent.Invalidate(m_DummyComm.m_State.m_Bounds);
		}
		#endregion
	}
	#endregion
}
