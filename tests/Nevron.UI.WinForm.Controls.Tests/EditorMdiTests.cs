/*
 * Tests for a document MDI host, its window menu, a menu bar's MDI buttons and caption, the
 * command-bars customize editor, an image-index type editor, a menu-options dialog and a resource
 * image loader. The tests mostly drive internals directly through the reflection helpers Get and
 * Call, rather than through real input. MdiForm and Bars build the forms the tests share.
 * WhenDialogShows arms a timer before a blocking show call, so a modal dialog can be worked and
 * closed from inside its own message loop. EditorService implements the designer service
 * interfaces, so a UITypeEditor can run without a designer.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// The MDI host, the customize editor, the property pages and
	/// the type editors.
	/// </summary>
	public class EditorMdiTests
	{
		#region Helpers
		/// <summary>
		/// Covers instance and static members of any visibility. The loops below add DeclaredOnly,
		/// so each type in the inheritance chain is searched on its own, including private members
		/// of base types.
		/// </summary>
		const BindingFlags All = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;
		/// <summary>
		/// Walks from the runtime type up through its base types, trying a declared field before a
		/// property at each level. The first match wins, so a field hides a same-named property on
		/// the same type. Throws MissingMemberException when nothing in the chain matches.
		/// </summary>
		static object Get(object target, string name)
		{
			for (Type t = target.GetType(); t != null; t = t.BaseType)
			{
				FieldInfo f = t.GetField(name, All | BindingFlags.DeclaredOnly);
				if (f != null) return f.GetValue(target);
				PropertyInfo p = t.GetProperty(name, All | BindingFlags.DeclaredOnly);
				if (p != null) return p.GetValue(target, null);
			}
			throw new MissingMemberException(name);
		}
		/// <summary>
		/// Picks the first declared method with the given name and parameter count, starting at the
		/// most derived type. Argument types are not compared, so overloads of equal arity resolve
		/// by reflection order. Exceptions thrown by the target arrive wrapped in
		/// TargetInvocationException.
		/// </summary>
		static object Call(object target, string name, params object[] args)
		{
			for (Type t = target.GetType(); t != null; t = t.BaseType)
				foreach (MethodInfo m in t.GetMethods(All | BindingFlags.DeclaredOnly))
					if (m.Name == name && m.GetParameters().Length == args.Length)
						return m.Invoke(target, args);
			throw new MissingMethodException(name);
		}
		static FormWindowState State(NMdiChild child)
		{
			return (FormWindowState)Get(child, "m_State");
		}
		/// <summary>
		/// The form is shown before any document is added, so the host has a handle and a real
		/// client size. DoEvents then flushes the pending layout and paint messages before the
		/// caller asserts. Each document wraps a new TextBox and passes -1 as its second
		/// constructor argument.
		/// </summary>
		static NMdiHost MdiForm(Form form, params string[] docs)
		{
			form.Size = new Size(700, 500);
			NMdiHost host = new NMdiHost();
			host.Dock = DockStyle.Fill;
			form.Controls.Add(host);
			form.Show();
			foreach (string text in docs)
				host.AddDocument(new NUIDocument(text, -1, new TextBox()));
			Application.DoEvents();
			return host;
		}
		/// <summary>
		/// Adds the menu bar first and the toolbar second. The form is not shown here; callers show
		/// it when they need to.
		/// </summary>
		static NCommandBarsManager Bars(Form form, out NMenuBar menu, out NDockingToolbar bar)
		{
			form.Size = new Size(700, 500);
			NCommandBarsManager manager = new NCommandBarsManager(form);
			menu = new NMenuBar(manager);
			menu.Text = "Menu";
			bar = new NDockingToolbar(manager);
			bar.Text = "Standard";
			manager.Toolbars.Add(menu);
			manager.Toolbars.Add(bar);
			return manager;
		}
		/// <summary>Runs the action once the modal dialog that the show call opens is up.</summary>
		static void WhenDialogShows(Action<Form> action)
		{
			// Must be called before the blocking show call. The tick runs on the UI thread inside
			// the modal loop every 50 ms. The timer stops and disposes itself before running the
			// action, so the action runs once. If no modal form appears, it keeps polling.
			Timer timer = new Timer();
			timer.Interval = 50;
			timer.Tick += delegate
			{
				foreach (Form f in Application.OpenForms)
					if (f.Modal) { timer.Stop(); timer.Dispose(); action(f); return; }
			};
			timer.Start();
		}
		/// <summary>
		/// GetService returns this object only for IWindowsFormsEditorService. DropDownControl
		/// shows nothing; it sets the list box's SelectedIndex to Pick, so the choice happens
		/// synchronously. It casts the editor's control to ListBox and throws if the control is
		/// another type.
		/// </summary>
		class EditorService : IWindowsFormsEditorService, IServiceProvider, ITypeDescriptorContext
		{
			public int Pick; public object Instance { get; set; }
			public object GetService(Type t) { return t == typeof(IWindowsFormsEditorService) ? this : null; }
			public void DropDownControl(Control c) { ((ListBox)c).SelectedIndex = Pick; }
			public void CloseDropDown() { }
			public DialogResult ShowDialog(Form f) { return DialogResult.None; }
			public IContainer Container { get { return null; } }
			public PropertyDescriptor PropertyDescriptor { get { return null; } }
			public bool OnComponentChanging() { return true; }
			public void OnComponentChanged() { }
		}
		#endregion

		#region Jobs
		[Fact]
		public void MdiHostShowsActivatesAndArrangesItsDocuments()
		{
			using (Form form = new Form())
			{
				// The last added document, "Three", is expected to become the active child.
				NMdiHost host = MdiForm(form, "One", "Two", "Three");
				// MdiChildren comes back in adding order, so children[2] is "Three".
				NMdiChild[] children = (NMdiChild[])Get(Get(host, "m_Client"), "MdiChildren");
				Assert.Equal(3, children.Length);
				Assert.Same(children[2], host.ActiveChild);
				Assert.True(children[2].Visible);

				// The active child is expected to take the leftmost third, and the first child
				// ends at the right edge. Tiling therefore starts with the active child.
				host.LayoutMdi(MdiLayout.TileVertical);
				Size client = host.ClientSize;
				Assert.Equal(new Rectangle(0, 0, client.Width / 3, client.Height), children[2].Bounds);
				Assert.Equal(client.Width, children[0].Right);
				host.LayoutMdi(MdiLayout.TileHorizontal);
				Assert.Equal(client.Width, children[1].Width);
				Assert.Equal(client.Height, children[0].Bottom);
				// After cascading, the active child is offset furthest and is expected to sit
				// first in the client's control collection, which is the top of the z-order.
				host.LayoutMdi(MdiLayout.Cascade);
				Assert.True(children[2].Left > children[1].Left && children[2].Top > children[1].Top);
				Assert.Same(children[2], host.Controls[0].Controls[0]);

				// Forward from the last child wraps to children[0]; backward from there returns to
				// children[2].
				host.NextWindow(true);
				Assert.Same(children[0], host.ActiveChild);
				host.NextWindow(false);
				Assert.Same(children[2], host.ActiveChild);
			}
		}

		[Fact]
		public void WindowMenuRestoresMovesMinimizesMaximizesAndClosesTheActiveChild()
		{
			using (Form form = new Form())
			{
				NMdiHost host = MdiForm(form, "One", "Two");
				NMdiChild two = host.ActiveChild;
				NUIDocument doc = (NUIDocument)Get(two, "m_Document");
				object menu = Get(host, "m_Menu");
				NCommandCollection commands = ((NContextMenu)menu).Commands;
				// Must run before the Enabled checks, because it sets each command's Enabled flag
				// from the active child's state. Restore (0) is off for a normal child.
				Call(menu, "UpdateCommands");
				Assert.False(commands[0].Enabled);
				Assert.True(commands[4].Enabled);

				// Commands are reached by position. The asserts tie 4 to maximize (fills the
				// client area), 3 to minimize (bottom edge on the client's bottom), 0 to restore
				// and 1 to move.
				Call(menu, "ExecuteCommand", commands[4]);
				Assert.Equal(FormWindowState.Maximized, State(two));
				Assert.Equal(host.ClientSize, two.Size);
				Call(menu, "ExecuteCommand", commands[3]);
				Assert.Equal(FormWindowState.Minimized, State(two));
				Assert.Equal(host.ClientSize.Height, two.Bottom);
				Call(menu, "ExecuteCommand", commands[0]);
				Assert.Equal(FormWindowState.Normal, State(two));
				Point at = two.Location;
				Call(menu, "ExecuteCommand", commands[1]);
				// After the move command, a mouse move of (+10, +5) from the current cursor shifts
				// the child by the same offset. The following mouse down ends the move.
				Application.DoEvents();
				Point mouse = two.PointToClient(Cursor.Position);
				Call(two, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, mouse.X + 10, mouse.Y + 5, 0));
				Call(two, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
				Assert.Equal(new Point(at.X + 10, at.Y + 5), two.Location);

				// Closing disposes the child and clears the document's Host. It also activates the
				// remaining child, "One".
				Call(menu, "ExecuteCommand", commands[7]);
				Assert.True(two.IsDisposed);
				Assert.Null(doc.Host);
				Assert.NotNull(host.ActiveChild);
				Assert.Equal("One", ((NUIDocument)Get(host.ActiveChild, "m_Document")).Text);
			}
		}

		[Fact]
		public void MaximizedChildPutsItsButtonsOnTheMenuBarAndItsNameInTheCaption()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Bars(form, out menu, out bar);
				menu.MdiEnabled = true;
				menu.UpdateFormCaption = true;
				form.Text = "App";
				NMdiHost host = MdiForm(form, "Doc");

				// With MdiEnabled and UpdateFormCaption set, maximizing is expected to add four
				// Mdi commands to the menu bar and to append " - [Doc]" to the form caption.
				Call(host.ActiveChild, "OnMaximized");
				Assert.Equal(4, menu.Commands.GetCommands(CommandMeaning.Mdi, false).Count);
				Assert.Equal("App - [Doc]", form.Text);

				// The third entry of the menu bar's MDI command list restores the child. Restoring
				// removes every Mdi command and puts the caption back to "App".
				NCommand restore = (NCommand)((System.Collections.ArrayList)Get(menu, "m_MdiCommands"))[2];
				Call(restore, "OnClick");
				Assert.Equal(FormWindowState.Normal, State(host.ActiveChild));
				Assert.Equal(0, menu.Commands.GetCommands(CommandMeaning.Mdi, false).Count);
				Assert.Equal("App", form.Text);
				manager.Dispose();
			}
		}

		[Fact]
		public void CustomizeEditorOpensOnTheToolbarsAndItsPageHidesAToolbar()
		{
			using (Form form = new Form())
			{
				NMenuBar menu; NDockingToolbar bar;
				NCommandBarsManager manager = Bars(form, out menu, out bar);
				NCommand save = new NCommand();
				bar.Commands.Add(save);
				form.Show();
				Application.DoEvents();

				// The editor form is kept in m_wndEditorForm. While it is open, toolbars accept
				// drops; closing it turns AllowDrop off and clears the field, and the next
				// ShowEditor builds a new form.
				manager.ShowEditor();
				Form editor = (Form)Get(manager, "m_wndEditorForm");
				Application.DoEvents();
				Assert.True(editor.Visible);
				Assert.True(bar.AllowDrop);
				NToolbarCollectionPropertyPage page = (NToolbarCollectionPropertyPage)Get(editor, "m_ToolbarsPage");
				NListBox list = (NListBox)Get(page, "m_ListBox");
				// The toolbars page lists both toolbars. Its image list is expected to hold four
				// images.
				Assert.Equal(2, list.Items.Count);
				Assert.Equal(4, ((ImageList)Get(page, "m_ImageList")).Images.Count);
				// A mouse-down on a command while the editor is open selects that command into the
				// property page's grid.
				Call(manager, "OnMouseDownOnCommand", save);
				Assert.Same(save, ((PropertyGrid)Get(Get(editor, "m_PropertyPage"), "m_Grid")).SelectedObject);

				// The test does not rely on list order; it picks the item whose Object is the
				// toolbar.
				NListBoxItem item = list.Items[0].Object == bar ? list.Items[0] : list.Items[1];
				Call(list, "ToggleChecked", item);
				Application.DoEvents();
				Assert.False(bar.Visible);

				editor.Close();
				Assert.False(bar.AllowDrop);
				Assert.Null(Get(manager, "m_wndEditorForm"));
				manager.ShowEditor();
				Assert.NotNull(Get(manager, "m_wndEditorForm"));
				((Form)Get(manager, "m_wndEditorForm")).Close();
				manager.Dispose();
			}
		}

		[Fact]
		public void ImageIndexEditorPicksAnImageOfTheCommandsImageList()
		{
			NCommand command = new NCommand();
			ImageList images = new ImageList();
			for (int i = 0; i < 3; i++)
				images.Images.Add(new Bitmap(16, 16));
			command.Properties.ImageList = images;
			PropertyDescriptor property = TypeDescriptor.GetProperties(command.Properties)["ImageIndex"];
			UITypeEditor editor = (UITypeEditor)property.GetEditor(typeof(UITypeEditor));
			EditorService service = new EditorService();
			service.Instance = command.Properties;
			// With three images, list position 3 is expected to yield image index 2, one position
			// ahead of the image index.
			service.Pick = 3;

			Assert.Equal(UITypeEditorEditStyle.DropDown, editor.GetEditStyle(service));
			property.SetValue(command.Properties, editor.EditValue(service, service, -1));
			Assert.Equal(2, command.Properties.ImageIndex);
			// With no provider, the editor returns the incoming value unchanged.
			Assert.Equal(2, editor.EditValue(service, null, 2));
		}
		#endregion

		#region Rules
		[Fact]
		public void MenuOptionsDialogEditsACopyThatOnlyOkKeeps()
		{
			NGlobalMenuOptions options = new NGlobalMenuOptions();
			int delay = options.DropDownDelay;
			foreach (DialogResult answer in new DialogResult[] { DialogResult.Cancel, DialogResult.OK })
			{
				// Armed before ShowEditor, which blocks until the dialog closes. The grid is
				// expected to hold a copy of the options, not the original. The copy's delay is
				// raised by 100, then Cancel is pressed on the first pass and OK on the second.
				WhenDialogShows(delegate(Form dialog)
				{
					NPropertyPage page = (NPropertyPage)((NDialogWindow)dialog).Controls[0];
					PropertyGrid grid = (PropertyGrid)Get(page, "m_Grid");
					Assert.NotSame(options, grid.SelectedObject);
					((NGlobalMenuOptions)grid.SelectedObject).DropDownDelay = delay + 100;
					((IButtonControl)(answer == DialogResult.OK ? dialog.AcceptButton : dialog.CancelButton)).PerformClick();
				});
				// ShowEditor returns the result of the button that closed the dialog.
				Assert.Equal(answer, options.ShowEditor());
			}
			Assert.Equal(delay + 100, options.DropDownDelay);
		}

		[Fact]
		public void ResourceHelperCutsTheStripAndGivesAnEmptyListForAMissingResource()
		{
			// A 16×16 cut of the named strip in the assembly of NButton gives four images. An
			// unknown resource name gives an empty list rather than an exception.
			ImageList strip = NResourceHelper.ImageListFromBitmap(typeof(NButton), new Size(16, 16), Color.Silver, "Nevron.UI.WinForm.Controls.Resources.Toolbars.bmp");
			Assert.Equal(4, strip.Images.Count);
			Assert.Empty(NResourceHelper.ImageListFromBitmap(typeof(NButton), new Size(16, 16), Color.Silver, "Missing.bmp").Images);
		}

		[Fact]
		public void MinimizedChildrenLineUpAtTheBottomAndClosingTheMaximizedChildMaximizesTheNext()
		{
			using (Form form = new Form())
			{
				NMdiHost host = MdiForm(form, "One", "Two", "Three");
				NMdiChild three = host.ActiveChild;
				NMdiChild one = ((NMdiChild[])Get(Get(host, "m_Client"), "MdiChildren"))[0];
				Call(one, "OnMinimized");
				Call(three, "OnMinimized");
				// The first minimized child goes to the bottom-left corner and the next one sits
				// right next to it.
				host.LayoutMdi(MdiLayout.ArrangeIcons);
				Assert.Equal(new Point(0, host.ClientSize.Height - one.Height), one.Location);
				Assert.Equal(new Point(one.Right, one.Top), three.Location);
				// Shrinking the form resizes the docked host, and the minimized children follow
				// the new bottom edge.
				form.Height -= 50;
				Assert.Equal(host.ClientSize.Height, one.Bottom);

				// Closing a maximized child activates another child and maximizes it.
				Call(three, "OnMaximized");
				Call(three, "OnClosed");
				NMdiChild next = host.ActiveChild;
				Assert.NotSame(three, next);
				Assert.Equal(FormWindowState.Maximized, State(next));
				((NUIDocument)Get(next, "m_Document")).Text = "Renamed";
				Assert.Equal("Renamed", next.Text);
			}
		}
		#endregion
	}
}
