namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Nevron.Utility;
	using Nevron.UI;

	#region NComboBoxCommandContext
	/// <summary>
	/// A command context shared by combo box commands.
	/// </summary>
	public class NComboBoxCommandContext : NCommandContext
	{
		#region Fields
		internal NComboBox	   m_cmbComboBox;
		internal int				m_iPrefferedWidth;
		internal int				m_iPrefferedHeight;
		#endregion

		#region Constructor & Destructor
		/// <summary>
		/// This hidden combo holds the shared items and list settings. The combos hosted by the
		/// commands are copied from it.
		/// </summary>
		public NComboBoxCommandContext()
		{
			m_cmbComboBox = new NComboBox();

			//we are going to control its borders
			m_cmbComboBox.m_bControlBroders = false;
			m_ContextType = ContextType.ComboBox;
			// Default size is 120 by 20 pixels.
			m_iPrefferedWidth = 120;
			m_iPrefferedHeight = 20;
		}
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(m_cmbComboBox != null)
					m_cmbComboBox.Dispose();
				m_cmbComboBox = null;
			}
			base.Dispose (disposing);
		}
		#endregion

		#region Overrides
		public override NSerializationData GetSerializationData()
		{
			NComboBoxCommandData serialData = new NComboBoxCommandData();
			serialData.Context = this;
			return serialData;
		}

		protected internal override void SetImageList(ImageList value)
		{
			base.SetImageList (value);

			// The drop-down list shows images from the context's image list.
			m_cmbComboBox.m_List.m_ImageList = value;
		}
		#endregion

		#region Protected and Internal
		/// <summary>
		/// comm must be an NComboBoxCommand. Cancellation is checked before any combo is synced, so
		/// a cancelled execution leaves the other combos unchanged. After the sync, base.Execute
		/// raises Executed.
		/// </summary>
		protected internal override bool ExecuteCommand(NCommand comm)
		{
			NComboBoxCommand comboComm = comm as NComboBoxCommand;
			NComboBox comboBox = comboComm.HostedControl;
			
			// see if anyone wants to cancel executing
			CommandContextCancelEventArgs e = new CommandContextCancelEventArgs(this);
			if(!base.OnExecuting(e))
				return false;			
			// set the text to all the controls sharing this context
			foreach(NComboBoxCommand c in m_arrCommands)
			{
				if(comm != c)
					c.HostedControl.InitFromCombo(comboBox);
			}	
			m_cmbComboBox.InitFromCombo(comboBox);

			object tag = m_Tag;
			m_Tag = comm;

			bool bRet = base.Execute();

			m_Tag = tag;

			return bRet;
		}
		/// <summary>
		/// The shortcut starts editing in the first command's combo. With no commands it does
		/// nothing.
		/// </summary>
		protected internal override void OnShortcut()
		{
			if(m_arrCommands.Count == 0)
				return;

			NComboBox cmb = ((NComboBoxCommand)m_arrCommands[0]).HostedControl;
			cmb.m_bFocusTextOnActivate = true;
			cmb.EnterLoop();
		}
		#endregion

		#region Context properties
		/// <summary>
		/// Gets the ListBox.ObjectCollection for the NComboBox.
		/// </summary>
		[Category("Nevron.ComboBoxContext")]
		[Description("Gets the ListBox.ObjectCollection for the NComboBox.")]
		[DefaultValue(null)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NListBoxItemCollection Items
		{
			get
			{
				return m_cmbComboBox.m_List.Items;
			}
		}	
		/// <summary>
		/// Gets the common properties of the drop-down listbox part.
		/// </summary>
		[Category("Nevron.ComboBoxContext")]
		[Description("Gets the common properties of the drop-down listbox part.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public NListBoxProperties ListProperties
		{
			get
			{
				return m_cmbComboBox.m_ListProperties;
			}
			set
			{
				if(value == null)
					throw new ArgumentException("Cannot specify null as ListProperties.");

				m_cmbComboBox.ListProperties = value;
			}
		}
		/// <exclude/>
		[NObfuscatorVisibleAttribute(false)]
		private bool ShouldSerializeListProperties()
		{
			return NUISystem.ShouldSerializeObject(m_cmbComboBox.m_ListProperties);
		}
		/// <summary>
		/// Gets or sets a value whether the NComboBox object will have an edit portion.
		/// </summary>
		[DefaultValue(false)]
		[Category("Nevron.ComboBoxContext")]
		[Description("Gets or sets a value whether the NComboBox object will have an edit portion.")]
		public bool Editable
		{
			get
			{
				return m_cmbComboBox.m_bEditable;
			}
			set
			{
				m_cmbComboBox.Editable = value;
			}
		}
		/// <summary>
		/// Gets or sets the preffered width of the combobox.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DefaultValue(20)]
		[Category("Nevron.ComboBoxContext")]
		[Description("Gets or sets the preffered width of the combobox.")]
		public int PrefferedWidth
		{
			get
			{
				return m_iPrefferedWidth;
			}
			set
			{
				m_iPrefferedWidth = value;
			}
		}
		/// <summary>
		/// Gets or sets the preffered height of the combobox.
		/// </summary>
		[NRunTimeBrowsable(true)]
		[DefaultValue(20)]
		[Category("Nevron.ComboBoxContext")]
		[Description("Gets or sets the preffered height of the combobox.")]
		public int PrefferedHeight
		{
			get
			{
				return m_iPrefferedHeight;
			}
			set
			{
				m_iPrefferedHeight = value;
			}
		}
		[Browsable (false)]
		public NComboBox ComboBox 
		{
			get
			{
				return m_cmbComboBox;
			}
		}
		public string ControlText
		{
			get
			{
				return m_cmbComboBox.Text; 
			}
			set
			{
				// The check is against the hidden combo's text. Each command then sets its own
				// text.
				if(m_cmbComboBox.Text == value)
					return;

				m_cmbComboBox.Text = value;
				
				foreach(NComboBoxCommand comm in m_arrCommands)
					comm.ControlText = value;
			}
		}
		#endregion

		#region Second names and drop-down limits
		internal NComboBox m_Combo { get { return m_cmbComboBox; } }
		internal NComboBox m_ComboBox { get { return m_cmbComboBox; } }
		/// <summary>Smallest width of the drop-down list of the generated combo boxes; 0 for none.</summary>
		internal int m_iMinDropDownWidth;
		/// <summary>Largest height of the drop-down list of the generated combo boxes; 0 for none.</summary>
		internal int m_iMaxDropDownHeight;
		#endregion
	}
	#endregion
}
