/*
 * xUnit tests that check how the tab strip lays out, selects, scrolls, closes, reorders and lists
 * its tabs, and how the tab control shows its pages. Each test builds its control on a form opened
 * by Show, which records the form so that Dispose can release it; xUnit runs each test on a fresh
 * instance and calls Dispose afterwards. Input comes from the Strip subclass, which calls the
 * protected mouse and drop-down handlers directly. Strip buttons are found by their position in a
 * four-child panel, and private fields are read through reflection. Most assertions compare tab
 * Bounds after a property change.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// The tab strip (layout, selection, scrolling, closing, reordering,
	/// the tab list) and the tab control with its pages.
	/// </summary>
	public class TabTests : IDisposable
	{
		#region Helpers
		/// <summary>
		/// Holds every form opened by Show so that Dispose can release all of them after the test.
		/// </summary>
		private readonly List<Form> m_Forms = new List<Form>();

		public void Dispose()
		{
			foreach (Form form in m_Forms)
				form.Dispose();
		}

		/// <summary>A strip whose mouse handlers the tests can call.</summary>
		private class Strip : NTabStrip
		{
			/// <summary>
			/// Down sends a left press with one click; Drag sends a move with the left button still
			/// held and zero clicks, as a drag would.
			/// </summary>
			public void Down(Point p) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
			public void Drag(Point p) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, p.X, p.Y, 0)); }
			public void OpenList() { OnButtonDropDownClicked(); }
		}

		/// <summary>
		/// The form's client area is 20 pixels wider than the control and 240 high. The form is
		/// shown before the test works with the control.
		/// </summary>
		private Form Show(Control control, int width)
		{
			Form form = new Form();
			form.ClientSize = new Size(width + 20, 240);
			form.Controls.Add(control);
			form.Show();
			m_Forms.Add(form);
			return form;
		}

		private Strip NewStrip(int width, params string[] texts)
		{
			Strip strip = new Strip();
			strip.AutoSize = false;
			strip.Width = width;
			Show(strip, width);
			NTab[] tabs = new NTab[texts.Length];
			for (int i = 0; i < texts.Length; i++)
			{
				tabs[i] = new NTab();
				tabs[i].Text = texts[i];
			}
			// The tabs go in with one AddRange after the strip is already on a shown form.
			strip.Tabs.AddRange(tabs);
			return strip;
		}

		private static Point Center(NTab tab)
		{
			// Integer halves: bounds at x 40, y 0, width 61, height 25 give the point (70, 12).
			return new Point(tab.Bounds.Left + tab.Bounds.Width / 2, tab.Bounds.Top + tab.Bounds.Height / 2);
		}

		/// <summary>The strip buttons in the order the strip creates them: close, left, right, drop-down.</summary>
		private static NButton StripButton(NTabStrip strip, int index)
		{
			// The button panel is taken to be the first direct child that has exactly four
			// children. If no child matches, the result is null.
			foreach (Control c in strip.Controls)
				if (c.Controls.Count == 4)
					return (NButton)c.Controls[index];
			return null;
		}

		private NTabControl NewTabControl(int width, int pages)
		{
			NTabControl control = new NTabControl();
			control.Size = new Size(width, 150);
			Show(control, width);
			for (int i = 0; i < pages; i++)
			{
				NTabPage page = new NTabPage();
				page.Text = "Page number " + i;
				control.TabPages.Add(page);
			}
			return control;
		}

		private static Control Bar(NTabControl control)
		{
			// Reads the private m_TabBar field. Its child 0 holds the bar's buttons and child 1
			// holds the tabs; later tests index into it that way.
			return (Control)typeof(NTabControl).GetField("m_TabBar", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(control);
		}
		#endregion

		#region Jobs
		[Fact]
		public void StripLaysOutItsTabsSideBySideAndSelectsTheFirst()
		{
			Strip strip = NewStrip(300, "One", "Two", "Three");

			Assert.Equal(0, strip.SelectedIndex);
			Assert.True(strip.Tabs[0].Selected);
			for (int i = 1; i < 3; i++)
			{
				// Each tab starts at or after the previous one's right edge, and all tabs share
				// the same top, so they sit in one row without overlap.
				Assert.True(strip.Tabs[i].Bounds.Left >= strip.Tabs[i - 1].Bounds.Right);
				Assert.Equal(strip.Tabs[0].Bounds.Top, strip.Tabs[i].Bounds.Top);
				Assert.True(strip.Tabs[i].TextBounds.Width > 0);
			}
			// "Three" has longer text than "Two", so its tab must come out wider.
			Assert.True(strip.Tabs[2].Bounds.Width > strip.Tabs[1].Bounds.Width);
			Assert.Equal(strip.Tabs[0].Bounds.Bottom, strip.Height);
		}

		[Fact]
		public void ClickOnATabSelectsItAndRaisesSelectedTabChanged()
		{
			Strip strip = NewStrip(300, "One", "Two", "Three");
			int changes = 0;
			strip.SelectedTabChanged += delegate { changes++; };

			strip.Down(Center(strip.Tabs[2]));

			Assert.Equal(2, strip.SelectedIndex);
			Assert.Same(strip.Tabs[2], strip.SelectedTab);
			Assert.False(strip.Tabs[0].Selected);
			Assert.Equal(1, changes);
		}

		[Fact]
		public void ArrowsScrollTabsThatDoNotFitAndStopAtTheEnds()
		{
			// 150 pixels is too narrow for four such titles, so part of the row lies beyond the
			// edge and the arrows can scroll.
			Strip strip = NewStrip(150, "First tab", "Second tab", "Third tab", "Fourth tab");
			strip.HasArrows = true;
			int start = strip.Tabs[0].Bounds.Left;

			NButton left = StripButton(strip, 1), right = StripButton(strip, 2);
			Assert.False(left.Enabled);
			// Index 1 is the left arrow and index 2 the right one. Left starts disabled and
			// becomes enabled after one step right.
			right.PerformClick();
			Assert.True(strip.Tabs[0].Bounds.Left < start);
			Assert.True(left.Enabled);

			// Twenty clicks are more than enough to reach the end. The last tab must then stop
			// within 2 pixels to the left of the button panel.
			for (int i = 0; i < 20; i++)
				right.PerformClick();
			Control panel = right.Parent;
			Assert.True(strip.Tabs[3].Bounds.Right <= panel.Left);
			Assert.True(strip.Tabs[3].Bounds.Right >= panel.Left - 2);

			for (int i = 0; i < 20; i++)
				left.PerformClick();
			Assert.Equal(start, strip.Tabs[0].Bounds.Left);
		}

		[Fact]
		public void CloseButtonRaisesCloseButtonClickAndTheFirstTabIsSelectedAfterAClose()
		{
			Strip strip = NewStrip(300, "One", "Two", "Three");
			strip.HasClose = true;
			strip.SelectedIndex = 1;
			// The handler removes the selected tab. The test expects the selection to move to the
			// first tab, not to a neighbour of the removed one.
			strip.CloseButtonClick += delegate { strip.Tabs.Remove(strip.SelectedTab); };

			StripButton(strip, 0).PerformClick();

			Assert.Equal(2, strip.Tabs.Count);
			Assert.Equal("One", strip.SelectedTab.Text);
			Assert.Equal(0, strip.SelectedIndex);

			// The close button still shows when only one tab is left.
			Strip single = NewStrip(200, "Only");
			single.HasClose = true;
			Assert.True(StripButton(single, 0).Visible);
		}

		[Fact]
		public void DraggingATabOntoAnotherSwapsThemWhenReorderIsAllowed()
		{
			Strip strip = NewStrip(300, "Tab A", "Tab B", "Tab C");
			NTab a = strip.Tabs[0], b = strip.Tabs[1];
			// Puts the real cursor over tab B as well, matching the synthesized drag point.
			Cursor.Position = strip.PointToScreen(Center(b));

			// With AllowTabReorder off, the same press and two moves must leave the order
			// unchanged.
			strip.Down(Center(a));
			strip.Drag(Center(b));
			strip.Drag(Center(b));
			Assert.Same(a, strip.Tabs[0]);

			strip.AllowTabReorder = true;
			strip.Down(Center(a));
			strip.Drag(Center(b));
			strip.Drag(Center(b));
			Assert.Same(b, strip.Tabs[0]);
			Assert.Same(a, strip.Tabs[1]);
			Assert.True(a.Bounds.Left > b.Bounds.Left);
		}

		[Fact]
		public void DropDownListsTheTabsAndAClickedEntrySelectsItsTab()
		{
			Strip strip = NewStrip(300, "One", "Two", "Three");
			strip.HasDropDown = true;
			BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic;
			NContextMenu menu = (NContextMenu)typeof(NTabStrip).GetField("m_ContextMenu", flags).GetValue(strip);
			MenuWindow window = (MenuWindow)typeof(NContextMenu).GetField("m_Menu", flags).GetValue(menu);
			int listed = 0;
			// A Windows Forms timer ticks through the message loop, so it fires while OpenList
			// holds the list open. The finally block closes the window even if the click throws,
			// which lets OpenList return.
			Timer timer = new Timer();
			timer.Interval = 50;
			timer.Tick += delegate
			{
				timer.Stop();
				try
				{
					listed = menu.Commands.Count;
					// Clicks the third entry; that entry's tab must then be selected.
					menu.Commands[2].PerformClick();
				}
				finally
				{
					window.Close();
				}
			};
			timer.Start();

			// the list stays open until the timer closes it
			strip.OpenList();

			Assert.Equal(3, listed);
			Assert.Equal(2, strip.SelectedIndex);
		}

		[Fact]
		public void TabControlShowsOnlyTheSelectedPage()
		{
			NTabControl control = NewTabControl(300, 3);
			int changes = 0;
			control.SelectedTabChanged += delegate { changes++; };

			control.SelectedIndex = 2;

			Assert.Same(control.TabPages[2], control.SelectedTab);
			Assert.True(control.TabPages[2].Visible);
			Assert.False(control.TabPages[0].Visible);
			Assert.False(control.TabPages[1].Visible);
			Assert.Equal(1, changes);
			// The shown page sits below the tab bar.
			Assert.True(control.TabPages[2].Top >= Bar(control).Bottom);
		}
		#endregion

		#region Rules
		[Fact]
		public void ShrinkModeFitsLongTabsIntoTheStripAndHidesTheArrows()
		{
			Strip strip = NewStrip(160, "A long first title", "A long second title", "A long third title");
			// The natural width is recorded before Shrink so the test can compare against it.
			int measured = strip.Tabs[0].Bounds.Width;
			strip.HasArrows = true;

			strip.TabFitMode = TabFitMode.Shrink;

			// Shrink turns the arrows off and keeps them off even when they are set again.
			Assert.False(strip.HasArrows);
			Assert.True(strip.Tabs[2].Bounds.Right <= strip.Width);
			Assert.True(strip.Tabs[0].Bounds.Width < measured);
			strip.HasArrows = true;
			Assert.False(strip.HasArrows);

			// Once 600 pixels leave room, the tab goes back to its natural width.
			strip.Width = 600;
			Assert.Equal(measured, strip.Tabs[0].Bounds.Width);
		}

		[Fact]
		public void SelectedOnlyTextLeavesOtherTabsWithoutTextAndMaxSizeLimitsATab()
		{
			// Both tabs have the same text, so any width difference comes only from which tab
			// shows its text.
			Strip strip = NewStrip(400, "Same text", "Same text");
			strip.TextVisibility = TabTextVisibility.SelectedOnly;
			Assert.True(strip.Tabs[0].Bounds.Width > strip.Tabs[1].Bounds.Width);
			Assert.Equal(0, strip.Tabs[1].TextBounds.Width);

			strip.SelectedIndex = 1;
			Assert.True(strip.Tabs[1].Bounds.Width > strip.Tabs[0].Bounds.Width);

			strip.TextVisibility = TabTextVisibility.All;
			// With all text shown, MaxSize caps the tab at exactly 30 pixels.
			strip.MaxSize = 30;
			Assert.Equal(30, strip.Tabs[0].Bounds.Width);
		}

		[Fact]
		public void StylesSpaceTheTabsAndVerticalTextMakesThemTall()
		{
			Strip strip = NewStrip(400, "One", "Two");
			strip.TabStyle = TabStyle.MultiDocument;
			// MultiDocument tabs touch each other, while Buttons leaves a 5-pixel gap between
			// them.
			Assert.Equal(strip.Tabs[0].Bounds.Right, strip.Tabs[1].Bounds.Left);
			strip.TabStyle = TabStyle.Buttons;
			Assert.Equal(strip.Tabs[0].Bounds.Right + 5, strip.Tabs[1].Bounds.Left);

			strip.TextOrientation = TextOrientation.Vertical90;
			Assert.True(strip.Tabs[0].Bounds.Height > strip.Tabs[0].Bounds.Width);
			Assert.True(strip.Height > strip.Tabs[0].Bounds.Height);

			strip.TextOrientation = TextOrientation.Automatic;
			strip.TabStyle = TabStyle.Standard;
			// Left alignment stacks the tabs vertically in one column and keeps the strip under 60
			// pixels wide.
			strip.TabAlign = TabAlign.Left;
			Assert.True(strip.Tabs[1].Bounds.Top >= strip.Tabs[0].Bounds.Bottom);
			Assert.Equal(strip.Tabs[0].Bounds.Left, strip.Tabs[1].Bounds.Left);
			Assert.True(strip.Tabs[0].Bounds.Height > strip.Tabs[0].Bounds.Width);
			Assert.True(strip.Width < 60);
		}

		[Fact]
		public void SelectionIgnoresIndexesOutOfRangeAndForeignTabs()
		{
			Strip strip = NewStrip(300, "One", "Two");
			// Indexes 5 and -1 and a tab that is not in the collection are each ignored, so the
			// selection stays at 0.
			strip.SelectedIndex = 5;
			strip.SelectedIndex = -1;
			strip.SelectedTab = new NTab();
			Assert.Equal(0, strip.SelectedIndex);

			NTabSeparator separator = new NTabSeparator();
			strip.Tabs.Insert(1, separator);
			// A separator is 10 pixels wide, and clicking it does not change the selection.
			Assert.Equal(10, separator.Bounds.Width);
			strip.Down(Center(separator));
			Assert.Equal(0, strip.SelectedIndex);

			// A plain NUIRenderer and a null palette are both rejected with ArgumentException.
			Assert.Throws<ArgumentException>(() => strip.Renderer = new NUIRenderer());
			Assert.Throws<ArgumentException>(() => strip.Palette = null);
		}

		[Fact]
		public void TabControlTakesOnlyPagesAndScrollsItsTabsToTheSelectedOne()
		{
			NTabControl control = NewTabControl(200, 6);
			// Only pages may be added as child controls; a Button is rejected.
			Assert.Throws<ArgumentException>(() => control.Controls.Add(new Button()));

			// Selecting the last of six pages in 200 pixels scrolls the tabs container left, to a
			// negative Left, while its right edge stays inside the bar.
			control.SelectedIndex = 5;

			Control bar = Bar(control);
			Control tabs = bar.Controls[1];
			Assert.True(tabs.Left < 0);
			Assert.True(tabs.Left + tabs.Width <= bar.Width);
		}

		[Fact]
		public void TabControlCloseButtonClosesTheSelectedPage()
		{
			NTabControl control = NewTabControl(400, 3);
			control.HasClose = true;
			control.SelectedIndex = 1;
			NTabPage closed = control.TabPages[1];

			Control bar = Bar(control);
			// Clicks every visible button in the bar's button panel; with only HasClose set, that
			// is the close button.
			foreach (Control c in bar.Controls[0].Controls)
				if (c.Visible)
					((NButton)c).PerformClick();

			// The page is removed from both TabPages and Controls, and the first remaining page
			// becomes selected and visible.
			Assert.Equal(2, control.TabPages.Count);
			Assert.False(control.Controls.Contains(closed));
			Assert.Same(control.TabPages[0], control.SelectedTab);
			Assert.True(control.TabPages[0].Visible);
		}
		#endregion
	}
}
