using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	public partial class NTabStrip
	{
		#region Construction
		/// <summary>
		/// Creates an empty tab strip with tabs at the top in the standard style.
		/// </summary>
		public NTabStrip()
		{
			LicenseManager.IsValid(this.GetType());

			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.ResizeRedraw, true);

			// the defaults the property attributes name
			m_TabAlign = TabAlign.Top;
			m_TabStyle = TabStyle.Standard;
			m_TabFitMode = TabFitMode.None;
			m_TextOrientation = TextOrientation.Automatic;
			m_TextVisibility = TabTextVisibility.All;
			m_bShowBorder = true;
			m_bSelectable = true;
			m_bHotTrack = true;
			m_bAutoSize = true;
			m_bShowFocusRect = true;
			m_bShowToolTips = true;
			m_iTabCurveWidth = 4;
			m_iSelectedTabOffset = 2;
			m_iTabSpace = 2;
			m_iTabWidthPadding = 5;
			m_iTabHeightPadding = 2;
			m_iTabBorderPadding = 2;
			m_iMaxSize = -1;
			m_iTabHeight = 20;
			m_iScrollAmount = 20;
			m_ImageSize = new Size(16, 16);
			// centred, single line, end ellipsis
			m_iDrawTextFlags = 0x1 | 0x4 | 0x20 | 0x8000;
			UpdateFirstTabOffset();

			m_Tabs = new NTabCollection(this);
			m_Layout = new NTabLayout(m_Tabs);
			m_Layout.m_ResizeInfo = new NResizeInfo(Size.Empty, Size.Empty);

			m_Renderer = CreateRendererCore();
			if (m_Renderer != null)
			{
				m_Renderer.m_Parent = this;
			}

			m_Buttons = new TabStripButtonPanel();
			m_Buttons.m_Parent = this;
			m_Buttons.m_ButtonSize = new Size(14, 14);
			m_Buttons.CreateButtons();
			m_Buttons.Visible = false;
			m_Buttons.Parent = this;

			m_ContextMenu = new NContextMenu();
			m_ContextMenu.CommandClick += new CommandEventHandler(OnContextMenuCommandClick);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the size of a line of tabs across the strip.
		/// </summary>
		[Browsable(false)]
		public int HeightPerLine
		{
			get
			{
				int size = (m_TabAlign == TabAlign.Left || m_TabAlign == TabAlign.Right)
					? m_Layout.TabsWidth : m_Layout.TabsHeight;

				return size > 0 ? size : m_iTabHeight;
			}
		}
		/// <summary>
		/// Gets or sets whether a hovered tab shows its tooltip.
		/// </summary>
		[Description("Gets or sets whether a hovered tab shows its tooltip.")]
		[Category("Nevron.TabStrip")]
		[DefaultValue(true)]
		public bool ShowToolTips
		{
			get
			{
				return m_bShowToolTips;
			}
			set
			{
				m_bShowToolTips = value;
			}
		}
		#endregion

		#region Overrides
		protected override void OnMouseHover(EventArgs e)
		{
			base.OnMouseHover(e);

			NTab tab = m_Tabs.HoveredTab;
			if (m_bShowToolTips && tab != null && !string.IsNullOrEmpty(tab.m_sTooltip))
			{
				NTooltip.Default.SetTooltip(this, tab.m_sTooltip);
			}
			// lets the next tab under a resting mouse raise the hover again
			ResetMouseEventArgs();
		}
		#endregion

		#region Fields
		/// <summary>
		/// The space between a tab image and its text.
		/// </summary>
		internal static int c_Image_Spacing = 3;
		internal bool m_bShowToolTips;
		#endregion
	}
}
