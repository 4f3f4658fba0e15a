using System;
using System.Collections;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Lays out the commands of a command parent by its CommandLayout: in one row or column, in
	/// rows or columns that wrap at the parent's size, or in one column as wide as the widest
	/// command. Commands of a group leave a 6 pixel gap for the separator before them; caption
	/// commands go to the right end of the caption band and the pendant to the bar's far end.
	/// </summary>
	public class NCommandLayoutEngine
	{
		#region Constructors
		/// <summary>
		/// Creates the layout of the parent's commands.
		/// </summary>
		public NCommandLayoutEngine(NCommandParent parent)
		{
			m_Parent = parent;
			m_LayoutRows = new NLayoutRows();
			m_Positions = new Hashtable();
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Places every visible command; the commands that are laid out are marked displayed.
		/// </summary>
		public void Arrange()
		{
			m_LayoutRows.m_lRows.Clear();
			m_Positions.Clear();
			m_Size = Size.Empty;

			NCommandCollection commands = m_Parent.m_Commands;
			if (commands == null)
				return;

			CommandLayout layout = m_Parent.m_CommandLayout;
			bool horizontal = layout == CommandLayout.HorizontalSingleRow || layout == CommandLayout.HorizontalWrapping;
			bool wrap = layout == CommandLayout.HorizontalWrapping || layout == CommandLayout.VerticalWrapping;

			int left = 2;
			int top = 2;
			if (m_Parent.m_bShowGrip)
			{
				if (horizontal)
					left += m_Parent.m_GripperSize;
				else
					top += m_Parent.m_GripperSize;
			}
			if (m_Parent.m_bHasCaption)
				top += m_Parent.m_CaptionMargin;

			int limit = horizontal ? m_Parent.Width : m_Parent.Height;
			int maxWidth = 0;
			Row row = new Row(new Point(left, top));
			int x = left;
			int y = top;

			foreach (NCommand command in commands)
			{
				NCommandState state = command.m_State;
				if (command.m_CommandType == CommandMeaning.Caption)
				{
					PlaceCaptionCommand(command);
					continue;
				}
				// The pendant places itself at the bar's far end, outside the flow.
				if (command.m_CommandType == CommandMeaning.Pendant)
				{
					command.SetLocation(Point.Empty);
					state.m_bDisplayed = state.Visible;
					continue;
				}
				if (!state.Visible || state.m_NoLayout)
				{
					state.m_bDisplayed = false;
					continue;
				}

				Size size = state.m_Bounds.Size;
				int gap = command.m_Properties.m_bBeginGroup && row.m_Count > 0 ? 6 : 0;
				if (horizontal)
				{
					if (wrap && row.m_Count > 0 && x + gap + size.Width > limit)
					{
						CloseRow(row);
						y += row.m_Size.Height;
						row = new Row(new Point(left, y));
						x = left;
						gap = 0;
					}
					x += gap;
					PlaceCommand(command, new Point(x, y), row);
					x += size.Width;
					row.m_Size.Width = x - row.m_Location.X;
					row.m_Size.Height = Math.Max(row.m_Size.Height, size.Height);
				}
				else
				{
					if (wrap && row.m_Count > 0 && y + gap + size.Height > limit)
					{
						CloseRow(row);
						x += row.m_Size.Width;
						row = new Row(new Point(x, top));
						y = top;
						gap = 0;
					}
					y += gap;
					PlaceCommand(command, new Point(x, y), row);
					y += size.Height;
					row.m_Size.Height = y - row.m_Location.Y;
					row.m_Size.Width = Math.Max(row.m_Size.Width, size.Width);
				}
				maxWidth = Math.Max(maxWidth, size.Width);
			}
			CloseRow(row);

			if (layout == CommandLayout.VerticalMaxWidth)
			{
				foreach (DictionaryEntry entry in m_Positions)
				{
					NCommand command = (NCommand)entry.Key;
					command.m_State.m_Bounds.Width = maxWidth;
				}
			}

			foreach (Row each in m_LayoutRows.m_lRows)
			{
				m_Size.Width = Math.Max(m_Size.Width, each.m_Location.X + each.m_Size.Width - left);
				m_Size.Height = Math.Max(m_Size.Height, each.m_Location.Y + each.m_Size.Height - top);
			}
		}
		/// <summary>
		/// Returns the size the laid out commands take, without the parent's margins, gripper and
		/// caption.
		/// </summary>
		public Size GetPrefferedSize()
		{
			Arrange();
			return m_Size;
		}
		/// <summary>
		/// Returns the row or column the command was laid out in, or null.
		/// </summary>
		public NCommandLayoutPosition GetCommandLayoutPosition(NCommand command)
		{
			return m_Positions[command] as NCommandLayoutPosition;
		}
		/// <summary>
		/// Lays a floating bar out again after it was resized.
		/// </summary>
		internal void Rearrange()
		{
			Arrange();
			m_Parent.Invalidate();
		}
		#endregion

		#region Implementation
		private void PlaceCommand(NCommand command, Point location, Row row)
		{
			command.SetLocation(location);
			command.m_State.m_bDisplayed = true;
			row.m_Count++;
			row.m_Commands.Add(command);
		}
		private void CloseRow(Row row)
		{
			if (row.m_Count == 0)
				return;

			m_LayoutRows.m_lRows.Add(row);
			NCommandLayoutPosition position = new NCommandLayoutPosition(row.m_Location, row.m_Size);
			foreach (NCommand command in row.m_Commands)
				m_Positions[command] = position;
		}
		private void PlaceCaptionCommand(NCommand command)
		{
			Size size = command.m_State.m_Bounds.Size;
			if (!m_Parent.m_bHasCaption)
			{
				command.m_State.m_bDisplayed = false;
				return;
			}
			int y = Math.Max(0, (m_Parent.m_CaptionMargin - size.Height) / 2);
			command.SetLocation(new Point(m_Parent.Width - size.Width - 2, y));
			command.m_State.m_bDisplayed = true;
		}
		#endregion

		#region Fields
		internal NCommandParent m_Parent;
		/// <summary>
		/// The rows (or columns) of the last layout.
		/// </summary>
		internal NLayoutRows m_LayoutRows;
		private Hashtable m_Positions;
		private Size m_Size;
		#endregion
	}

	/// <summary>
	/// The rows of a command layout.
	/// </summary>
	public class NLayoutRows
	{
		/// <summary>
		/// The Row objects, first to last.
		/// </summary>
		internal ArrayList m_lRows = new ArrayList();
	}

	/// <summary>
	/// One row (or column) of a command layout.
	/// </summary>
	public class Row
	{
		internal Row(Point location)
		{
			m_Location = location;
		}
		internal Point m_Location;
		internal Size m_Size;
		internal int m_Count;
		internal ArrayList m_Commands = new ArrayList();
	}

	/// <summary>
	/// The row or column a command was laid out in.
	/// </summary>
	public class NCommandLayoutPosition
	{
		internal NCommandLayoutPosition(Point location, Size size)
		{
			m_Location = location;
			m_Size = size;
		}
		internal Point m_Location;
		internal Size m_Size;
	}
}
