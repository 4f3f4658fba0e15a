using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A command that hosts a control in a bar or menu: the control is placed on the command
	/// parent at the bounds of the command and shown or hidden with it.
	/// </summary>
	[ToolboxItem(false)]
	public class NControlHostCommand : NCommand
	{
		#region Constructors
		/// <summary>
		/// Creates a command hosting no control yet.
		/// </summary>
		public NControlHostCommand()
		{
			m_CommandType = CommandMeaning.ControlHost;
			m_ExceedBoundsLogic = ExceedBoundsLogic.Default;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Hosts the control; the command takes its size.
		/// </summary>
		public void SetControl(Control control)
		{
			m_Control = control;
			if (control == null)
				return;

			m_RequiredWidth = control.Width;
			m_RequiredHeight = control.Height;
			InvalidateCommand(true, InvalidationType.Total);
		}
		/// <summary>
		/// Gives the control back: the command hosts none afterwards.
		/// </summary>
		public void ReleaseControl()
		{
			m_Control = null;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the hosted control.
		/// </summary>
		[Browsable(false)]
		public override Control Control
		{
			get { return m_Control; }
		}
		/// <summary>
		/// Gets or sets whether the control is given back when the menu showing it closes.
		/// </summary>
		[DefaultValue(false)]
		public bool AutoReleaseOnClose
		{
			get { return m_bAutoReleaseOnClose; }
			set { m_bAutoReleaseOnClose = value; }
		}
		/// <summary>
		/// Gets or sets the width the control needs.
		/// </summary>
		public int Width
		{
			get { return m_RequiredWidth; }
			set
			{
				m_RequiredWidth = value;
				InvalidateCommand(true, InvalidationType.Total);
			}
		}
		/// <summary>
		/// Gets or sets the height the control needs.
		/// </summary>
		public int Height
		{
			get { return m_RequiredHeight; }
			set
			{
				m_RequiredHeight = value;
				InvalidateCommand(true, InvalidationType.Total);
			}
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Moves the hosted control onto the parent at the new location.
		/// </summary>
		protected internal override void SetLocation(Point pt)
		{
			base.SetLocation(pt);
			if (m_Control == null || m_Parent == null)
				return;

			if (m_Control.Parent != m_Parent)
				m_Control.Parent = m_Parent;
			m_Control.Location = pt;
		}
		/// <summary>
		/// Shows or hides the hosted control with the command.
		/// </summary>
		protected internal override void SetVisibility(bool visible, bool defaultAlso)
		{
			base.SetVisibility(visible, defaultAlso);
			if (m_Control != null)
				m_Control.Visible = visible;
		}
		/// <summary>
		/// Focuses a focusable hosted control when the command is selected.
		/// </summary>
		protected internal override void OnSelect()
		{
			base.OnSelect();
			if (m_Control != null && m_Properties.m_bFocusable && m_Control.CanFocus)
				m_Control.Focus();
		}
		#endregion

		#region Fields
		internal Control m_Control;
		internal ExceedBoundsLogic m_ExceedBoundsLogic;
		internal int m_RequiredWidth;
		internal int m_RequiredHeight;
		/// <summary>Whether the control was fitted to the end of its row or column.</summary>
		internal bool m_bLayoutByFitEnding;
		/// <summary>Whether the parent shows through the control.</summary>
		internal bool m_bTransparentBackground;
		/// <summary>Whether the command can show a checked state.</summary>
		internal bool m_bCheckable;
		internal int m_iPrefferedWidth;
		internal int m_iPrefferedHeight;
		private bool m_bAutoReleaseOnClose;
		#endregion
	}

	/// <summary>
	/// A command hosting an NComboBox.
	/// </summary>
	[ToolboxItem(false)]
	public class NComboBoxCommand : NControlHostCommand
	{
		#region Constructors
		/// <summary>
		/// Creates the command with its combo box.
		/// </summary>
		public NComboBoxCommand()
		{
			SetControl(new NComboBox());
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the hosted combo box.
		/// </summary>
		[Browsable(false)]
		public NComboBox HostedControl
		{
			get { return (NComboBox)m_Control; }
		}
		/// <summary>
		/// Gets or sets the text of the combo box.
		/// </summary>
		public string ControlText
		{
			get { return HostedControl.Text; }
			set { HostedControl.Text = value; }
		}
		#endregion

		#region Fields
		/// <summary>Smallest width of the drop-down list; 0 for none.</summary>
		internal int m_iMinDropDownWidth;
		/// <summary>Largest height of the drop-down list; 0 for none.</summary>
		internal int m_iMaxDropDownHeight;
		#endregion
	}
}
