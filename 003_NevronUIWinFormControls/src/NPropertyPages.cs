using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NCommandPropertyPage
	/// <summary>
	/// A page that edits the properties of a command.
	/// </summary>
	[ToolboxItem(false)]
	public class NCommandPropertyPage : NPropertyPage
	{
		/// <summary>
		/// Creates an empty page; Initialize gives it the command.
		/// </summary>
		public NCommandPropertyPage()
		{
			m_sDescription = "Command Properties";
		}
		/// <summary>
		/// Shows the specified command on the page.
		/// </summary>
		public void Initialize(NCommand command)
		{
			EditObject(command);
		}
	}
	#endregion

	#region NCommandManagerPropertyPage
	/// <summary>
	/// A page that chooses which command contexts of a command manager the customize editor
	/// offers.
	/// </summary>
	[ToolboxItem(false)]
	public class NCommandManagerPropertyPage : NPropertyPage
	{
		/// <summary>
		/// Creates the page for the specified command manager.
		/// </summary>
		public NCommandManagerPropertyPage(NCommandManager manager)
		{
			m_Manager = manager;
			m_sDescription = "Commands in the Editor";

			m_List = new CheckedListBox();
			m_List.Dock = DockStyle.Fill;
			m_List.CheckOnClick = true;
			for (int i = 0; i < manager.m_arrContexts.Count; i++)
			{
				NCommandContext context = manager.m_arrContexts[i];
				m_List.Items.Add(context, context.m_bEditorBrowsable);
			}
			m_List.ItemCheck += new ItemCheckEventHandler(OnItemCheck);
			Controls.Add(m_List);
		}

		private void OnItemCheck(object sender, ItemCheckEventArgs e)
		{
			((NCommandContext)m_List.Items[e.Index]).m_bEditorBrowsable = e.NewValue == CheckState.Checked;
		}

		internal NCommandManager m_Manager;
		internal CheckedListBox m_List;
	}
	#endregion

	#region Menu options pages
	/// <summary>
	/// A page that edits global menu options.
	/// </summary>
	[ToolboxItem(false)]
	public class NGlobalMenuOptionsPage : NPropertyPage
	{
		/// <summary>
		/// Creates the page for the specified options.
		/// </summary>
		public NGlobalMenuOptionsPage(NGlobalMenuOptions options)
		{
			m_sDescription = "Global Menu Options";
			EditObject(options);
		}
	}

	/// <summary>
	/// A page that edits the menu options of a command.
	/// </summary>
	[ToolboxItem(false)]
	public class NMenuOptionsPage : NPropertyPage
	{
		/// <summary>
		/// Creates the page for the specified options.
		/// </summary>
		public NMenuOptionsPage(NMenuOptions options)
		{
			m_sDescription = "Menu Options";
			EditObject(options);
		}
	}
	#endregion

	#region Menu options editors
	/// <summary>
	/// Edits global menu options in a PropertyGrid through their dialog.
	/// </summary>
	public class NGlobalMenuOptionsEditor : UITypeEditor
	{
		/// <summary>
		/// The options are edited in a modal dialog.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		/// <summary>
		/// Shows the dialog of the options; on OK they take the values set in it.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NGlobalMenuOptions options = value as NGlobalMenuOptions;
			if (options != null)
				options.ShowEditor();
			return value;
		}
	}

	/// <summary>
	/// Edits menu options in a PropertyGrid through their dialog.
	/// </summary>
	public class NMenuOptionsEditor : UITypeEditor
	{
		/// <summary>
		/// The options are edited in a modal dialog.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		/// <summary>
		/// Shows the dialog of the options; on OK they take the values set in it.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NMenuOptions options = value as NMenuOptions;
			if (options != null)
				options.ShowEditor();
			return value;
		}
	}
	#endregion
}
