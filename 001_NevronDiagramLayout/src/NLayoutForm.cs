/*
 * A modal property-grid dialog that edits a layout object and runs it on a fixed node list. The
 * constructor stores the layout and the nodes. On load, the grid is bound to the layout, and Apply
 * is enabled only while at least one node passes the layout's filter; this is rechecked after each
 * property edit. Apply and OK both run Layout on the stored nodes and refresh the document's views
 * when the layout has a document. Cancel closes with Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Nevron.Dom;
using Nevron.Utility;
using Nevron.Editors;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Summary description for NLayoutForm.
	/// </summary>
	internal class NLayoutForm : System.Windows.Forms.Form
	{
		// --------------------------------------------------------------------
		#region Constructors And Destructor
		public NLayoutForm(NLayout layout, NNodeList nodes)
		{
			// The controls are built before the fields are set, which works because the Load
			// handler that reads the fields fires only when the form is shown.
			InitializeComponent();

			this.m_Layout = layout;
			this.m_Nodes = nodes;
		}
		#endregion
		// --------------------------------------------------------------------

		// --------------------------------------------------------------------
		#region Public Fields
		public NLayout m_Layout;
		public NNodeList m_Nodes;
		#endregion
		// --------------------------------------------------------------------
		private NButton CancelBtn;
		private System.Windows.Forms.PropertyGrid PropertyGrid;
		private NButton OKBtn;
		private NButton ApplyButton;
		private System.ComponentModel.Container components = null;

		// --------------------------------------------------------------------
		#region Disposal
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				// The designer container is disposed only on explicit disposal, not during
				// finalization.
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion
		// --------------------------------------------------------------------

		// --------------------------------------------------------------------
		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(NLayoutForm));
			this.CancelBtn = new NButton();
			this.OKBtn = new NButton();
			this.ApplyButton = new NButton();
			this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
			this.SuspendLayout();
			// 
			// CancelBtn
			// 
			this.CancelBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.CancelBtn.Location = new System.Drawing.Point(480, 368);
			this.CancelBtn.Name = "CancelBtn";
			this.CancelBtn.TabIndex = 36;
			this.CancelBtn.Text = "Cancel";
			// 
			// OKBtn
			// 
			this.OKBtn.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.OKBtn.Location = new System.Drawing.Point(400, 368);
			this.OKBtn.Name = "OKBtn";
			this.OKBtn.TabIndex = 35;
			this.OKBtn.Text = "OK";
			this.OKBtn.Click += new System.EventHandler(this.OKBtn_Click);
			// 
			// ApplyButton
			// 
			this.ApplyButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.ApplyButton.Location = new System.Drawing.Point(304, 368);
			this.ApplyButton.Name = "ApplyButton";
			this.ApplyButton.Size = new System.Drawing.Size(88, 24);
			this.ApplyButton.TabIndex = 34;
			this.ApplyButton.Text = "Apply";
			this.ApplyButton.Click += new System.EventHandler(this.ApplyButton_Click);
			// 
			// PropertyGrid
			// 
			this.PropertyGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.PropertyGrid.CommandsBackColor = System.Drawing.Color.FromArgb(((System.Byte)(226)), ((System.Byte)(231)), ((System.Byte)(191)));
			this.PropertyGrid.CommandsVisibleIfAvailable = true;
			this.PropertyGrid.LargeButtons = false;
			this.PropertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.PropertyGrid.Location = new System.Drawing.Point(0, 0);
			this.PropertyGrid.Name = "PropertyGrid";
			this.PropertyGrid.Size = new System.Drawing.Size(560, 352);
			this.PropertyGrid.TabIndex = 37;
			this.PropertyGrid.Text = "PropertyGrid";
			this.PropertyGrid.ViewBackColor = System.Drawing.SystemColors.Window;
			this.PropertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
			this.PropertyGrid.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.OnPropertyValueChanged);
			// 
			// NLayoutForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(560, 397);
			this.Controls.Add(this.PropertyGrid);
			this.Controls.Add(this.CancelBtn);
			this.Controls.Add(this.OKBtn);
			this.Controls.Add(this.ApplyButton);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "NLayoutForm";
			this.ShowInTaskbar = false;
			this.Text = "NLayoutForm";
			this.Load += new System.EventHandler(this.NLayoutForm_Load);
			this.ResumeLayout(false);

		}
		#endregion
		// --------------------------------------------------------------------

		// --------------------------------------------------------------------
		#region Event handling 
		private void NLayoutForm_Load(object sender, System.EventArgs e)
		{
			Nevron.UI.WinForm.Controls.NUIManager.ApplyPalette(this);

			this.PropertyGrid.SelectedObject = this.m_Layout;
			// If no node matches the filter, for example when the list is empty, Apply starts
			// disabled; OK stays enabled either way.
			this.ApplyButton.Enabled = this.m_Nodes.FilterCount(this.m_Layout.GetLayoutFilter()) != 0;
		}

		private void OnPropertyValueChanged(object s, System.Windows.Forms.PropertyValueChangedEventArgs e)
		{
			// Editing a property can change which nodes the filter matches, so the check is
			// repeated here.
			this.ApplyButton.Enabled = this.m_Nodes.FilterCount(this.m_Layout.GetLayoutFilter()) != 0;
		}

		private void ApplyButton_Click(object sender, System.EventArgs e)
		{
			m_Layout.Layout(this.m_Nodes);
			// Apply ignores Layout's result, and it skips the refresh when the layout has no
			// document.
			if (m_Layout.m_Document != null)
				this.m_Layout.m_Document.SmartRefreshAllViews();
		}

		private void OKBtn_Click(object sender, System.EventArgs e)
		{
			// OK applies the layout as Apply does; a layout that does not complete is not reported
			// as OK.
			if (!m_Layout.Layout(this.m_Nodes))
				this.DialogResult = DialogResult.Abort;
			else if (m_Layout.m_Document != null)
				this.m_Layout.m_Document.SmartRefreshAllViews();
		}
		#endregion
		// --------------------------------------------------------------------
	}
}
