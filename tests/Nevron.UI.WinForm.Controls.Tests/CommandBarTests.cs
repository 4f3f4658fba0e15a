/*
 * Drives the command bars, docks, menus and popups on shown forms, calling protected and internal
 * mouse and keyboard handlers through reflection as window messages would. Host gives most tests
 * one setup: a 600 by 400 form whose manager gets a menu bar and then a toolbar, in rows 0 and 1
 * of the top dock. It runs Application.DoEvents so that handles and layout exist before bounds are
 * read. Menus that run their own message loop are driven by a delegate queued with BeginInvoke
 * before the show call, so it runs while the menu is open. Press holds a modifier in Mono's X11
 * key table while the keyboard manager filters a key message.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

// WinForms under Mono and X11 must not run on two threads at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// The command model, the command bars with their docks, and
	/// the menus and popups.
	/// </summary>
	public class CommandBarTests
	{
		#region Helpers
		// The mouse and keyboard handlers are protected or internal; the tests call them as the
		// window messages would.
		static object Call(object target, string name, params object[] args)
		{
			// Searches from the runtime type up through its bases, one declaring type at a time,
			// and invokes the first method whose name and parameter count match. Overloads with
			// equal counts are not told apart, and a miss throws MissingMethodException.
			for (Type t = target.GetType(); t != null; t = t.BaseType)
				foreach (MethodInfo m in t.GetMethods(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
					if (m.Name == name && m.GetParameters().Length == args.Length)
						return m.Invoke(target, args);
			throw new MissingMethodException(name);
		}
		static object Get(object target, string name)
		{
			// At each level a field is tried before a property, most derived type first, so a
			// member in a subclass hides a same-named member of a base.
			for (Type t = target.GetType(); t != null; t = t.BaseType)
			{
				FieldInfo f = t.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly);
				if (f != null) return f.GetValue(target);
				PropertyInfo p = t.GetProperty(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly);
				if (p != null) return p.GetValue(target, null);
			}
			throw new MissingMemberException(name);
		}
		static Point Center(NCommand c)
		{
			Rectangle r = c.VisualState.Bounds;
			// Uses integer division: bounds at (10, 2) sized 41 by 20 give (30, 12).
			return new Point(r.X + r.Width / 2, r.Y + r.Height / 2);
		}
		static void Down(Control c, NCommand comm)
		{
			// Sends a single left press at the command's centre, using the bounds as coordinates
			// of the control that receives the message.
			Call(c, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, Center(comm).X, Center(comm).Y, 0));
		}
		static void Click(Control c, NCommand comm)
		{
			// A press and a release at the same point make one click.
			Down(c, comm);
			Call(c, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, Center(comm).X, Center(comm).Y, 0));
		}
		static NCommand Command(string text, params NCommand[] children)
		{
			NCommand comm = new NCommand();
			comm.Properties.Text = text;
			// Sets text style. Any children become sub-commands, so the command gets a popup.
			comm.Properties.Style = CommandStyle.Text;
			foreach (NCommand child in children)
				comm.Commands.Add(child);
			return comm;
		}
		// Control.ModifierKeys reads Mono's X11 key state: a test holds a modifier down there as a
		// pressed key would, and hands the key message to the application's key filter.
		static bool Press(Keys modifier, int msg, Keys key)
		{
			// Outside Mono's X11 backend GetType returns null, and this chain of calls throws.
			object keyboard = typeof(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
			byte[] state = (byte[])Get(keyboard, "key_state_table");
			state[(int)modifier] = 0x80;
			// The finally below releases the modifier even if the filter throws, so no later test
			// sees it held.
			try
			{
				Message m = Message.Create(IntPtr.Zero, msg, (IntPtr)key, IntPtr.Zero);
				// Returns whether the keyboard manager handled the message.
				return NKeyboardManager.Instance.PreFilterMessage(ref m);
			}
			finally { state[(int)modifier] = 0; }
		}
		static NMenuWindow MenuOf(NCommand comm)
		{
			// Reads the command's popup, which is null once it closes; tests use this to check
			// that a menu chain shut.
			return (NMenuWindow)Get(comm, "m_Menu");
		}
		static NCommandBarsManager Host(Form form, out NMenuBar menu, out NDockingToolbar bar)
		{
			form.Size = new Size(600, 400);
			NCommandBarsManager manager = new NCommandBarsManager(form);
			menu = new NMenuBar(manager);
			menu.Text = "Menu";
			bar = new NDockingToolbar(manager);
			bar.Text = "Standard";
			// The order of adding sets the rows: the menu bar takes row 0 and the toolbar row 1.
			manager.Toolbars.Add(menu);
			manager.Toolbars.Add(bar);
			form.Show();
			Application.DoEvents();
			return manager;
		}
		// Each command follows the gripper and the command before it, ends before the pendant and
		// gives its whole text room along the bar.
		static void AssertLaidOutBeforeThePendant(NDockingToolbar bar, bool horizontal)
		{
			NCommandRenderer renderer = (NCommandRenderer)Get(bar, "m_Renderer");
			Rectangle pendant = bar.Commands[CommandMeaning.Pendant].VisualState.Bounds;
			// Starts at the gripper's end and, after each command, moves to that command's far
			// edge. With a gripper of 7, a first command starting at 7 to 9 is accepted and one at
			// 10 is rejected.
			int end = (int)Get(bar, "m_GripperSize");
			foreach (NCommand c in bar.GetCommands())
			{
				Rectangle r = c.VisualState.Bounds;
				Rectangle text = (Rectangle)Call(renderer, "GetTextRect", c);
				// The width along the bar is compared with the text rectangle's width when
				// horizontal and with its height when vertical.
				int width = TextRenderer.MeasureText(c.Properties.Text, bar.Font).Width;
				Assert.InRange(horizontal ? r.Left - end : r.Top - end, 0, 2);
				Assert.True(horizontal ? r.Right <= pendant.Left : r.Bottom <= pendant.Top);
				Assert.True(horizontal ? text.Left >= r.Left && text.Right <= r.Right && text.Width >= width : text.Top >= r.Top && text.Bottom <= r.Bottom && text.Height >= width);
				end = horizontal ? r.Right : r.Bottom;
			}
		}
		#endregion

		#region Jobs
		[Fact]
		public void ManagerDocksMenuBarAndToolbarInRowsOfTheTopDock()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				menu.Commands.Add(Command("&File"));
				bar.Commands.Add(Command("Save"));
				NToolbarDock top = manager.GetDock(DockStyle.Top);

				Assert.Same(form, top.Parent);
				Assert.Same(top, menu.Parent);
				Assert.Same(top, bar.Parent);
				Assert.Equal(0, menu.RowIndex);
				Assert.Equal(1, bar.RowIndex);
				// The menu bar spans the form's client width, the toolbar sits right below it, and
				// the dock ends at the toolbar's bottom.
				Assert.Equal(form.ClientSize.Width, menu.Width);
				Assert.Equal(menu.Bottom, bar.Top);
				Assert.Equal(bar.Bottom, top.Height);

				NUIPalette palette = new NUIPalette();
				palette.m_ColorTable.m_Control.CustomColor = Color.Purple;
				// A custom colour on the palette's control entry reaches the top dock's palette.
				// ToArgb is compared because Color equality also compares names, and Color.Purple
				// would not equal the same colour built from ARGB.
				manager.ApplyPalette(palette);
				Assert.Equal(Color.Purple.ToArgb(), top.Palette.m_ColorTable.m_Control.Color.ToArgb());

				// Once its host is gone, the manager docks on a new one.
				form.Dispose();
				using (Form other = new Form())
				{
					manager.ParentControl = other;
					Assert.False(manager.GetDock(DockStyle.Top).IsDisposed);
					Assert.Same(other, manager.GetDock(DockStyle.Top).Parent);
				}
				manager.Dispose();
			}
		}

		[Fact]
		public void ToolbarsAreSizedToTheirCommandsDockedTopFloatingOrLeftAndTheMenuBarKeepsOneRow()
		{
			using (Form form = new Form())
			{
				form.Size = new Size(600, 400);
				NCommandBarsManager manager = new NCommandBarsManager(form);
				NMenuBar menu = new NMenuBar(manager);
				NDockingToolbar bar = new NDockingToolbar(manager);
				bar.Text = "Standard";
				foreach (string text in new[] { "&File", "&Edit", "&View" })
					menu.Commands.Add(Command(text));
				bar.Commands.Add(Command("&Step"));
				bar.Commands.Add(Command("Continue"));
				manager.Toolbars.Add(menu);
				manager.Toolbars.Add(bar);
				form.Show();
				Application.DoEvents();

				// All three menu items share the top of 2, so the menu bar kept them on one row.
				Assert.Equal(new[] { 2, 2, 2 }, new[] { menu.Commands[0].VisualState.Bounds.Top, menu.Commands[1].VisualState.Bounds.Top, menu.Commands[2].VisualState.Bounds.Top });
				Assert.Equal(menu.Bottom, bar.Top);
				AssertLaidOutBeforeThePendant(bar, true);
				// When floating, the two commands lie side by side on one line.
				bar.Dock = DockStyle.None;
				Application.DoEvents();
				System.Collections.ArrayList floating = bar.GetCommands();
				Assert.Equal(((NCommand)floating[0]).VisualState.Bounds.Top, ((NCommand)floating[1]).VisualState.Bounds.Top);
				// Docked left, the same layout rules hold along the vertical axis.
				bar.Dock = DockStyle.Left;
				AssertLaidOutBeforeThePendant(bar, false);
				manager.Dispose();
			}
		}

		[Fact]
		public void MaximizedDocumentButtonsOnTheMenuBarTakeTheCommandSize()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				// With MDI enabled, maximizing a document child adds buttons for it to the menu
				// bar.
				menu.MdiEnabled = true;
				menu.Commands.Add(Command("&File"));
				NMdiHost host = new NMdiHost();
				host.Dock = DockStyle.Fill;
				form.Controls.Add(host);
				host.AddDocument(new NUIDocument("Doc", -1, new TextBox()));
				Application.DoEvents();

				// Called directly, as the child would be on a maximize message.
				Call(host.ActiveChild, "OnMaximized");

				System.Collections.ArrayList buttons = menu.Commands.GetCommands(CommandMeaning.Mdi, false);
				// The test expects four such buttons, each of the bar's command size, with the
				// last one flush with the bar's right edge.
				Assert.Equal(4, buttons.Count);
				foreach (NCommand button in buttons)
					Assert.Equal(menu.CommandSize, button.VisualState.Bounds.Size);
				Assert.Equal(menu.Width, ((NCommand)buttons[3]).VisualState.Bounds.Right);
				manager.Dispose();
			}
		}

		[Fact]
		public void CommandClickBubblesToBarAndManagerAndShortcutsReachTheirCommand()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				NCommand save = Command("Save");
				NCommand open = Command("Open");
				open.Properties.Shortcut = new NShortcut(Keys.O, Keys.Control);
				NCommand file = Command("&File", open);
				menu.Commands.Add(file);
				bar.Commands.Add(save);
				int saves = 0, opens = 0, barClicks = 0, managerClicks = 0;
				save.Click += delegate { saves++; };
				open.Click += delegate { opens++; };
				bar.CommandClick += delegate { barClicks++; };
				manager.CommandClicked += delegate { managerClicks++; };
				TextBox box = new TextBox();
				form.Controls.Add(box);
				// Focus sits in an ordinary text box, away from the bars, when the shortcuts
				// arrive.
				box.Focus();

				Click(bar, save);
				// Ctrl+O reaches Open inside the closed File menu. Ctrl+P matches no command and
				// is not handled.
				Assert.True(manager.Toolbars.ProcessShortcut(new KeyEventArgs(Keys.O | Keys.Control)));
				Assert.False(manager.Toolbars.ProcessShortcut(new KeyEventArgs(Keys.P | Keys.Control)));
				// The same shortcut, sent as a key message through the application filter with
				// Ctrl held, clicks Open again.
				Assert.True(Press(Keys.ControlKey, 0x0100, Keys.O));

				// The mouse click counts once each for Save, the bar and the manager. Each of the
				// two shortcuts counts only for Open and the manager, because Open sits on the
				// menu bar. That gives 1, 2, 1 and 3.
				Assert.Equal(1, saves);
				Assert.Equal(2, opens);
				Assert.Equal(1, barClicks);
				Assert.Equal(3, managerClicks);
				manager.Dispose();
			}
		}

		[Fact]
		public void ToolbarFloatsInItsWindowAndDocksBackIntoItsRow()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				bar.Commands.Add(Command("Save"));

				bar.Dock = DockStyle.None;
				Application.DoEvents();
				// Floating puts the bar in a floating window whose client area matches the bar,
				// and adds a caption command that goes away when the bar docks again.
				Assert.IsType<NFloatingWindow>(bar.Parent);
				Assert.Equal(bar.Size, bar.Parent.ClientSize);
				NCommand close = bar.Commands[CommandMeaning.Caption];
				Assert.NotNull(close);

				bar.Dock = DockStyle.Top;
				Assert.Same(manager.GetDock(DockStyle.Top), bar.Parent);
				// Docking back to the top restores row 1.
				Assert.Equal(1, bar.RowIndex);
				Assert.Null(bar.Commands[CommandMeaning.Caption]);

				bar.Dock = DockStyle.Left;
				Assert.Same(manager.GetDock(DockStyle.Left), bar.Parent);
				// Docked left, the bar lays out its commands in one vertical column.
				Assert.Equal(CommandLayout.VerticalSingleColumn, (CommandLayout)Get(bar, "m_CommandLayout"));
				manager.Dispose();
			}
		}

		[Fact]
		public void CaptionCloseCommandHidesAFloatingToolbar()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				bar.Commands.Add(Command("Save"));
				bar.Dock = DockStyle.None;
				Application.DoEvents();

				// Clicking the caption command hides both the bar and its floating window.
				Click(bar, bar.Commands[CommandMeaning.Caption]);

				Assert.False(bar.Visible);
				Assert.False(bar.Parent.Visible);
				manager.Dispose();
			}
		}

		[Fact]
		public void PendantAddRemoveEntryHidesAndShowsItsCommand()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				NCommand cut = Command("Cut");
				bar.Commands.Add(Command("Save"));
				bar.Commands.Add(cut);
				NCommand pendant = bar.Commands[CommandMeaning.Pendant];

				// Pressing the pendant opens an options menu whose first entry opens the
				// add-or-remove list.
				Down(bar, pendant);
				NMenuWindow options = MenuOf(pendant);
				Assert.True(options.Visible);
				NCommand addRemove = options.Commands[0];
				Down(options, addRemove);
				NMenuWindow entries = MenuOf(addRemove);
				// The list names each command on the bar, followed by a reset entry; a check mark
				// means the command is shown.
				Assert.Equal(new[] { "Save", "Cut", "&Reset Toolbar" }, new[] { entries.Commands[0].Properties.Text, entries.Commands[1].Properties.Text, entries.Commands[2].Properties.Text });
				Assert.True(entries.Commands[1].Checked);
				// Clicking Cut's entry hides Cut and closes the whole menu chain, so the pendant
				// has no menu left.
				Click(entries, entries.Commands[1]);

				Assert.False(cut.Properties.Visible);
				Assert.Null(MenuOf(pendant));
				manager.Dispose();
			}
		}

		[Fact]
		public void MenuBarItemOpensItsPopupAndAClickClosesIt()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				NCommand recent = Command("a.txt");
				NCommand open = Command("&Open");
				NCommand file = Command("&File", open, Command("&Recent", recent));
				menu.Commands.Add(file);
				int clicks = 0;
				recent.Click += delegate { clicks++; };

				Down(menu, file);
				NMenuWindow popup = MenuOf(file);
				Assert.True(popup.Visible);
				Assert.Equal(CommandState.DroppedDown, file.VisualState.State);
				// The popup opens below the item, measured in screen coordinates with one pixel of
				// overlap allowed.
				Assert.True(popup.Top >= menu.PointToScreen(Point.Empty).Y + file.VisualState.Bounds.Bottom - 1);
				// Index 1 is the Recent entry, and its submenu opens to the right of the popup's
				// middle.
				Down(popup, popup.Commands[1]);
				NMenuWindow sub = MenuOf(popup.Commands[1]);
				Assert.True(sub.Left > popup.Left + popup.Width / 2);
				// Clicking the nested item raises its Click once, closes every open menu and
				// returns File to its default state.
				Click(sub, recent);

				Assert.Equal(1, clicks);
				Assert.Null(MenuOf(file));
				Assert.Equal(CommandState.Default, file.VisualState.State);
				manager.Dispose();
			}
		}

		[Fact]
		public void KeyboardLoopOpensByMnemonicMovesWithArrowsAndClicksWithReturn()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				NCommand open = Command("&Open");
				NCommand close = Command("&Close");
				menu.Commands.Add(Command("&File", open, close));
				menu.Commands.Add(Command("&Edit", Command("&Undo")));
				int closes = 0;
				close.Click += delegate { closes++; };

				// KeyboardTool is read through reflection so keys can be fed to it as the loop
				// would receive them.
				menu.EnterLoop();
				object keys = Get(menu, "KeyboardTool");
				Assert.True(menu.LoopEntered);
				// The mnemonic 'f' opens File with its first item, Open, hovered. Down then moves
				// to Close, and Return clicks it, which ends the loop with nothing dropped down.
				Assert.True((bool)Call(keys, "ProcessChar", 'f'));
				NMenuWindow popup = MenuOf(menu.Commands[0]);
				Assert.Same(open, popup.Commands[CommandState.Hovered]);
				Call(keys, "ProcessKey", Keys.Down);
				Assert.Same(close, popup.Commands[CommandState.Hovered]);
				Call(keys, "ProcessKey", Keys.Return);

				Assert.Equal(1, closes);
				Assert.False(menu.LoopEntered);
				Assert.Null(menu.Commands[CommandState.DroppedDown]);

				menu.EnterLoop();
				// Escape leaves the loop.
				Call(keys, "ProcessKey", Keys.Escape);
				Assert.False(menu.LoopEntered);

				// Alt with 'f', sent through the keyboard filter, enters the loop. Two Down
				// presses are then needed to reach Close, where the plain mnemonic earlier needed
				// one.
				Assert.True(Press(Keys.Menu, 0x0106, (Keys)'f'));
				Assert.True(menu.LoopEntered);
				Call(keys, "ProcessKey", Keys.Down);
				Call(keys, "ProcessKey", Keys.Down);
				Call(keys, "ProcessKey", Keys.Return);
				Assert.Equal(2, closes);
				manager.Dispose();
			}
		}

		[Fact]
		public void ContextMenuShowsAtAPointAndRaisesCommandClickFromASubmenu()
		{
			using (Form form = new Form())
			using (NContextMenu context = new NContextMenu())
			{
				form.Show();
				NCommand deep = Command("Deep");
				NCommand more = Command("More", deep);
				context.Commands.Add(Command("First"));
				context.Commands.Add(more);
				object clicked = null;
				context.CommandClick += delegate(object sender, CommandEventArgs e) { clicked = e.Command; };
				MenuWindow window = (MenuWindow)Get(context, "m_Menu");
				Point shownAt = Point.Empty;
				// Queued before Show, which runs its own message loop, this delegate runs while
				// the menu is open. It records where the window appeared, opens More's submenu and
				// clicks Deep.
				form.BeginInvoke(new MethodInvoker(delegate
				{
					shownAt = window.Location;
					Down(window, more);
					Click(MenuOf(more), deep);
				}));

				context.Show(new Point(120, 90));

				// The menu appears at the exact point given, the context raises CommandClick for
				// the submenu item, and the window is hidden afterwards.
				Assert.Equal(new Point(120, 90), shownAt);
				Assert.Same(deep, clicked);
				Assert.False(window.Visible);
			}
		}

		[Fact]
		public void OptionColourAndControlDropDownButtonsDropTheirMenus()
		{
			using (Form form = new Form())
			{
				form.Show();
				NOptionButton option = new NOptionButton();
				NCommand one = Command("One");
				option.Commands.Add(one);
				NColorButton colour = new NColorButton();
				NControlDropDownButton dropDown = new NControlDropDownButton();
				TextBox box = new TextBox();
				dropDown.DropDownControl = box;
				form.Controls.AddRange(new Control[] { option, colour, dropDown });
				int optionClicks = 0, optionCloses = 0;
				// The click handler hides the options itself, which raises CloseDropDown once.
				option.CommandClick += delegate { optionClicks++; option.HideOptions(); };
				option.CloseDropDown += delegate { optionCloses++; };
				Control boxParent = null;

				// Queued so that the click on One lands once the option menu is open.
				form.BeginInvoke(new MethodInvoker(delegate { Click((Control)Get(Get(option, "m_ContextMenu"), "m_Menu"), one); }));
				option.ShowOptions();
				colour.ShowOptions();
				// The colour pane comes from a non-public method and must be visible and created
				// before a mouse-up picks a cell.
				NColorPane pane = (NColorPane)colour.GetType().GetMethod("GetColorPane", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(colour, null);
				Assert.True(pane.Parent.Visible && pane.Created);
				// The expected colour is later read with ColorAt at this same point, so the check
				// does not depend on the pane's cells.
				Call(pane, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 2 + pane.CellSize.Width * 2 + 3, 5, 0));
				form.BeginInvoke(new MethodInvoker(delegate
				{
					MenuWindow window = (MenuWindow)Get(Get(dropDown, "m_ContextMenu"), "m_Menu");
					// Recorded while the drop-down is open: the hosted box's parent, which the
					// test expects to be the menu window.
					boxParent = box.Created ? box.Parent : null;
					// Return through the menu's keyboard hook closes the drop-down with
					// DialogResult.OK.
					Call(Get(window, "m_lifHook"), "ProcessKey", Keys.Return);
				}));
				dropDown.ShowOptions();

				Assert.Equal(1, optionClicks);
				Assert.Equal(1, optionCloses);
				Assert.Equal(pane.ColorAt(new Point(2 + pane.CellSize.Width * 2 + 3, 5)), colour.Color);
				Assert.False(pane.Parent.Visible);
				Assert.IsType<MenuWindow>(boxParent);
				Assert.Equal(DialogResult.OK, dropDown.DialogResult);
			}
		}

		[Fact]
		public void TooltipShowsAfterItsDelayAndHidesAfterTheHideDelay()
		{
			using (Form form = new Form())
			using (NTooltip tip = new NTooltip())
			{
				form.Show();
				// A zero show delay makes SetTooltip show the tooltip and create its window at
				// once.
				tip.ShowDelay = 0;
				tip.HideDelay = 50;
				tip.SetTooltip(form, "Saves the drawing");
				Assert.True(tip.Visible && ((Control)Get(tip, "m_Window")).IsHandleCreated);
				Assert.Equal("Saves the drawing", tip.Text);

				// Removal with true keeps the tooltip visible for now. Messages are then pumped
				// for up to three seconds so the 50 ms hide delay can hide it.
				tip.RemoveTooltip(true);
				Assert.True(tip.Visible);
				DateTime end = DateTime.Now.AddSeconds(3);
				while (tip.Visible && DateTime.Now < end)
					Application.DoEvents();
				Assert.False(tip.Visible);
			}
		}
		#endregion

		#region Rules
		[Fact]
		public void ContextSharesEnabledAndCheckedStateWithItsCommands()
		{
			using (NCommandBarsManager manager = new NCommandBarsManager())
			{
				// One context backs both commands, so checked and enabled changes made on it show
				// on each.
				NCommandContext context = NCommandContext.CreateContext("Bold", 7, null, -1, -1, new NShortcut(Keys.B, Keys.Control), false);
				manager.Contexts.Add(context);
				NCommand onBar = NCommand.FromContext(context);
				NCommand inMenu = NCommand.FromContext(context);
				int executed = 0;
				context.Executed += delegate { executed++; };

				context.SetChecked(true);
				context.SetEnabled(false);
				Assert.True(onBar.Checked && inMenu.Checked);
				Assert.False(onBar.Enabled || inMenu.Enabled);
				// While the context is disabled, a click executes nothing.
				inMenu.PerformClick();
				Assert.Equal(0, executed);

				context.SetEnabled(true);
				// Once re-enabled, the Ctrl+B shortcut through the command manager and a click
				// each execute the context, for two runs in all.
				Assert.True(manager.CommandManager.ProcessShortcut(new KeyEventArgs(Keys.B | Keys.Control)));
				onBar.PerformClick();
				Assert.Equal(2, executed);
			}
		}

		[Fact]
		public void ExecutingFiresBeforeExecutedAndACancelStopsTheCommand()
		{
			using (NCommandBarsManager manager = new NCommandBarsManager())
			{
				NCommandContext context = NCommandContext.CreateContext("Print", 2, null, -1, -1, null, false);
				manager.Contexts.Add(context);
				NCommand print = NCommand.FromContext(context);
				string log = "";
				manager.CommandContextExecuting += delegate { log += "m"; };
				context.Executed += delegate { log += "x"; };

				// The first click logs the manager's Executing and then Executed, giving "mx". The
				// second click runs the context's own Executing, which logs "c" and cancels, so
				// neither the manager handler nor Executed runs again.
				print.PerformClick();
				context.Executing += delegate(object sender, CommandContextCancelEventArgs e) { log += "c"; e.Cancel = true; };
				print.PerformClick();

				Assert.Equal("mxc", log);
			}
		}

		[Fact]
		public void ToolbarCommandsDrawTheirImagesFromTheManagerImageList()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				manager.ImageList = new ImageList();
				foreach (Color colour in new[] { Color.Red, Color.Green, Color.Blue })
				{
					Bitmap image = new Bitmap(16, 16);
					using (Graphics g = Graphics.FromImage(image))
						g.Clear(colour);
					manager.ImageList.Images.Add(image);
				}
				// The 2 passed here matches the blue bitmap's place in the manager's list, which
				// the pixel at the command's centre must show.
				NCommand save = NCommand.FromContext(NCommandContext.CreateContext("Save", 1, null, 2, -1, null, false));
				bar.Commands.Add(save);

				using (Bitmap shot = new Bitmap(bar.Width, bar.Height))
				{
					// The bar is drawn to a bitmap of its own size, so the command's bounds serve
					// as pixel coordinates.
					bar.DrawToBitmap(shot, new Rectangle(Point.Empty, bar.Size));
					Assert.Equal(Color.Blue.ToArgb(), shot.GetPixel(Center(save).X, Center(save).Y).ToArgb());
				}
				manager.Dispose();
			}
		}

		[Fact]
		public void ComboBoxCommandsKeepTheItemsOfTheirContext()
		{
			NComboBoxCommandContext context = new NComboBoxCommandContext();
			context.Items.Add(new NListBoxItem("Arial"));
			context.Items.Add(new NListBoxItem("Courier"));

			// The command built from the context lists the context's two items and takes the text
			// of the selected one.
			NComboBoxCommand combo = (NComboBoxCommand)NCommand.FromContext(context);
			combo.HostedControl.SelectedIndex = 1;

			Assert.Equal(2, combo.HostedControl.Items.Count);
			Assert.Equal("Courier", combo.ControlText);
			// Text set on the context shows on the command as well.
			context.ControlText = "Arial";
			Assert.Equal("Arial", context.ControlText);
			Assert.Equal("Arial", combo.ControlText);
		}

		/// <summary>
		/// Supplies three fixed items and records the selection count passed on commit.
		/// </summary>
		class UndoContext : NListBoxCommandContext
		{
			public int Committed;
			protected override void PopulateList(NListBox list)
			{
				list.Items.AddRange(new NListBoxItem[] { new NListBoxItem("Move"), new NListBoxItem("Resize"), new NListBoxItem("Delete") });
			}
			protected override void OnSelectionCommited(int selectionCount)
			{
				Committed = selectionCount;
			}
		}

		[Fact]
		public void ListBoxCommandListsItsContextItemsAndCommitsTheSelectedRange()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				UndoContext context = new UndoContext();
				NListBoxCommand undo = (NListBoxCommand)NCommand.FromContext(context);
				// Always dropping down makes the press below open the list.
				undo.Properties.DropDownBehaviour = DropDownBehaviour.AlwaysDropDown;
				bar.Commands.Add(undo);

				Down(bar, undo);
				NPopupListBox list = (NPopupListBox)Get(undo, "m_List");
				Assert.Equal(3, list.Items.Count);
				// The list opens with the first item selected. Down through the menu's hook
				// extends the selection to two items, and a mouse-up commits that count.
				Assert.Equal(new[] { 0 }, new[] { list.SelectedIndices[0] });
				Assert.True((bool)Call(Get(MenuOf(undo), "m_lifHook"), "ProcessKey", Keys.Down));
				Assert.Equal(2, list.SelectedIndices.Count);
				Call(list, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0));

				Assert.Equal(2, context.Committed);
				manager.Dispose();
			}
		}

		[Fact]
		public void ResetRebuildsAToolbarFromTheTopLevelContextsOfItsRange()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				NShortcut none = new NShortcut(Keys.None, Keys.None);
				manager.Contexts.Add(NCommandContext.CreateContext("Copy", 1, null, -1, 5, none, false));
				manager.Contexts.Add(NCommandContext.CreateContext("Other", 2, null, -1, 6, none, false));
				manager.Contexts.Add(NCommandContext.CreateContext("Paste", 3, null, -1, 5, none, false));
				bar.Commands.Add(Command("Temporary"));
				// Reset rebuilds the bar from the contexts with range 5, Copy and Paste. It drops
				// the Temporary command and skips Other, whose range is 6, and the new commands
				// use the manager's contexts.
				bar.DefaultRangeID = 5;

				bar.Reset(false);

				Assert.Equal(new[] { "Copy", "Paste" }, Array.ConvertAll(bar.GetCommands().ToArray(), c => ((NCommand)c).Properties.Text));
				Assert.Same(manager.CommandManager.GetContext(1), ((NCommand)bar.GetCommands()[0]).Context);
				manager.Dispose();
			}
		}

		[Fact]
		public void RowIndexMovesAToolbarToAnotherRowAndHiddenToolbarsTakeNoSpace()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				bar.Commands.Add(Command("Save"));
				NDockingToolbar second = new NDockingToolbar(manager);
				second.Commands.Add(Command("Cut"));
				manager.Toolbars.Add(second);
				NToolbarDock top = manager.GetDock(DockStyle.Top);
				// A third toolbar added to the manager lands in row 2.
				Assert.Equal(2, second.RowIndex);

				// Moving it to row 1 puts it level with the first toolbar and to its right.
				second.RowIndex = 1;
				Assert.Equal(1, second.RowIndex);
				Assert.Equal(bar.Top, second.Top);
				Assert.True(second.Left >= bar.Right);
				int height = top.Height;

				// Hidden toolbars take no room, so the dock shrinks to the menu bar's height.
				bar.Visible = false;
				second.Visible = false;
				Assert.True(top.Height < height);
				Assert.Equal(menu.Height, top.Height);
				manager.Dispose();
			}
		}

		[Fact]
		public void ToolbarRefusesADockItMayNotUse()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Host(form, out menu, out bar);
				// Both dock requests below are refused, so the bar stays docked at the top.
				bar.CanDockBottom = false;
				bar.CanFloat = false;

				bar.Dock = DockStyle.Bottom;
				bar.Dock = DockStyle.None;

				Assert.Equal(DockStyle.Top, bar.Dock);
				Assert.Same(manager.GetDock(DockStyle.Top), bar.Parent);
				manager.Dispose();
			}
		}

		class NoCheckToolbar : NDockingToolbar
		{
			/// <summary>
			/// Refuses every change of the Checked property on a command of this bar and accepts
			/// all other changes.
			/// </summary>
			public override bool CanAcceptPropertyChange(string propName, object value)
			{
				return propName != "Checked";
			}
		}

		[Fact]
		public void CheckedChangeRefusedByTheParentKeepsTheOldValue()
		{
			using (NoCheckToolbar bar = new NoCheckToolbar())
			{
				NCommand plain = Command("Plain");
				bar.Commands.Add(plain);

				// The refused change throws ArgumentException, and the command keeps false.
				Assert.Throws<ArgumentException>(delegate { plain.Checked = true; });
				Assert.False(plain.Checked);
			}
		}
		#endregion
	}
}
