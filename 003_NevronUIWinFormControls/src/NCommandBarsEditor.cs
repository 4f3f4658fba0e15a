using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandBarsEditorConfig
	/// <summary>
	/// Which optional parts of the options page the customize editor of a command bars manager
	/// shows.
	/// </summary>
	public class NCommandBarsEditorConfig
	{
		/// <summary>
		/// Creates a configuration that shows every part.
		/// </summary>
		public NCommandBarsEditorConfig()
		{
			m_bShowMenuOptions = true;
			m_bShowCommandSettings = true;
			m_bShowTooltips = true;
		}
		/// <summary>Whether the menu options button shows.</summary>
		internal bool m_bShowMenuOptions;
		/// <summary>Whether the command settings button shows.</summary>
		internal bool m_bShowCommandSettings;
		/// <summary>Whether the tooltips check box shows.</summary>
		internal bool m_bShowTooltips;
	}
	#endregion

	#region NCommandBarsEditorForm (customize editor)
	/// <summary>
	/// The modeless customize editor of a command bars manager: a toolbars page, a commands page
	/// whose commands are dragged onto the bars, an options page, and the properties of the command
	/// clicked on a bar. Closing it ends the customization.
	/// </summary>
	internal class NCommandBarsEditorForm : Form
	{
		#region Constructors
		internal NCommandBarsEditorForm(NCommandBarsManager manager)
		{
			m_Manager = manager;
			Text = "Customize";
			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new Size(620, 400);

			m_EditorTabs = new TabControl();
			m_EditorTabs.Dock = DockStyle.Fill;

			TabPage page = new TabPage("Toolbars");
			m_ToolbarsPage = new NToolbarCollectionPropertyPage(manager.m_Toolbars);
			m_ToolbarsPage.Dock = DockStyle.Fill;
			page.Controls.Add(m_ToolbarsPage);
			m_EditorTabs.TabPages.Add(page);

			page = new TabPage("Commands");
			m_Commands = new ListBox();
			m_Commands.Dock = DockStyle.Fill;
			foreach (NCommandContext context in manager.m_CommandManager.GetEditorBrowsableContexts())
				m_Commands.Items.Add(context);
			m_Commands.MouseDown += new MouseEventHandler(OnCommandMouseDown);
			page.Controls.Add(m_Commands);
			m_EditorTabs.TabPages.Add(page);

			page = new TabPage("Options");
			m_MenuOptionsButton = CreateButton("&Menu options...", 10, new EventHandler(OnMenuOptions));
			m_CommandSettingsButton = CreateButton("&Command settings...", 45, new EventHandler(OnCommandSettings));
			m_ShowTooltipsCheck = new CheckBox();
			m_ShowTooltipsCheck.Text = "Show &tooltips on toolbars";
			m_ShowTooltipsCheck.Bounds = new Rectangle(10, 82, 250, 24);
			m_ShowTooltipsCheck.Checked = manager.m_Toolbars.Count == 0 || manager.m_Toolbars[0].ShowTooltips;
			m_ShowTooltipsCheck.CheckedChanged += new EventHandler(OnShowTooltips);
			page.Controls.Add(m_MenuOptionsButton);
			page.Controls.Add(m_CommandSettingsButton);
			page.Controls.Add(m_ShowTooltipsCheck);
			m_EditorTabs.TabPages.Add(page);

			m_PropertyPage = new NPropertyPage();
			m_PropertyPage.Dock = DockStyle.Right;
			m_PropertyPage.Width = 230;
			m_PropertyPage.EditObject(null);

			NButton close = new NButton();
			close.Text = "Close";
			close.Size = new Size(80, 25);
			close.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
			close.Location = new Point(ClientSize.Width - 88, 6);
			close.Click += delegate { Close(); };
			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Size = new Size(ClientSize.Width, 37);
			buttons.Controls.Add(close);

			Controls.Add(m_EditorTabs);
			Controls.Add(m_PropertyPage);
			Controls.Add(buttons);
			NUIManager.ApplyPalette(this, manager.m_Palette);
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Ends the customization: the bars stop accepting drops and the manager's message filter
		/// is removed.
		/// </summary>
		protected override void OnClosed(EventArgs e)
		{
			NCommandBarsManager.m_bCustomizing = false;
			m_Manager.m_bCustomize = false;
			for (int i = 0; i < m_Manager.m_Toolbars.Count; i++)
				m_Manager.m_Toolbars[i].AllowDrop = false;
			m_Manager.m_argMessageFilter.RemoveFilter();
			m_Manager.HideFocus();
			m_Manager.m_wndEditorForm = null;
			base.OnClosed(e);
		}
		#endregion

		#region Implementation
		private NButton CreateButton(string text, int top, EventHandler click)
		{
			NButton button = new NButton();
			button.Text = text;
			button.Bounds = new Rectangle(10, top, 160, 27);
			button.Click += click;
			return button;
		}

		private void OnCommandMouseDown(object sender, MouseEventArgs e)
		{
			int index = m_Commands.IndexFromPoint(e.Location);
			if (e.Button != MouseButtons.Left || index < 0)
				return;
			// The bar the context is dropped on creates its command from it.
			m_Commands.DoDragDrop(m_Commands.Items[index], DragDropEffects.Copy | DragDropEffects.Move);
		}

		private void OnMenuOptions(object sender, EventArgs e)
		{
			NUIManager.Instance.ShowEditor(m_Manager.m_Palette);
		}

		private void OnCommandSettings(object sender, EventArgs e)
		{
			using (NDialogWindow dlg = new NDialogWindow(m_Manager.m_CommandManager.PropertyPage))
			{
				NUIManager.ApplyPalette(dlg, m_Manager.m_Palette);
				dlg.ShowDialog(this);
			}
		}

		private void OnShowTooltips(object sender, EventArgs e)
		{
			for (int i = 0; i < m_Manager.m_Toolbars.Count; i++)
				m_Manager.m_Toolbars[i].ShowTooltips = m_ShowTooltipsCheck.Checked;
		}
		#endregion

		#region Fields
		internal NCommandBarsManager m_Manager;
		/// <summary>The pages of the editor: toolbars, commands, options.</summary>
		internal TabControl m_EditorTabs;
		internal NToolbarCollectionPropertyPage m_ToolbarsPage;
		internal ListBox m_Commands;
		/// <summary>The properties of the command clicked on a bar.</summary>
		internal NPropertyPage m_PropertyPage;
		internal NButton m_MenuOptionsButton;
		internal NButton m_CommandSettingsButton;
		internal CheckBox m_ShowTooltipsCheck;
		#endregion
	}
	#endregion

	#region NewToolbar
	/// <summary>
	/// Asks for the name of a new toolbar and, on OK, adds it to the collection.
	/// </summary>
	[ToolboxItem(false)]
	public class NewToolbar : Form
	{
		/// <summary>
		/// Creates the dialog for the specified collection.
		/// </summary>
		public NewToolbar(NDockingToolbarCollection collection)
		{
			m_Collection = collection;
			m_Name = InitNameDialog(this, "New Toolbar", "Toolbar " + (collection.Count + 1));
		}

		/// <summary>
		/// Adds a toolbar of the entered name when the dialog closes with OK.
		/// </summary>
		protected override void OnClosed(EventArgs e)
		{
			if (DialogResult == DialogResult.OK)
			{
				NDockingToolbar toolbar = new NDockingToolbar(m_Collection.m_Bar);
				toolbar.Text = m_Name.Text;
				m_Collection.Add(toolbar);
			}
			base.OnClosed(e);
		}

		/// <summary>
		/// Lays out a name dialog: a label, a text box holding the name, OK and Cancel.
		/// </summary>
		internal static TextBox InitNameDialog(Form form, string caption, string name)
		{
			form.Text = caption;
			form.FormBorderStyle = FormBorderStyle.FixedDialog;
			form.StartPosition = FormStartPosition.CenterParent;
			form.MinimizeBox = false;
			form.MaximizeBox = false;
			form.ShowInTaskbar = false;
			form.ClientSize = new Size(300, 100);

			Label label = new Label();
			label.Text = "Toolbar &name:";
			label.Bounds = new Rectangle(10, 10, 280, 18);
			TextBox text = new TextBox();
			text.Text = name;
			text.Bounds = new Rectangle(10, 30, 280, 22);
			NButton ok = new NButton();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.Bounds = new Rectangle(124, 66, 80, 25);
			NButton cancel = new NButton();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.Bounds = new Rectangle(210, 66, 80, 25);
			form.Controls.AddRange(new Control[] { label, text, ok, cancel });
			form.AcceptButton = ok;
			form.CancelButton = cancel;
			return text;
		}

		internal NDockingToolbarCollection m_Collection;
		internal TextBox m_Name;
	}
	#endregion

	#region RenameBar
	/// <summary>
	/// Asks for a new name of a toolbar and, on OK, gives it that name.
	/// </summary>
	[ToolboxItem(false)]
	public class RenameBar : Form
	{
		/// <summary>
		/// Creates the dialog for the specified toolbar.
		/// </summary>
		public RenameBar(NToolbar toolbar)
		{
			m_Toolbar = toolbar;
			m_Name = NewToolbar.InitNameDialog(this, "Rename Toolbar", toolbar.Text);
		}

		/// <summary>
		/// Renames the toolbar when the dialog closes with OK.
		/// </summary>
		protected override void OnClosed(EventArgs e)
		{
			if (DialogResult == DialogResult.OK)
				m_Toolbar.Text = m_Name.Text;
			base.OnClosed(e);
		}

		internal NToolbar m_Toolbar;
		internal TextBox m_Name;
	}
	#endregion
}
