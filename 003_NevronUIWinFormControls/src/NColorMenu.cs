using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region NColorMenu
	/// <summary>
	/// A context menu holding a grid of colours and a "More Colors..." command.
	/// </summary>
	public class NColorMenu : NContextMenu
	{
		#region Constructors
		/// <summary>
		/// Creates the colour menu.
		/// </summary>
		public NColorMenu()
		{
			m_Pane = new NColorPane();
			m_Pane.ColorPicked += new EventHandler(OnPaneColorPicked);
			NControlHostCommand host = new NControlHostCommand();
			host.SetControl(m_Pane);
			Commands.Add(host);

			NCommand more = new NCommand();
			more.m_Properties.m_sText = "More Colors...";
			more.m_Properties.m_bBeginGroup = true;
			more.Click += new CommandEventHandler(OnMoreColors);
			Commands.Add(more);
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised when a colour is picked.
		/// </summary>
		public event EventHandler ColorChanged;
		/// <summary>
		/// Raised when the menu closes.
		/// </summary>
		public event EventHandler Closed;
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the colour the menu marks.
		/// </summary>
		public Color Color
		{
			get { return m_Color; }
			set
			{
				m_Color = value;
				m_Pane.m_Selected = value;
				m_Pane.Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets the button the menu drops from.
		/// </summary>
		public NColorButton OwnerButton
		{
			get { return m_OwnerButton; }
			set { m_OwnerButton = value; }
		}
		#endregion

		#region Methods
		/// <summary>
		/// Shows the colour menu at the screen point and returns at once; Closed reports the end.
		/// </summary>
		public override void Show(Point screenLocation)
		{
			UpdateCommands(true, false);
			m_Menu.Show(screenLocation, false);
		}
		/// <summary>
		/// Measures and lays the menu out again.
		/// </summary>
		public void UpdateCommands(bool measure, bool refresh)
		{
			m_Pane.Size = m_Pane.GetPreferredSize(Size.Empty);
			NControlHostCommand host = (NControlHostCommand)Commands[0];
			host.Width = m_Pane.Width;
			host.Height = m_Pane.Height;
			m_Menu.UpdateCommands(measure, refresh);
		}
		/// <summary>
		/// Raises Closed.
		/// </summary>
		protected override void OnMenuClosed(object sender, EventArgs e)
		{
			base.OnMenuClosed(sender, e);
			if (Closed != null)
				Closed(this, EventArgs.Empty);
		}
		#endregion

		#region Implementation
		private void OnPaneColorPicked(object sender, EventArgs e)
		{
			m_Color = m_Pane.m_Selected;
			m_Menu.Close();
			if (ColorChanged != null)
				ColorChanged(this, EventArgs.Empty);
		}
		private void OnMoreColors(object sender, CommandEventArgs e)
		{
			NColorDialog dialog = new NColorDialog(m_Color);
			NUIManager.ApplyPalette(dialog, m_Menu.m_Renderer.m_Palette);
			if (dialog.ShowDialog() == DialogResult.OK)
			{
				Color = dialog.Color;
				if (ColorChanged != null)
					ColorChanged(this, EventArgs.Empty);
			}
			dialog.Dispose();
		}
		#endregion

		#region Fields
		internal NColorPane m_Pane;
		internal Color m_Color;
		internal NColorButton m_OwnerButton;
		#endregion
	}
	#endregion

	#region NColorPane
	/// <summary>
	/// A grid of colour cells; a click picks the colour under the mouse.
	/// </summary>
	public class NColorPane : Control
	{
		/// <summary>
		/// Creates the pane with the standard 8 x 5 colours.
		/// </summary>
		public NColorPane()
		{
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			m_CellSize = new Size(18, 18);
			Size = GetPreferredSize(Size.Empty);
		}
		/// <summary>
		/// Raised when a colour is picked.
		/// </summary>
		public event EventHandler ColorPicked;
		/// <summary>
		/// Gets or sets the size of a cell, at least 4 x 4.
		/// </summary>
		public Size CellSize
		{
			get { return m_CellSize; }
			set
			{
				m_CellSize = new Size(Math.Max(4, value.Width), Math.Max(4, value.Height));
				Size = GetPreferredSize(Size.Empty);
				Invalidate();
			}
		}
		/// <summary>
		/// Returns the size of the grid.
		/// </summary>
		public override Size GetPreferredSize(Size proposedSize)
		{
			return new Size(Columns * m_CellSize.Width + 4, (s_Colors.Length / Columns) * m_CellSize.Height + 4);
		}
		/// <summary>
		/// Returns the colour of the cell at the point, or Color.Empty.
		/// </summary>
		public Color ColorAt(Point pt)
		{
			int col = (pt.X - 2) / m_CellSize.Width;
			int row = (pt.Y - 2) / m_CellSize.Height;
			int index = row * Columns + col;
			if (pt.X < 2 || pt.Y < 2 || col >= Columns || index < 0 || index >= s_Colors.Length)
				return Color.Empty;
			return s_Colors[index];
		}
		/// <summary>
		/// Draws the cells, the selected one framed.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			for (int i = 0; i < s_Colors.Length; i++)
			{
				Rectangle r = new Rectangle(2 + (i % Columns) * m_CellSize.Width, 2 + (i / Columns) * m_CellSize.Height, m_CellSize.Width, m_CellSize.Height);
				r.Inflate(-2, -2);
				using (SolidBrush brush = new SolidBrush(s_Colors[i]))
					e.Graphics.FillRectangle(brush, r);
				e.Graphics.DrawRectangle(s_Colors[i].ToArgb() == m_Selected.ToArgb() ? Pens.Black : SystemPens.ControlDark, r);
			}
		}
		/// <summary>
		/// Picks the colour under the mouse.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			Color color = ColorAt(e.Location);
			if (color.IsEmpty)
				return;
			m_Selected = color;
			Invalidate();
			if (ColorPicked != null)
				ColorPicked(this, EventArgs.Empty);
		}
		private const int Columns = 8;
		private static readonly Color[] s_Colors = new Color[]
		{
			Color.Black, Color.Brown, Color.Olive, Color.DarkGreen, Color.FromArgb(0, 51, 102), Color.Navy, Color.Indigo, Color.FromArgb(51, 51, 51),
			Color.DarkRed, Color.Orange, Color.FromArgb(128, 128, 0), Color.Green, Color.Teal, Color.Blue, Color.SlateGray, Color.Gray,
			Color.Red, Color.FromArgb(255, 153, 0), Color.YellowGreen, Color.SeaGreen, Color.MediumTurquoise, Color.RoyalBlue, Color.Purple, Color.DarkGray,
			Color.Magenta, Color.Gold, Color.Yellow, Color.Lime, Color.Cyan, Color.DeepSkyBlue, Color.FromArgb(153, 51, 102), Color.Silver,
			Color.Pink, Color.Tan, Color.LightYellow, Color.LightGreen, Color.LightCyan, Color.LightBlue, Color.Lavender, Color.White
		};
		internal Size m_CellSize;
		internal Color m_Selected;
	}
	#endregion

	#region NColorDialog
	/// <summary>
	/// The "More Colors" dialog: edits a colour by its red, green and blue parts.
	/// </summary>
	public class NColorDialog : Form
	{
		/// <summary>
		/// Creates the dialog showing the colour.
		/// </summary>
		public NColorDialog(Color color)
		{
			Text = "Colors";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MinimizeBox = false;
			MaximizeBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(240, 150);
			m_Parts = new NumericUpDown[3];
			string[] names = { "Red", "Green", "Blue" };
			int[] values = { color.R, color.G, color.B };
			for (int i = 0; i < 3; i++)
			{
				Label label = new Label();
				label.Text = names[i];
				label.Location = new Point(10, 12 + i * 28);
				label.AutoSize = true;
				m_Parts[i] = new NumericUpDown();
				m_Parts[i].Maximum = 255;
				m_Parts[i].Value = values[i];
				m_Parts[i].Location = new Point(70, 10 + i * 28);
				m_Parts[i].Width = 60;
				m_Parts[i].ValueChanged += new EventHandler(OnPartChanged);
				Controls.Add(label);
				Controls.Add(m_Parts[i]);
			}
			m_Sample = new Panel();
			m_Sample.Bounds = new Rectangle(150, 10, 80, 80);
			m_Sample.BorderStyle = BorderStyle.FixedSingle;
			Controls.Add(m_Sample);
			Button ok = new Button();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.Location = new Point(70, 115);
			Button cancel = new Button();
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.Location = new Point(155, 115);
			Controls.Add(ok);
			Controls.Add(cancel);
			AcceptButton = ok;
			CancelButton = cancel;
			OnPartChanged(this, EventArgs.Empty);
		}
		/// <summary>
		/// Gets or sets the colour.
		/// </summary>
		public Color Color
		{
			get { return Color.FromArgb((int)m_Parts[0].Value, (int)m_Parts[1].Value, (int)m_Parts[2].Value); }
			set
			{
				m_Parts[0].Value = value.R;
				m_Parts[1].Value = value.G;
				m_Parts[2].Value = value.B;
			}
		}
		private void OnPartChanged(object sender, EventArgs e)
		{
			m_Sample.BackColor = Color;
		}
		internal NumericUpDown[] m_Parts;
		internal Panel m_Sample;
	}
	#endregion
}
