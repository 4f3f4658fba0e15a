using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;

namespace UiExample
{
	/// <summary>
	/// A form with a command bars manager (a menu bar and a toolbar), a tab control, a status bar
	/// and a progress bar. The Step command advances the progress bar and reports in the status
	/// bar. With a number of seconds as argument the form steps once and closes after that time.
	/// </summary>
	class Program
	{
		[STAThread]
		static void Main(string[] args)
		{
			Form form = new Form();
			form.Text = "UiExample";
			form.Size = new Size(640, 420);

			NTabControl tabs = new NTabControl();
			tabs.Dock = DockStyle.Fill;
			NTabPage page = new NTabPage();
			page.Text = "Progress";
			NProgressBar progress = new NProgressBar();
			progress.Bounds = new Rectangle(20, 20, 300, 24);
			progress.Properties.Maximum = 10;
			page.Controls.Add(progress);
			tabs.TabPages.Add(page);
			NTabPage notes = new NTabPage();
			notes.Text = "Notes";
			tabs.TabPages.Add(notes);

			NStatusBar status = new NStatusBar();
			NStatusBarPanel panel = new NStatusBarPanel("Ready");
			status.Panels.Add(panel);

			form.Controls.Add(tabs);
			form.Controls.Add(status);

			NCommandBarsManager manager = new NCommandBarsManager(form);
			NMenuBar menu = new NMenuBar(manager);
			menu.Text = "Menu";
			NDockingToolbar toolbar = new NDockingToolbar(manager);
			toolbar.Text = "Standard";
			NCommand step = Command("&Step");
			NCommand exit = Command("E&xit");
			NCommand file = Command("&File");
			file.Commands.Add(Command("&Step"));
			file.Commands.Add(exit);
			menu.Commands.Add(file);
			toolbar.Commands.Add(step);
			manager.Toolbars.Add(menu);
			manager.Toolbars.Add(toolbar);

			manager.CommandClicked += delegate(object sender, CommandEventArgs e)
			{
				if (e.Command == exit)
				{
					form.Close();
					return;
				}
				if (e.Command.Properties.Text != "&Step")
					return;
				progress.Properties.Value = Math.Min(progress.Properties.Maximum, progress.Properties.Value + 1);
				panel.Text = "Step " + progress.Properties.Value + " of " + progress.Properties.Maximum;
				Console.WriteLine(panel.Text);
			};

			if (args.Length > 0)
			{
				Timer timer = new Timer();
				timer.Interval = int.Parse(args[0]) * 1000;
				timer.Tick += delegate { timer.Stop(); form.Close(); };
				form.Shown += delegate
				{
					step.PerformClick();
					Console.WriteLine("Toolbars: " + manager.Toolbars.Count + ", tabs: " + tabs.TabPages.Count + ", selected: " + tabs.SelectedTab.Text);
					timer.Start();
				};
			}
			Application.Run(form);
		}

		static NCommand Command(string text)
		{
			NCommand command = new NCommand();
			command.Properties.Text = text;
			command.Properties.Style = CommandStyle.Text;
			return command;
		}
	}
}
