/*
 * Implements the icon, minimize, restore and close buttons that a menu bar shows for a maximized
 * MDI child. SetLocation right-aligns each glyph button on the bar, or bottom-aligns it when the
 * layout is vertical wrapping. It checks whether the bar's other MDI commands share its row or
 * column and, if they do, stacks itself further in. OnPaint draws the document icon or a
 * state-coloured glyph, and OnClick finds the panel's active child and forwards restore, minimize
 * or close to it. The icon button instead opens the frame's window menu beneath itself.
 */
namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.Drawing;
	using System.ComponentModel.Design;
	using System.ComponentModel.Design.Serialization;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using System.Xml.Serialization;
	using Nevron.Utility;

	internal class NMdiButtonCommand : NCommand
	{
		private const int WM_MDIGETACTIVE = 0x0229;

		[NonSerialized]
		internal NUIDocument m_Document;
		internal MdiButtonType m_ButtonType;
	
		/// <summary>
		/// Tooltip is the enum name of the button type, except the icon button, which has none. All
		/// command event permissions are switched off.
		/// </summary>
		internal NMdiButtonCommand(MdiButtonType command)
		{
			m_ButtonType = command;
			m_bOwnMetrics = true;
			m_bOwnPaint = true;
			m_CommandType = CommandMeaning.Mdi;
		
			m_Properties.m_bDesignable = false;
			m_Properties.m_sTooltipText = ((Enum)command).ToString();
			m_Properties.m_CommandEventPermissions.SetAll(false);	
		
			if(command == MdiButtonType.Icon)
				m_Properties.m_sTooltipText = null;
		}
		/// <summary>
		/// The icon button keeps the given point. The others are moved against the far edge of the
		/// parent NMenuBar and do nothing when the parent is not one. For example, on a horizontal
		/// bar 200 wide with 16-wide buttons, Close goes to x=184.
		/// </summary>
		protected internal override void SetLocation(Point pt)
		{
			if(m_ButtonType == MdiButtonType.Icon)
			{
				base.SetLocation(pt);
				return;
			}

			if(!(m_Parent is NMenuBar))
				return;

			NMenuBar parent = m_Parent as NMenuBar;
		
			bool vertical = (parent.m_CommandLayout == CommandLayout.VerticalWrapping);
			Size double_height = parent.Size;
			Rectangle rect = m_State.m_Bounds;

			NMdiButtonCommand command;

			switch(m_ButtonType)
			{
				case MdiButtonType.Close:
					if(vertical)
					{
						pt.Y = double_height.Height - rect.Height;
					}
					else
					{
						pt.X = double_height.Width - rect.Width;
					}
				
					break;

				// Restore steps one button further in only when the command at m_MdiCommands[3]
				// lies on the same row (or column). In the example above it then goes to x=168,
				// and otherwise to 184.
				case MdiButtonType.Restore:
					command = (NMdiButtonCommand)parent.m_MdiCommands[3];

					if(vertical)
					{
						if(command.m_State.m_Bounds.Location.X == pt.X)
							pt.Y = double_height.Height - 2 * rect.Height;
						else
							pt.Y = double_height.Height - rect.Height;
					}
					else
					{
						if(command.m_State.m_Bounds.Location.Y == pt.Y)
							pt.X = double_height.Width - 2 * rect.Width;
						else
							pt.X = double_height.Width - rect.Width;
					}
				
					break;

				// Starts from one button's size and adds one for each of the commands at indices 3
				// and 2 that share this row or column. With both on the row it goes to 200-48=152.
				case MdiButtonType.Minimize:

					if(vertical)
					{
						int height = rect.Height;

						for(int i = 3; i >= 2; i--)
						{
							command = (NMdiButtonCommand)parent.m_MdiCommands[i];

							if(command.m_State.m_Bounds.Location.X == pt.X)
								height += rect.Height;
						}

						pt.Y = double_height.Height - height;
					}
					else
					{
						int width = rect.Width;

						for(int i = 3; i >= 2; i--)
						{
							command = (NMdiButtonCommand)parent.m_MdiCommands[i];

							if(command.m_State.m_Bounds.Location.Y == pt.Y)
								width += rect.Width;
						}

						pt.X = double_height.Width - width;
					}
				
					break;
			}
			base.SetLocation(pt);		
		}
		/// <summary>
		/// Paints nothing unless the renderer is an NCommandRenderer. States other than Default,
		/// Pushed and Hovered leave the glyph colour as Color.Empty.
		/// </summary>
		protected internal override void OnPaint(Graphics g)
		{
			if(!(Renderer is NCommandRenderer))
				return;
		
			NCommandRenderer renderer = Renderer as NCommandRenderer;

			Rectangle rect = m_State.m_Bounds;

			if(m_ButtonType == MdiButtonType.Icon)
			{
				// The icon is drawn unscaled one pixel inside the bounds, with no background or
				// border.
				rect.Inflate(-1, -1);			
				g.DrawIconUnstretched(m_Document.CurrentSmallIcon, rect);
				return;
			}

			renderer.DrawCommandBackground(this, g);
			renderer.DrawCommandBorder(this, g);
		
			Color clr = Color.Empty;

			switch(m_State.m_State)
			{
				case CommandState.Default:
					clr = renderer.m_Palette.m_ColorTable.lII1l1I11.Color;
					break;

				case CommandState.Pushed:
				case CommandState.Hovered:
					clr = renderer.m_Palette.m_ColorTable.l11IIIll1.Color;
					break;
			}
		
			// Glyphs sit 4 pixels inside the button. Close and Minimize shrink one more pixel, and
			// Minimize is shifted 2 pixels left.
			rect.Inflate(-4, -4);

			switch(m_ButtonType)
			{
				case MdiButtonType.Restore:
					NUIRenderer.DrawRestore(g, rect, clr);
					break;

				case MdiButtonType.Close:
					rect.Inflate(-1, -1);
					NUIRenderer.DrawX(g, rect, clr);
					break;

				case MdiButtonType.Minimize:
					rect.Inflate(-1, -1);
					rect.Offset(-2, 0);
					NUIRenderer.DrawMinimize(g, rect, clr);
					break;
			}
		}
		protected internal override NMenuWindow CreateMenu()
		{
			NMenuWindow menu = base.CreateMenu();
		
			menu.m_bFromFloatingBar = false;
		
			return menu;
		}
		/// <summary>
		/// Acts on the panel's active child, not the document's own host, which only serves to
		/// reach the NMdiClient.
		/// </summary>
		protected override void OnClick()
		{
			if(m_Document == null)
				return;

			if(!(m_Parent is NMenuBar))
				return;

			NMdiChild child = m_Document.m_Host as NMdiChild;

			if(child == null)
				return;

			if(!(child.Parent is NMdiClient))
				return;

			NMdiClient panel = child.Parent as NMdiClient;

			child = panel.m_ActiveChild;

			// If the panel has no active child yet, WM_MDIGETACTIVE is sent to it and
			// m_ActiveChild is read again. When it is still null the click does nothing.
			if(child == null)
				NUser32.SendMessage(panel.Handle, WM_MDIGETACTIVE, 
					IntPtr.Zero, IntPtr.Zero);

			child = panel.m_ActiveChild;

			if(child == null)
				return;

			switch(m_ButtonType)
			{
				case MdiButtonType.Restore:
					child.OnRestored();
					break;

				case MdiButtonType.Minimize:
					child.OnMinimized();
					break;

				case MdiButtonType.Close:
					child.OnClosed();
					break;

				case MdiButtonType.Icon:
					ShowWindowMenu();
					break;
			}
		}
	
		/// <summary>
		/// Opens the frame's m_Menu at the button's lower-left corner in screen coordinates. It
		/// returns early when there is no document, no NMenuBar parent, no NMdiChild host or no
		/// frame.
		/// </summary>
		internal void ShowWindowMenu()
		{
			if(m_Document == null)
				return;

			if(!(m_Parent is NMenuBar))
				return;

			NMdiChild window = m_Document.m_Host as NMdiChild;

			if(window == null)
				return;

			NMdiHost frame = window.Frame;

			if(frame == null)
				return;

			Rectangle rect = m_State.m_Bounds;
		
			rect = m_Parent.RectangleToScreen(rect);
			Point pt = new Point(rect.Left, rect.Bottom);
		
			frame.m_Menu.Show(pt);
		}
	}
}
