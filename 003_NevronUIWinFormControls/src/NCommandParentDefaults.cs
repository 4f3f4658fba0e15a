using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The initialisation of a command parent and the second names its callers use.
	/// </summary>
	public abstract partial class NCommandParent
	{
		#region Initialization
		/// <summary>
		/// Creates the renderer, the commands and the tools of the parent through their factories
		/// and sets the defaults the properties declare. Subclasses call the base first.
		/// </summary>
		protected virtual void InitDefault()
		{
			PreInit();

			m_Renderer = CreateRendererCore();
			m_Commands = CreateCommandsCore();
			m_OwnCommands = m_Commands != null;
			if (m_Commands != null)
			{
				m_Commands.AfterInsert += new EventHandler(OnAfterInsertCommand);
				m_Commands.AfterRemove += new EventHandler(OnAfterRemoveCommand);
			}

			CreateMouseToolCore();
			CreateDragDropTool();
			CreateAmbientCommands();
			CreatePopinTool();
			CreateLayoutEngine();

			m_DefaultCommandSize = new Size(20, 20);
			m_DefaultImageSize = new Size(16, 16);
			m_CommandStyle = CommandStyle.Image;
			m_CommandLayout = CommandLayout.HorizontalSingleRow;
			m_BackgroundType = BackgroundType.ControlSpecific;
			m_ShowTooltips = true;
			m_bAllowReset = true;
			m_bAutoDropDownDelay = true;
			m_DefaultRangeID = -1;
			m_Renderer.m_Palette.PaletteInheritance = PaletteInheritance.All;
			m_iArrowWidth = 12;
			m_ToolTip = new NTooltip();
		}
		/// <summary>
		/// Hands a press to the mouse tool, which pushes or drops down the command under it.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			if (m_MouseTool != null)
				m_MouseTool.OnMouseDown(e);
			base.OnMouseDown(e);
		}
		#endregion

		#region Second names
		internal NCommandCollection m_CommandIndex { get { return m_Commands; } }
		internal bool m_bHasGripper { get { return m_bShowGrip; } }
		internal bool m_bCaption { get { return m_bHasCaption; } }
		internal bool m_ShowCaption { get { return m_bHasCaption; } }
		internal int m_CaptionHeight { get { return m_CaptionMargin; } }
		internal Size m_iImageSize { get { return m_DefaultImageSize; } }
		internal Size m_iCommandSize { get { return m_DefaultCommandSize; } }
		internal CommandStyle m_ChildCommandStyle { get { return m_CommandStyle; } }
		internal int SuspendLevel
		{
			get { return m_CheckPendantsContextLevel; }
			set { m_CheckPendantsContextLevel = value; }
		}
		/// <summary>
		/// Thickness of the gripper.
		/// </summary>
		internal int m_GripperSize = 8;
		/// <summary>
		/// Height of the caption of a floating bar.
		/// </summary>
		internal int m_CaptionMargin = 16;
		/// <summary>
		/// Whether the layout of the commands is frozen.
		/// </summary>
		internal bool m_bLayoutFrozen;
		#endregion
	}
}
