using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region INPropertyPageProvider
	/// <summary>
	/// An object that gives a property page to edit it.
	/// </summary>
	public interface INPropertyPageProvider
	{
		/// <summary>
		/// Gets a new page that edits the object, or null when it has none.
		/// </summary>
		NPropertyPage PropertyPage { get; }
	}
	#endregion

	#region NPropertyPage
	/// <summary>
	/// A page that edits an object, shown inside an NDialogWindow or the customize editor. Its
	/// content is loaded when the page is first shown.
	/// </summary>
	[ToolboxItem(false)]
	public class NPropertyPage : UserControl
	{
		#region Constructors
		/// <summary>
		/// Creates an empty page.
		/// </summary>
		public NPropertyPage()
		{
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			Size = new Size(360, 320);
			m_sDescription = string.Empty;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets whether the page lets the background of its parent show through.
		/// </summary>
		[DefaultValue(false)]
		public bool TransparentBackground
		{
			get { return m_bTransparentBackground; }
			set
			{
				m_bTransparentBackground = value;
				BackColor = value ? Color.Transparent : SystemColors.Control;
			}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Shows the object in a property grid that fills the page; null clears the grid.
		/// </summary>
		public void EditObject(object obj)
		{
			if (m_Grid == null)
			{
				m_Grid = new PropertyGrid();
				m_Grid.Dock = DockStyle.Fill;
				m_Grid.ToolbarVisible = false;
				Controls.Add(m_Grid);
			}
			m_Grid.SelectedObject = obj;
		}
		#endregion

		#region Protected Methods
		/// <summary>
		/// Fills the page; runs when the page is first shown.
		/// </summary>
		protected internal virtual void LoadContent()
		{
		}
		/// <summary>
		/// Gives the controls of the page the specified palette.
		/// </summary>
		protected virtual void OnSelectionChanged(NPalette palette)
		{
			if (palette != null)
				NUIManager.UpdateChildControls(this, palette);
		}
		/// <summary>
		/// Loads the content of the page.
		/// </summary>
		protected override void OnLoad(EventArgs e)
		{
			LoadContent();
			base.OnLoad(e);
		}
		#endregion

		#region Fields
		internal string m_sDescription;
		internal bool m_bTransparentBackground;
		internal PropertyGrid m_Grid;
		#endregion
	}
	#endregion

	#region NDialogWindow
	/// <summary>
	/// A modal OK / Cancel dialog around one property page.
	/// </summary>
	[ToolboxItem(false)]
	public class NDialogWindow : Form
	{
		#region Constructors
		/// <summary>
		/// Creates the dialog around the specified page.
		/// </summary>
		public NDialogWindow(NPropertyPage page)
		{
			m_Page = page;

			m_OkButton = new NButton();
			m_OkButton.Text = "OK";
			m_OkButton.DialogResult = DialogResult.OK;
			m_OkButton.Size = new Size(80, 25);
			m_OkButton.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;

			m_CancelButton = new NButton();
			m_CancelButton.Text = "Cancel";
			m_CancelButton.DialogResult = DialogResult.Cancel;
			m_CancelButton.Size = new Size(80, 25);
			m_CancelButton.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;

			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Size = new Size(page.Width, 37);
			m_OkButton.Location = new Point(page.Width - 172, 6);
			m_CancelButton.Location = new Point(page.Width - 86, 6);
			buttons.Controls.Add(m_OkButton);
			buttons.Controls.Add(m_CancelButton);

			page.Dock = DockStyle.Fill;
			ClientSize = new Size(page.Width, page.Height + buttons.Height);
			Controls.Add(page);
			Controls.Add(buttons);

			Text = page.m_sDescription;
			FormBorderStyle = FormBorderStyle.Sizable;
			StartPosition = FormStartPosition.CenterParent;
			ShowInTaskbar = false;
			MinimizeBox = false;
			MaximizeBox = false;
			AcceptButton = m_OkButton;
			CancelButton = m_CancelButton;
		}
		#endregion

		#region Fields
		internal NPropertyPage m_Page;
		internal NButton m_OkButton;
		internal NButton m_CancelButton;
		#endregion
	}
	#endregion
}
