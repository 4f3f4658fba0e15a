/*
 * A property page that lists the toolbars of a docking toolbar collection, each with a check box
 * tied to its Visible, and offers New, Rename, Delete and Reset buttons. LoadContent fills the
 * list, loads the image strip and gives three buttons their images. Selection enables Rename and
 * Delete from each toolbar's AllowRename and AllowDelete flags. In design mode the collection
 * constructor subscribes to component change notifications so the list repaints when a toolbar
 * changes, and Dispose unsubscribes under the same test. New and Delete rebuild the whole list,
 * while Rename only repaints it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace Nevron.UI.WinForm.Controls
{
	#region NToolbarCollectionPropertyPage
	[ToolboxItem(false)]
	public class NToolbarCollectionPropertyPage : NPropertyPage
	{
		#region Constructors
		public NToolbarCollectionPropertyPage()
		{
			InitializeComponent();
			TransparentBackground = true;
		}

		public NToolbarCollectionPropertyPage(NDockingToolbarCollection coll):this()
		{
			m_Collection = coll;
			m_sDescription = "Edit Toolbars";
			// Outside design mode the change service is never asked for, so no handler is
			// attached; Dispose checks the same condition before detaching.
			if(!coll.m_Bar.IsDesignMode)
				return;
			IComponentChangeService service = coll.m_Bar.GetServiceInternal(typeof(IComponentChangeService)) as IComponentChangeService;
			service.ComponentChanged += new ComponentChangedEventHandler(this.OnComponentChanged);
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Wraps dispose.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			//clean up any resources being used
			if (disposing)
			{
				if(components!=null)
				{
					components.Dispose();
				}
				//removes  the event handler
				if(m_Collection!=null && m_Collection.m_Bar.IsDesignMode)
				{
					IComponentChangeService service = m_Collection.m_Bar.GetServiceInternal(typeof(IComponentChangeService)) as IComponentChangeService;
					// A new delegate can remove the earlier one because delegate equality compares
					// target and method, so it matches the handler added in the constructor.
					service.ComponentChanged -= new ComponentChangedEventHandler(this.OnComponentChanged);
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Inits the component.
		/// </summary>
		internal void InitializeComponent()
		{
			this.m_ListBox = new Nevron.UI.WinForm.Controls.NListBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.m_NewButton = new Nevron.UI.WinForm.Controls.NButton();
			this.m_RenameButton = new Nevron.UI.WinForm.Controls.NButton();
			this.m_DeleteButton = new Nevron.UI.WinForm.Controls.NButton();
			this.m_ResetButton = new Nevron.UI.WinForm.Controls.NButton();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_ListBox
			// 
			this.m_ListBox.CheckBoxes = true;
			this.m_ListBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_ListBox.Location = new System.Drawing.Point(5, 5);
			this.m_ListBox.Name = "m_ListBox";
			this.m_ListBox.Size = new System.Drawing.Size(238, 304);
			this.m_ListBox.Sorted = true;
			this.m_ListBox.TabIndex = 0;
			this.m_ListBox.SelectedIndexChanged += new System.EventHandler(this.OnSelectionChanged);
			this.m_ListBox.CheckedChanged += new Nevron.UI.WinForm.Controls.NListBoxItemCheckedEventHandler(this.OnItemChecked);
			this.m_ListBox.Items.AddRange(new Nevron.UI.WinForm.Controls.NListBoxItem[] {
																							});
			
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.m_ListBox);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
			this.panel1.DockPadding.All = 5;
			this.panel1.Location = new System.Drawing.Point(2, 2);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(248, 324);
			this.panel1.TabIndex = 4;
			// 
			// m_NewButton
			// 
			this.m_NewButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.m_NewButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_NewButton.Location = new System.Drawing.Point(256, 7);
			this.m_NewButton.Name = "m_NewButton";
			this.m_NewButton.Size = new System.Drawing.Size(104, 27);
			this.m_NewButton.TabIndex = 0;
			this.m_NewButton.Text = "&New...";
			this.m_NewButton.Click += new System.EventHandler(this.OnNew);
			// 
			// m_RenameButton
			// 
			this.m_RenameButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.m_RenameButton.Enabled = false;
			this.m_RenameButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_RenameButton.Location = new System.Drawing.Point(256, 41);
			this.m_RenameButton.Name = "m_RenameButton";
			this.m_RenameButton.Size = new System.Drawing.Size(104, 27);
			this.m_RenameButton.TabIndex = 1;
			this.m_RenameButton.Text = "&Rename";
			this.m_RenameButton.Click += new System.EventHandler(this.OnRename);
			// 
			// m_DeleteButton
			// 
			this.m_DeleteButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.m_DeleteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_DeleteButton.Location = new System.Drawing.Point(256, 75);
			this.m_DeleteButton.Name = "m_DeleteButton";
			this.m_DeleteButton.Size = new System.Drawing.Size(104, 27);
			this.m_DeleteButton.TabIndex = 2;
			this.m_DeleteButton.Text = "&Delete";
			this.m_DeleteButton.Click += new System.EventHandler(this.OnDelete);
			// 
			// m_ResetButton
			// 
			this.m_ResetButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.m_ResetButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_ResetButton.Location = new System.Drawing.Point(256, 109);
			this.m_ResetButton.Name = "m_ResetButton";
			this.m_ResetButton.Size = new System.Drawing.Size(104, 27);
			this.m_ResetButton.TabIndex = 3;
			this.m_ResetButton.Text = "Re&set...";
			this.m_ResetButton.Click += new System.EventHandler(this.OnReset);
			// 
			// NToolbarCollectionPropertyPage
			// 
			this.Controls.Add(this.m_ResetButton);
			this.Controls.Add(this.m_DeleteButton);
			this.Controls.Add(this.m_RenameButton);
			this.Controls.Add(this.m_NewButton);
			this.Controls.Add(this.panel1);
			this.DockPadding.All = 2;
			this.Name = "NToolbarCollectionPropertyPage";
			this.Size = new System.Drawing.Size(368, 328);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		protected internal override void LoadContent()
		{
			FillList();
			LoadImages();
			m_NewButton.ImageList		= m_ImageList;
			m_NewButton.ImageIndex		= 0;
			m_RenameButton.ImageList	= m_ImageList;
			// Each index picks a 16x16 tile from the Toolbars bitmap strip; FillList gives every
			// list item index 2.
			m_RenameButton.ImageIndex	= 3;
			m_DeleteButton.ImageList	= m_ImageList;
			m_DeleteButton.ImageIndex	= 1;
			OnCallBackActionSelectionChanged(null,null);
		}

		#region Implementation
		internal void FillList()
		{
			m_ListBox.ImageList = m_ImageList;
			// With an empty collection the editing buttons are disabled and nothing gets selected,
			// so OnSelectionChanged does not turn Rename or Delete back on.
			if(m_Collection.Count == 0)
			{
				m_DeleteButton.Enabled = false;
				m_RenameButton.Enabled = false;
				m_ResetButton.Enabled = false;
				return;
			}
			for(int i=0 ; i<m_Collection.Count ; i++)
			{
				NToolbar bar				= m_Collection[i];
				NListBoxItem item			= new NListBoxItem(bar);
				item.ImageIndex				= 2;
				item.Checked				= bar.Visible;
				m_ListBox.Items.Add(item);
			}
			// Selects the first listed item so that Rename, Delete and Reset have a toolbar to act
			// on at once.
			m_ListBox.SelectedIndex = 0;
		}

		internal void RefreshList()
		{
			m_ListBox.Items.Clear();
			FillList();
		}

		internal void LoadImages()
		{
			string sResource = "Nevron.UI.WinForm.Controls.Resources.Toolbars.bmp";
			// Silver is passed as the color key for the 16x16 tiles.
			m_ImageList = NResourceHelper.ImageListFromBitmap(typeof(NToolbarCollectionPropertyPage),new System.Drawing.Size(16,16),System.Drawing.Color.Silver,sResource);
		}

		internal void OnItemChecked(object sender, NListBoxItemCheckEventArgs e)
		{
			NDockingToolbar toolbar = e.Item.Object as NDockingToolbar;
			// A toolbar whose WasLoaded is false cannot be hidden here: the check is forced back
			// on and its Visible is left as it was.
			if(!toolbar.WasLoaded)
			{
				e.Checked = true;
				return;
			}
			toolbar.Visible = e.Checked;
		}

		internal void OnCallBackActionSelectionChanged(object sender, EventArgs e)
		{
			OnSelectionChanged(m_Collection.m_Bar.m_Palette);
		}

		private void OnComponentChanged(object sender,ComponentChangedEventArgs e)
		{
			if(!(e.Component is NToolbar))
				return;
			m_ListBox.Refresh();
		}

		private void OnNew(object sender, EventArgs e)
		{
			NewToolbar dlg = new NewToolbar(m_Collection);
			dlg.ShowDialog();
			// Only an OK result rebuilds the list, because that is the case in which the dialog
			// may have added a toolbar to m_Collection.
			if(dlg.DialogResult == DialogResult.OK)
			{	
				RefreshList();
			}
			dlg.Dispose();
		}

		private void OnSelectionChanged(object sender, EventArgs e)
		{
			NListBoxItem item = m_ListBox.SelectedItem as NListBoxItem;
			if(item == null)
				return;
			NDockingToolbar toolbar = item.Object as NDockingToolbar;
			m_DeleteButton.Enabled = toolbar.AllowDelete;
			m_RenameButton.Enabled = toolbar.AllowRename;
		}

		private void OnRename(object sender, EventArgs e)
		{
			NListBoxItem item = m_ListBox.SelectedItem as NListBoxItem;
			if(item == null)
				return;
			NToolbar bar = item.Object as NToolbar;
			RenameBar dlg = new RenameBar(bar);
			dlg.StartPosition = FormStartPosition.CenterParent;
			dlg.ShowDialog(this.FindForm());
			if(dlg.DialogResult == DialogResult.OK)
			{	
				m_ListBox.Refresh();
			}
			dlg.Dispose();
		}

		private void OnDelete(object sender, EventArgs e)
		{
			NListBoxItem item = m_ListBox.SelectedItem as NListBoxItem;
			if(item == null)
				return;
			NDockingToolbar toolbar = item.Object as NDockingToolbar;
			DialogResult res = MessageBox.Show("Are you sure you want to delete the \""+toolbar.Text+"\" toolbar?","Nevron CommandBars",MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);
			// With YesNoCancel, both No and Cancel leave the toolbar in place; only Yes removes it
			// and rebuilds the list.
			if(res != DialogResult.Yes)
				return;	
			m_Collection.Remove(toolbar);		
			RefreshList();
		}

		private void OnReset(object sender, EventArgs e)
		{
			NListBoxItem item = m_ListBox.SelectedItem as NListBoxItem;
			if(item == null)
				return;
			NToolbar toolbar = item.Object as NToolbar;
			toolbar.Reset(true);
		}
		#endregion

		#region Public members
		[NonSerialized]
		internal NDockingToolbarCollection m_Collection;
		[NonSerialized]
		internal NListBox			m_ListBox;
		private System.Windows.Forms.Panel panel1;
		private NButton m_NewButton;
		private NButton m_RenameButton;
		private NButton m_DeleteButton;
		private NButton m_ResetButton;

		[NonSerialized]
		internal ImageList m_ImageList;
		/// <summary>
		/// Nothing in InitializeComponent assigns this container, so Dispose checks it for null
		/// before disposing it.
		/// </summary>
		internal System.ComponentModel.Container components = null;

		#endregion
	}
	#endregion
}
