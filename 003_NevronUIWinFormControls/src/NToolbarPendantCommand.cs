/*
 * Implements the options button at the end of a toolbar. It marks which toolbar commands no longer
 * fit, and its drop-down lists those commands along with checkable copies of every bar command for
 * hiding or showing them. Update or FillHiddenMenu sets each command's m_bOverflowed flag and
 * visibility. ShowMenu builds the Add/Remove and Hidden submenus just before opening, and
 * CloseMenu disposes and empties them again. The button's own bounds and outline path come from
 * the parent toolbar's dock style rather than from the point passed in.
 */
namespace Nevron.UI.WinForm.Controls
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel.Design;
	using System.ComponentModel.Design.Serialization;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using System.Xml.Serialization;

	[
	DesignerSerializer(typeof(NDummySerializer), typeof(CodeDomSerializer))
	]
    internal class NToolbarPendantCommand : NCommand
	{		
		/// <summary>
		/// Submenu for toggling each bar command's visibility; filled in ShowMenu and emptied in
		/// CloseMenu.
		/// </summary>
		[NonSerialized]
		internal NCommand m_AddRemoveCommand;

		[NonSerialized]
		internal NCommand m_CustomizeCommand;

		/// <summary>
		/// Submenu holding clones of the overflowed commands; enabled only when it has entries.
		/// </summary>
		[NonSerialized]
		internal NCommand m_HiddenCommand;

		/// <summary>
		/// Outline of the button, rebuilt by UpdatePath from the current bounds.
		/// </summary>
		internal System.Drawing.Drawing2D.GraphicsPath m_Path;

		internal bool m_bHasHidden;

		internal NToolbarPendantCommand()
		{
			m_Properties.m_ShowArrowStyle = ShowArrowStyle.Never;
			m_CommandType = CommandMeaning.Pendant;
		
			m_Properties.m_CommandEventPermissions.SetAll(false);
			m_Properties.m_bDesignable = false;

			m_bOwnPaint = true;
			m_bOwnMetrics = true;
		
			m_Path = new GraphicsPath();

			Init();		
		}

		protected internal override void OnPaint(Graphics g)
		{
			m_Parent.m_Renderer.DrawPendantCommand(g, this);
		}
		/// <summary>
		/// Both submenus are rebuilt every time the menu opens, so they reflect the toolbar's
		/// current visibility and overflow. Customize is enabled only when a manager allows it.
		/// </summary>
		protected internal override void ShowMenu(bool animate)
		{
			FillAddRemoveMenu();
			FillHiddenMenu();

			if(m_Parent.m_Manager != null)
				m_CustomizeCommand.m_bEnabled = m_Parent.m_Manager.m_bAllowCustomize;

			base.ShowMenu(animate);		
		}
		protected internal override NMenuWindow CreateMenu()
		{
			NMenuWindow menu = base.CreateMenu();
		
			NDockingToolbar toolbar = m_Parent as NDockingToolbar;
			// Assumes the parent is an NDockingToolbar. The menu is flagged as coming from a
			// floating bar when that toolbar's dock style is None.
			menu.m_bFromFloatingBar = toolbar.m_DockStyle == DockStyle.None;
				
			return menu;
		}
		protected override void Dispose(bool disposing)
		{
			if(disposing && m_Path != null)
				m_Path.Dispose();

			base.Dispose(disposing);
		}

		/// <summary>
		/// Undoes ShowMenu's fill. Entries are disposed from the end and then the lists cleared, so
		/// the next ShowMenu starts from empty submenus.
		/// </summary>
		protected internal override void CloseMenu()
		{
			base.CloseMenu();

			int i;
		
			int count = m_AddRemoveCommand.m_Commands.Count;

			for(i = count - 1; i >= 0; i--)
			{
				m_AddRemoveCommand.m_Commands[i].Dispose();
			}

			count = m_HiddenCommand.m_Commands.Count;

			for(i = count - 1; i >= 0; i--)
			{
				m_HiddenCommand.m_Commands[i].Dispose();
			}

			m_AddRemoveCommand.m_Commands.Clear();
			m_HiddenCommand.m_Commands.Clear();
		}
		/// <summary>
		/// The given point is ignored; the button always sits where GetBounds places it for the
		/// dock style.
		/// </summary>
		protected internal override void SetLocation(Point pt)
		{
			m_State.m_Bounds = GetBounds();
		}
		protected internal override string GetTooltip()
		{
			return "Toolbar Options";
		}

		/// <summary>
		/// Walks the bar commands in order, starting from 1 plus the gripper size and adding 6
		/// before each group start. A command is overflowed when it would pass the parent width
		/// less the button width and 2. For example, with width 200, button 12 and gripper 5 the
		/// limit is 186, so a 23-wide command at offset 170 overflows. Overflowed commands add no
		/// width, so a later, narrower command can still fit.
		/// </summary>
		internal void ArrangeHorizontally()
		{
			ArrayList arrange = m_Parent.m_Commands.GetCommands(CommandMeaning.Default, true);
		
			int count = arrange.Count;
			m_bHasHidden = false;

			NCommand command1;

			Rectangle rect;
			int width = 1;

			if(m_Parent.m_bShowGrip)
				width += m_Parent.m_GripperSize;

			for(int i = 0; i < count; i++)
			{
				command1 = arrange[i] as NCommand;

				if(command1.m_State.m_bShowOnBar && command1.m_Properties.m_bVisible)
				{
					rect = command1.m_State.m_Bounds;

					if(command1.m_Properties.m_bBeginGroup) 
						width += 6;

					if(width + rect.Width > m_Parent.Width - m_State.m_Bounds.Width - 2)
					{
						command1.m_State.m_bOverflowed = true;
						command1.SetVisibility(false, false);
						m_bHasHidden = true;
					}
					else
					{
						command1.m_State.m_bOverflowed = false;
						command1.SetVisibility(command1.m_Properties.m_bVisible, false);

						// Only commands that have the m_bTakesSpace flag set take up width. Others are
						// shown but do not advance the offset.
						if(command1.m_State.m_bTakesSpace)
							width += rect.Width;
					}
				}
			}
		}
		/// <summary>
		/// Same rule as ArrangeHorizontally, applied to heights against the parent height.
		/// </summary>
		internal void ArrangeVertically()
		{
			ArrayList arrange = m_Parent.m_Commands.GetCommands(CommandMeaning.Default, true);
		
			int count = arrange.Count;

			m_bHasHidden = false;

			NCommand command;

			Rectangle rect;
			int height = 1;

			if(m_Parent.m_bShowGrip)
				height += m_Parent.m_GripperSize;

			for(int i = 0; i < count; i++)
			{
				command = arrange[i] as NCommand;

				if(command.m_State.m_bShowOnBar && command.m_Properties.m_bVisible)
				{
					rect = command.m_State.m_Bounds;

					if(command.m_Properties.m_bBeginGroup) 
						height += 6;

					if(height + rect.Height > m_Parent.Height - m_State.m_Bounds.Height - 2)
					{
						command.m_State.m_bOverflowed = true;
						command.SetVisibility(false, false);
						m_bHasHidden = true;
					}
					else
					{
						command.m_State.m_bOverflowed = false;
						command.SetVisibility(command.m_Properties.m_bVisible, false);

						if(command.m_State.m_bTakesSpace)
							height += rect.Height;
					}
				}
			}
		}
		/// <summary>
		/// Does nothing while the parent's layout is frozen. Layouts other than single row or
		/// column leave overflow flags as they are, but the bounds and path are still refreshed.
		/// </summary>
		internal void Update()
		{
			if(m_Parent.m_bLayoutFrozen)
				return;

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalSingleRow:
					ArrangeHorizontally();
					break;

				case CommandLayout.VerticalSingleColumn:
					ArrangeVertically();
					break;
			}

			SetLocation(Point.Empty);
			UpdatePath();
		}

		/// <summary>
		/// Only Customize gets a click handler here. The entries of the other two submenus are
		/// added later by the fill methods.
		/// </summary>
		internal void Init()
		{	
			m_AddRemoveCommand = new NCommand();
			m_AddRemoveCommand.m_Properties.m_CommandEventPermissions.SetAll(false);
			m_AddRemoveCommand.m_Properties.m_sText = "&Add/Remove Commands";
			m_AddRemoveCommand.m_Properties.m_MenuOptions.l1lIlII1 = true;
			m_Commands.Add(m_AddRemoveCommand);
	
			m_HiddenCommand = new NCommand();
			m_HiddenCommand.m_Properties.m_CommandEventPermissions.SetAll(false);
			m_HiddenCommand.m_Properties.m_sText = "&Hidden Commands";
			m_Commands.Add(m_HiddenCommand);

			m_CustomizeCommand = new NCommand();		
			m_CustomizeCommand.m_Properties.m_sText = "&Customize...";
			m_CustomizeCommand.m_Properties.m_bBeginGroup = true;
			m_CustomizeCommand.Click += new CommandEventHandler(OnCustomize);
			m_Commands.Add(m_CustomizeCommand);
		}
		/// <summary>
		/// Each bar-shown command, visible or not, gets a copy built from its properties with
		/// ampersands stripped. The copy is checked when the original is visible and points back to
		/// it through m_ParamCommand, and clicking it toggles visibility without closing the menu.
		/// </summary>
		internal void FillAddRemoveMenu()
		{		
			ArrayList arrange = m_Parent.m_Commands.GetCommands(CommandMeaning.Default, true);

			int count = arrange.Count;

			NCommand command1, command2;

			for(int i = 0; i < count; i++)
			{
				command1 = arrange[i] as NCommand;

				if(command1.m_State.m_bShowOnBar)
				{
					command2 = new NCommand(command1.m_Properties);

					command2.m_Properties.m_bVisible = true;
					command2.m_Properties.m_sText =
						command2.m_Properties.m_sText.Replace("&", "");
					command2.m_bChecked = command1.m_Properties.m_bVisible;
					command2.m_Properties.m_ParamCommand = command1;
					command2.m_Properties.m_Style = CommandStyle.ImageAndText;
					command2.m_Properties.m_CommandDropDownBehaviour = DropDownBehaviour.NeverDropDown;
					command2.m_Properties.l111IIIll = true;
					command2.m_Properties.m_CommandEventPermissions.SetAll(false);
					command2.m_Properties.m_CommandEventPermissions.m_bFireClick = true;
					command2.m_Properties.m_ShowArrowStyle = ShowArrowStyle.Default;
					command2.m_State.m_Style = CommandStyle.ImageAndText;
					command2.m_Properties.m_bCloseMenuOnClick = false;
					
					command2.Click += new CommandEventHandler(OnCommandVisibilityToggle);
					m_AddRemoveCommand.m_Commands.Add(command2);
				}
			}

			// The Reset Toolbar entry is appended only when the parent allows a reset.
			if(!m_Parent.m_bAllowReset)
				return;

			command2 = new NCommand();
			command2.m_Properties.m_bBeginGroup = true;
			command2.m_Properties.m_sText = "&Reset Toolbar";
			command2.Click += new CommandEventHandler(OnReset);
			m_AddRemoveCommand.m_Commands.Add(command2);
		}
		/// <summary>
		/// Wrapping layouts never overflow, so their flags are cleared and the Hidden submenu
		/// disabled. Single-row and single-column layouts are re-arranged first, so the list of
		/// overflowed commands is current before it is cloned.
		/// </summary>
		internal void FillHiddenMenu()
		{	
			if(m_Parent == null)
				return;

			switch(m_Parent.m_CommandLayout)
			{
				case CommandLayout.HorizontalWrapping:
				case CommandLayout.VerticalMaxWidth:
				case CommandLayout.VerticalWrapping:
					ClearHiddenState();
					return;

				case CommandLayout.HorizontalSingleRow:
					ArrangeHorizontally();
					break;

				case CommandLayout.VerticalSingleColumn:
					ArrangeVertically();
					break;
			}

			ArrayList hidden = m_Parent.m_Commands.GetOverflowedCommands();
		
			int count = hidden.Count;
			NCommand command1;
			NCommand command2;

			for(int i = 0; i < count; i++)
			{
				command1 = hidden[i] as NCommand;

				command2 = command1.CloneForPendant(command1);
				command2.m_Properties.m_Style = CommandStyle.ImageAndText;
			
				command2.m_State.m_Style = CommandStyle.ImageAndText;
				command2.m_bOwnState = false;
				// The clone records its position in the Hidden submenu, as returned by Add.
				command2.m_State.m_iHiddenIndex = m_HiddenCommand.m_Commands.Add(command2);
			}

			m_HiddenCommand.m_bEnabled = m_HiddenCommand.m_Commands.Count > 0;		
		}
		/// <summary>
		/// Clears the overflow flag only on commands currently reported as overflowed, then sets
		/// this button's text.
		/// </summary>
		internal void ResetHiddenState()
		{		
			ArrayList hidden = m_Parent.m_Commands.GetOverflowedCommands();
		
			int count = hidden.Count;
			NCommand command;

			for(int i = 0; i < count; i++)
			{
				command = hidden[i] as NCommand;
			
				command.m_State.m_bOverflowed = false;
			}
		
			m_Properties.m_sText = "6";
		}
		/// <summary>
		/// Disposes and refills the Hidden submenu, then repaints its area, so it reflects a
		/// visibility change while the menu is still open.
		/// </summary>
		internal void RefreshHiddenMenu()
		{
			NCommand command;
		
			for(int i = m_HiddenCommand.m_Commands.Count - 1; i >= 0; i--)
			{
				command = m_HiddenCommand.m_Commands[i];
				command.Dispose();
			}

			m_HiddenCommand.m_Commands.Clear();
		
			FillHiddenMenu();
			m_HiddenCommand.m_Parent.Invalidate(m_HiddenCommand.m_State.m_Bounds);
		}
		internal void ClearHiddenState()
		{		
			int count = m_Parent.m_Commands.Count;

			NCommand command;

			for(int i = 0; i < count; i++)
			{
				command = m_Parent.m_Commands[i];

				command.m_State.m_bOverflowed = false;
			}
		
			m_HiddenCommand.m_bEnabled = false;
		}
		/// <summary>
		/// Docked top or bottom gives a 12-pixel strip at the right edge, full height; client
		/// 150x30 yields (138,0,12,30). Left or right gives a 12-pixel strip along the bottom. For
		/// a floating bar with m_CaptionMargin 14, width 150 and a 16-wide caption command,
		/// diameter is 13 and x is 150-13-16=121.
		/// </summary>
		protected internal virtual Rectangle GetBounds()
		{
			if(!(m_Parent is NDockingToolbar))
				return Rectangle.Empty;
		
			NDockingToolbar toolbar = m_Parent as NDockingToolbar;
			Rectangle rect = toolbar.ClientRectangle;
		
			switch(toolbar.m_DockStyle)
			{
				case DockStyle.Top:
				case DockStyle.Bottom:
					return new Rectangle(rect.Width - 12, 0, 12, rect.Height);
				case DockStyle.Left:
				case DockStyle.Right:
					return new Rectangle(0, rect.Height - 12, rect.Width, 12);
				case DockStyle.None:
					// A floating toolbar gets a square one pixel smaller than m_CaptionMargin, placed
					// left of the caption command when there is one, otherwise one more pixel in.
					int diameter = m_Parent.m_CaptionMargin - 1;
					int x = rect.Width - diameter;
					NCommand command = m_Parent.m_Commands[CommandMeaning.Caption];

					if(command != null)
						x -= command.m_State.m_Bounds.Width;
					else
						x--;

					return new Rectangle(x, 1, diameter, diameter);
				default:
					return Rectangle.Empty;
			}
	    }
		internal bool IsFloating()
		{
			NDockingToolbar toolbar = m_Parent as NDockingToolbar;
			return toolbar.m_DockStyle == DockStyle.None;
		}
		internal bool IsVertical()
		{
			NDockingToolbar toolbar = m_Parent as NDockingToolbar;
			return toolbar.m_DockStyle == DockStyle.Left
				|| toolbar.m_DockStyle == DockStyle.Right;
		}
		
		/// <summary>
		/// Vertical bars get a rectangle whose top edge is set 2 pixels in, with a diagonal from
		/// the top-right corner. Horizontal bars get a left edge bevelled at both ends. Any
		/// exception while building is swallowed, which leaves the path as built up to that point.
		/// </summary>
		protected internal virtual void UpdatePath()
		{
			if(m_Parent == null)
				return;

			try
			{
				Rectangle rect = m_Parent.ClientRectangle;
				rect = m_State.m_Bounds;

				bool vertical = IsVertical();

				m_Path.Reset();

				if(vertical)
				{
					m_Path.AddLine(rect.Left, rect.Top, rect.Left, rect.Bottom);
					m_Path.AddLine(rect.Left, rect.Bottom, rect.Right,rect.Bottom);
					m_Path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
					m_Path.AddLine(rect.Right, rect.Top, rect.Right - 4, rect.Top + 2);
					m_Path.AddLine(rect.Right - 4, rect.Top + 2, rect.Left + 2, rect.Top + 2);
					m_Path.AddLine(rect.Left + 2, rect.Top + 2, rect.Left, rect.Top);
				}
				else
				{
					m_Path.AddLine(rect.Left, rect.Top, rect.Left + 1, rect.Top + 2);
					m_Path.AddLine(rect.Left + 1, rect.Top + 2, rect.Left + 1,rect.Bottom - 3);
					m_Path.AddLine(rect.Left + 1, rect.Bottom - 4, rect.Left - 1, rect.Bottom);
					m_Path.AddLine(rect.Left, rect.Bottom, rect.Right, rect.Bottom);
					m_Path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Top);
					m_Path.AddLine(rect.Right, rect.Top, rect.Left, rect.Top);
				}
			}
			catch
			{
			}
		}

		private void OnCustomize(object sender, CommandEventArgs e)
		{
			if(m_Parent.m_Manager == null)
				return;
		
			m_Parent.m_Manager.ShowEditor();
		}
		private void OnHiddenCommandClick(object sender, CommandEventArgs e)
		{
			NCommand command = e.Command.m_Properties.m_ParamCommand as NCommand;
			command.PerformClick();
		}
		/// <summary>
		/// Hiding a command also clears its overflow flag. The parent's commands are then re-laid
		/// out, and the Hidden submenu refreshed so it matches the new arrangement.
		/// </summary>
		private void OnCommandVisibilityToggle(object sender, CommandEventArgs e)
		{
			bool reset = true;

			NCommand pending = e.Command;
			NCommand command = pending.m_Properties.m_ParamCommand as NCommand;

			if(command == null)
				return;

			// The checkbox is toggled first, and the new visibility is then read from m_bChecked.
			pending.Checked ^= reset;

			if(pending.m_bChecked)
				command.m_Properties.m_bVisible = true;
			else
			{
				command.m_Properties.m_bVisible = false;
				command.m_State.m_bOverflowed = false;
			}

			command.SetVisibility(command.m_Properties.m_bVisible, true);
		
			m_Parent.UpdateCommands(true, true);
			RefreshHiddenMenu();
		}
		private void OnReset(object sender, CommandEventArgs e)
		{
			m_Parent.Reset(true);
		}
	}
}
