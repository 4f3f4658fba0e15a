// Stand-in for the tools of the outside Infragistics.Win.UltraWinToolbars namespace, written from
// the callers: each tool keeps its state and builds the plain ToolStrip item that shows it on a
// toolbar; clicks and choices are raised on the toolbars manager with the tool.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	#region ToolDisplayStyle
	/// <summary>
	/// How a tool shows its caption and image; the designer passes numeric values.
	/// </summary>
	public enum ToolDisplayStyle
	{
	}
	#endregion

	#region AppearanceHolder
	/// <summary>
	/// Holds the appearance of a tool at one image size.
	/// </summary>
	public class AppearanceHolder
	{
		/// <summary>
		/// Gets or sets the appearance.
		/// </summary>
		public Appearance Appearance
		{
			get { return m_Appearance; }
			set { m_Appearance = value; }
		}

		private Appearance m_Appearance;
	}
	#endregion

	#region SharedProps
	/// <summary>
	/// Properties shared by every instance of a tool key: the manager-level tool's, taken over by
	/// the toolbar instances.
	/// </summary>
	public class SharedProps
	{
		/// <summary>
		/// Gets or sets the caption.
		/// </summary>
		public string Caption
		{
			get { return m_Caption; }
			set { m_Caption = value; }
		}
		/// <summary>
		/// Gets or sets the category.
		/// </summary>
		public string Category
		{
			get { return m_Category; }
			set { m_Category = value; }
		}
		/// <summary>
		/// Gets or sets the display style.
		/// </summary>
		public ToolDisplayStyle DisplayStyle
		{
			get { return m_DisplayStyle; }
			set { m_DisplayStyle = value; }
		}
		/// <summary>
		/// Gets the large image appearance.
		/// </summary>
		public AppearanceHolder AppearancesLarge
		{
			get { return m_AppearancesLarge; }
		}
		/// <summary>
		/// Gets the small image appearance (the one toolbars show).
		/// </summary>
		public AppearanceHolder AppearancesSmall
		{
			get { return m_AppearancesSmall; }
		}

		private string m_Caption;
		private string m_Category;
		private ToolDisplayStyle m_DisplayStyle;
		private AppearanceHolder m_AppearancesLarge = new AppearanceHolder();
		private AppearanceHolder m_AppearancesSmall = new AppearanceHolder();
	}
	#endregion

	#region InstanceProps
	/// <summary>
	/// Properties of one tool instance on a toolbar.
	/// </summary>
	public class InstanceProps
	{
		/// <summary>
		/// Gets or sets the width in pixels (0: the item's own width).
		/// </summary>
		public int Width
		{
			get { return m_Width; }
			set { m_Width = value; }
		}

		private int m_Width;
	}
	#endregion

	#region ToolBase
	/// <summary>
	/// A tool identified by its key.
	/// </summary>
	public abstract class ToolBase
	{
		#region Constructor
		/// <summary>
		/// Creates a tool with the given key.
		/// </summary>
		protected ToolBase(string key)
		{
			m_Key = key;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the key.
		/// </summary>
		public string Key
		{
			get { return m_Key; }
		}
		/// <summary>
		/// Gets the properties shared by all instances of this key.
		/// </summary>
		public SharedProps SharedProps
		{
			get { return m_SharedProps; }
		}
		/// <summary>
		/// Gets the properties of this instance.
		/// </summary>
		public InstanceProps InstanceProps
		{
			get { return m_InstanceProps; }
		}
		#endregion

		#region Internal
		/// <summary>
		/// Takes over the shared properties of the manager-level tool with the same key.
		/// </summary>
		internal virtual void ShareWith(ToolBase root)
		{
			m_SharedProps = root.m_SharedProps;
		}
		/// <summary>
		/// Creates the item that shows this tool on a toolbar: a button raising ToolClick.
		/// </summary>
		internal virtual ToolStripItem CreateItem(UltraToolbarsManager manager)
		{
			ToolStripButton button = new ToolStripButton();
			ShowProps(button);
			button.Click += delegate { manager.RaiseToolClick(this); };
			return button;
		}
		/// <summary>
		/// Shows the caption and the image (small, else large) on the item; with no image the caption.
		/// </summary>
		internal void ShowProps(ToolStripItem item)
		{
			string caption = m_SharedProps.Caption != null ? m_SharedProps.Caption : m_Key;
			Appearance small = m_SharedProps.AppearancesSmall.Appearance;
			Appearance large = m_SharedProps.AppearancesLarge.Appearance;
			Image image = (small != null ? small.Image : null) as Image;
			if (image == null && large != null)
				image = large.Image as Image;

			item.Name = m_Key;
			item.Text = caption;
			item.ToolTipText = caption;
			item.Image = image;
			item.DisplayStyle = image != null ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text;
			if (m_InstanceProps.Width > 0)
			{
				item.AutoSize = false;
				item.Width = m_InstanceProps.Width;
			}
		}
		#endregion

		#region Fields
		private string m_Key;
		private SharedProps m_SharedProps = new SharedProps();
		private InstanceProps m_InstanceProps = new InstanceProps();
		#endregion
	}
	#endregion

	#region ButtonTool
	/// <summary>
	/// A push button.
	/// </summary>
	public class ButtonTool : ToolBase
	{
		/// <summary>
		/// Creates a button with the given key.
		/// </summary>
		public ButtonTool(string key)
			: base(key)
		{
		}
	}
	#endregion

	#region StateButtonTool
	/// <summary>
	/// A button that toggles its Checked state when clicked, before ToolClick is raised.
	/// </summary>
	public class StateButtonTool : ToolBase
	{
		/// <summary>
		/// Creates a state button with the given key and option set key.
		/// </summary>
		public StateButtonTool(string key, string optionSetKey)
			: base(key)
		{
			m_OptionSetKey = optionSetKey;
		}

		/// <summary>
		/// Gets or sets whether the button is checked.
		/// </summary>
		public bool Checked
		{
			get { return m_Checked; }
			set
			{
				m_Checked = value;
				if (m_Button != null)
					m_Button.Checked = value;
			}
		}

		internal override ToolStripItem CreateItem(UltraToolbarsManager manager)
		{
			m_Button = new ToolStripButton();
			ShowProps(m_Button);
			m_Button.Checked = m_Checked;
			m_Button.Click += delegate
			{
				Checked = !m_Checked;
				manager.RaiseToolClick(this);
			};
			return m_Button;
		}

		private string m_OptionSetKey;
		private bool m_Checked;
		private ToolStripButton m_Button;
	}
	#endregion

	#region FontListTool
	/// <summary>
	/// A drop-down of the installed font names. A choice sets Value to the face name and raises
	/// ToolValueChanged; Value is null until then.
	/// </summary>
	public class FontListTool : ToolBase
	{
		/// <summary>
		/// Creates a font list with the given key.
		/// </summary>
		public FontListTool(string key)
			: base(key)
		{
		}

		/// <summary>
		/// Gets or sets the chosen face name.
		/// </summary>
		public object Value
		{
			get { return m_Value; }
			set { m_Value = value; }
		}
		/// <summary>
		/// Gets or sets the text shown in the edit portion.
		/// </summary>
		public string Text
		{
			get { return m_Text; }
			set { m_Text = value; }
		}

		internal override void ShareWith(ToolBase root)
		{
			base.ShareWith(root);
			FontListTool rootList = root as FontListTool;
			if (m_Text == null && rootList != null)
				m_Text = rootList.m_Text;
		}
		internal override ToolStripItem CreateItem(UltraToolbarsManager manager)
		{
			ToolStripComboBox combo = new ToolStripComboBox();
			ShowProps(combo);
			foreach (FontFamily family in FontFamily.Families)
				combo.Items.Add(family.Name);
			combo.Text = m_Text;
			combo.SelectedIndexChanged += delegate
			{
				m_Value = combo.SelectedItem;
				manager.RaiseToolValueChanged(this);
			};
			// For Mono: a disposed ToolStripControlHost disposes its control only while the control's
			// handle exists, and the closed form has destroyed it; so the combo box goes with its item.
			combo.Disposed += delegate { combo.ComboBox.Dispose(); };
			return combo;
		}

		private object m_Value;
		private string m_Text;
	}
	#endregion

	#region PopupMenuTool
	/// <summary>
	/// A menu tool (the program puts it on no toolbar).
	/// </summary>
	public class PopupMenuTool : ToolBase
	{
		/// <summary>
		/// Creates a menu tool with the given key.
		/// </summary>
		public PopupMenuTool(string key)
			: base(key)
		{
		}
	}
	#endregion

	#region ListToolItem
	/// <summary>
	/// An entry of a list tool.
	/// </summary>
	public class ListToolItem
	{
		/// <summary>
		/// Creates an entry with the given key.
		/// </summary>
		public ListToolItem(string key)
		{
			m_Key = key;
		}

		/// <summary>
		/// Gets or sets the key.
		/// </summary>
		public string Key
		{
			get { return m_Key; }
			set { m_Key = value; }
		}
		/// <summary>
		/// Gets or sets the text shown.
		/// </summary>
		public string Text
		{
			get { return m_Text; }
			set { m_Text = value; }
		}

		private string m_Key;
		private string m_Text;
	}
	#endregion

	#region ListTool
	/// <summary>
	/// A list of entries (the program puts it on no toolbar).
	/// </summary>
	public class ListTool : ToolBase
	{
		/// <summary>
		/// Creates a list tool with the given key.
		/// </summary>
		public ListTool(string key)
			: base(key)
		{
		}

		/// <summary>
		/// Gets the entries.
		/// </summary>
		public List<ListToolItem> ListToolItems
		{
			get { return m_ListToolItems; }
		}

		private List<ListToolItem> m_ListToolItems = new List<ListToolItem>();
	}
	#endregion

	#region ToolEventArgs
	/// <summary>
	/// Data of an event about a tool.
	/// </summary>
	public class ToolEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the given tool.
		/// </summary>
		public ToolEventArgs(ToolBase tool)
		{
			m_Tool = tool;
		}

		/// <summary>
		/// Gets the tool.
		/// </summary>
		public ToolBase Tool
		{
			get { return m_Tool; }
		}

		private ToolBase m_Tool;
	}

	/// <summary>
	/// Handles an event about a tool.
	/// </summary>
	public delegate void ToolEventHandler(object sender, ToolEventArgs e);
	#endregion

	#region ToolClickEventArgs
	/// <summary>
	/// Data of a tool click.
	/// </summary>
	public class ToolClickEventArgs : ToolEventArgs
	{
		/// <summary>
		/// Creates the data for the given tool and list entry (null when not a list tool).
		/// </summary>
		public ToolClickEventArgs(ToolBase tool, ListToolItem listToolItem)
			: base(tool)
		{
			m_ListToolItem = listToolItem;
		}

		/// <summary>
		/// Gets the list entry clicked, or null.
		/// </summary>
		public ListToolItem ListToolItem
		{
			get { return m_ListToolItem; }
		}

		private ListToolItem m_ListToolItem;
	}

	/// <summary>
	/// Handles a tool click.
	/// </summary>
	public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);
	#endregion
}
