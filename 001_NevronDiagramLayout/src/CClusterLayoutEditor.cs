/*
 * A modal WinForms dialog that edits an object in a property grid, with OK and Cancel buttons. The
 * caller sets m_ObjectIn before showing it. On Load the form picks the object to edit: a clone
 * when editCopy is true and the input is ICloneable, otherwise the input itself. That object is
 * exposed as m_ObjectOut, and the buttons close the dialog with DialogResult OK or Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Modal editor of a cluster layout: a property grid on the edited object with OK and Cancel.
	/// </summary>
	internal class CClusterLayoutEditor : System.Windows.Forms.Form
	{
		// --------------------------------------------------------------------
		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="editCopy">true to edit a copy of the input object, so that Cancel leaves it unchanged</param>
		public CClusterLayoutEditor(bool editCopy)
		{
			this.m_EditCopy = editCopy;
			this.InitializeComponent();
		}
		#endregion
		// --------------------------------------------------------------------

		// --------------------------------------------------------------------
		#region Public Fields
		/// <summary>
		/// The object to edit, set before the dialog is shown
		/// </summary>
		public object m_ObjectIn;
		/// <summary>
		/// The edited object
		/// </summary>
		public object m_ObjectOut;
		#endregion
		// --------------------------------------------------------------------

		private bool m_EditCopy;
		private PropertyGrid PropertyGrid;
		private NButton OKBtn;
		private NButton CancelBtn;

		// --------------------------------------------------------------------
		#region Implementation
		private void InitializeComponent()
		{
			this.PropertyGrid = new PropertyGrid();
			this.OKBtn = new NButton();
			this.CancelBtn = new NButton();
			this.SuspendLayout();

			this.PropertyGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.PropertyGrid.Location = new Point(0, 0);
			this.PropertyGrid.Name = "PropertyGrid";
			this.PropertyGrid.Size = new Size(400, 320);
			this.PropertyGrid.TabIndex = 0;

			this.OKBtn.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.OKBtn.DialogResult = DialogResult.OK;
			this.OKBtn.Location = new Point(240, 332);
			this.OKBtn.Name = "OKBtn";
			this.OKBtn.Size = new Size(72, 24);
			this.OKBtn.TabIndex = 1;
			this.OKBtn.Text = "OK";

			this.CancelBtn.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.CancelBtn.DialogResult = DialogResult.Cancel;
			this.CancelBtn.Location = new Point(320, 332);
			this.CancelBtn.Name = "CancelBtn";
			this.CancelBtn.Size = new Size(72, 24);
			this.CancelBtn.TabIndex = 2;
			this.CancelBtn.Text = "Cancel";

			this.ClientSize = new Size(400, 364);
			this.Controls.Add(this.PropertyGrid);
			this.Controls.Add(this.OKBtn);
			this.Controls.Add(this.CancelBtn);
			this.ShowInTaskbar = false;
			this.Load += new EventHandler(this.CClusterLayoutEditor_Load);
			this.ResumeLayout(false);
		}

		private void CClusterLayoutEditor_Load(object sender, EventArgs e)
		{
			NUIManager.ApplyPalette(this);

			ICloneable cloneable = this.m_ObjectIn as ICloneable;
			// If the input is not ICloneable, editCopy is ignored and the grid edits m_ObjectIn
			// directly, so Cancel cannot undo those changes.
			this.m_ObjectOut = this.m_EditCopy && cloneable != null ? cloneable.Clone() : this.m_ObjectIn;
			// The grid is bound after the choice above, so it edits exactly the object that
			// m_ObjectOut holds.
			this.PropertyGrid.SelectedObject = this.m_ObjectOut;
		}
		#endregion
		// --------------------------------------------------------------------
	}
}
