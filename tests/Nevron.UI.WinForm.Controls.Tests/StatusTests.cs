/*
 * Tests for layout, drawing and input rules of NStatusBar, NProgressBar, the NHScrollBar and
 * NVScrollBar scroll bars, and NPanelBar. HBar and VBar expose protected members and call the
 * mouse handlers directly, and Show hosts controls on a shown form with a fixed client size.
 * DarkPixels counts dark pixels in a region of a rendered bitmap to tell whether text was drawn.
 * Some tests build the control without showing it; others render it with DrawToBitmap after Show.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// Status bar, progress bar, scroll bars and panel bar.
	/// </summary>
	public class StatusTests
	{
		#region Helpers
		/// <summary>A horizontal scroll bar whose mouse handlers the tests call.</summary>
		class HBar : NHScrollBar
		{
			/// <summary>
			/// Exposes the protected ButtonSize, HitTest and GetThumbPixelPosition to the tests.
			/// </summary>
			public Size Button { get { return ButtonSize; } }
			public HitButton Hit(Point pt) { return HitTest(pt); }
			public int ThumbPosition { get { return GetThumbPixelPosition(); } }
			/// <summary>
			/// Moves the real cursor to the same point before OnMouseDown. Anything that reads
			/// Cursor.Position during the press then sees the point given in the event arguments.
			/// </summary>
			public void Press(Point pt)
			{
				Cursor.Position = PointToScreen(pt);
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
			}
			public void Drag(Point pt) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, pt.X, pt.Y, 0)); }
			public void Release(Point pt) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)); }
		}

		/// <summary>A vertical scroll bar whose mouse handlers the tests call.</summary>
		class VBar : NVScrollBar
		{
			public Size Button { get { return ButtonSize; } }
			public void Click(Point pt)
			{
				Cursor.Position = PointToScreen(pt);
				OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
				OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0));
			}
		}

		/// <summary>
		/// Places the form at the screen origin with a 400×300 client area, so layouts are
		/// predictable. Show and DoEvents create handles and run layout before the caller asserts.
		/// The caller disposes the form.
		/// </summary>
		static Form Show(params Control[] controls)
		{
			Form form = new Form();
			form.StartPosition = FormStartPosition.Manual;
			form.Location = new Point(0, 0);
			form.ClientSize = new Size(400, 300);
			form.Controls.AddRange(controls);
			form.Show();
			Application.DoEvents();
			return form;
		}

		/// <summary>
		/// Clamps the rectangle to the bitmap and counts pixels with brightness below 0.4. Text
		/// drawn on a light background produces such pixels.
		/// </summary>
		static int DarkPixels(Bitmap bmp, Rectangle r)
		{
			int n = 0;
			for (int x = Math.Max(0, r.Left); x < Math.Min(bmp.Width, r.Right); x++)
				for (int y = Math.Max(0, r.Top); y < Math.Min(bmp.Height, r.Bottom); y++)
					if (bmp.GetPixel(x, y).GetBrightness() < 0.4f)
						n++;
			return n;
		}
		#endregion

		#region Status bar
		[Fact]
		public void StatusBarLaysOutItsPanelsAndDrawsTheirText()
		{
			NStatusBar bar = new NStatusBar();
			bar.Dock = DockStyle.Bottom;
			NStatusBarPanel first = new NStatusBarPanel("Ready");
			first.Width = 120;
			NStatusBarPanel second = new NStatusBarPanel("", 0);
			second.Width = 500;
			bar.Panels.Add(first);
			bar.Panels.Add(second);
			using (Form form = Show(bar))
			{
				bar.PerformLayout();
				// Panels are laid out left to right from x = 0 with a one-pixel gap, so the second
				// starts at 121. Its 500 width is cut to what is left; a client width of 400 would
				// give 400 − 121 − 16 = 263.
				Assert.Equal(new Rectangle(0, 0, 120, bar.Height), first.Bounds);
				// The last panel stops 16 pixels short of the right edge, where the size grip is.
				Assert.Equal(new Rectangle(121, 0, bar.ClientSize.Width - 121 - 16, bar.Height), second.Bounds);

				using (Bitmap bmp = new Bitmap(bar.Width, bar.Height))
				{
					bar.DrawToBitmap(bmp, new Rectangle(Point.Empty, bmp.Size));
					// "Ready" drawn in the first panel should leave more than ten dark pixels.
					Assert.True(DarkPixels(bmp, new Rectangle(3, 3, 60, bar.Height - 6)) > 10);
				}
			}
		}

		[Fact]
		public void StatusBarGivesTheGripAllowanceToTheLastVisiblePanelAndRejectsOtherPanels()
		{
			NStatusBar bar = new NStatusBar();
			bar.Dock = DockStyle.Bottom;
			NStatusBarPanel first = new NStatusBarPanel("a");
			first.Width = 1000;
			NStatusBarPanel hidden = new NStatusBarPanel("b");
			bar.Panels.AddRange(new NStatusBarPanel[] { first, hidden });
			using (Form form = Show(bar))
			{
				hidden.Visible = false;
				// With the second panel hidden, the first one is the last visible panel and takes
				// the grip allowance: client width − 16. Without the grip it is client width − 1.
				Assert.Equal(bar.ClientSize.Width - 16, first.Bounds.Width);
				bar.SizingGrip = false;
				bar.PerformLayout();
				Assert.Equal(bar.ClientSize.Width - 1, first.Bounds.Width);
				NStatusBarPanel inserted = new NStatusBarPanel("c");
				// An inserted panel pushes the first one right by its width plus a one-pixel gap;
				// hiding it moves the first one back to x = 0.
				bar.Panels.Insert(0, inserted);
				Assert.Equal(inserted.Bounds.Right + 1, first.Bounds.Left);
				inserted.Visible = false;
				Assert.Equal(0, first.Bounds.Left);
			}
			// Plain StatusBarPanel objects are rejected, and so is docking to the left, each with
			// ArgumentException.
			Assert.Throws<ArgumentException>(() => bar.Panels.Add(new StatusBarPanel()));
			Assert.Throws<ArgumentException>(() => bar.Dock = DockStyle.Left);
		}

		[Fact]
		public void StatusBarPanelPaddingPlacesItsHostedControl()
		{
			NStatusBar bar = new NStatusBar();
			bar.Dock = DockStyle.Bottom;
			NStatusBarPanel panel = new NStatusBarPanel();
			panel.Width = 100;
			TextBox box = new TextBox();
			box.Multiline = true;
			panel.Control = box;
			bar.Panels.Add(panel);
			using (Form form = Show(bar))
			{
				bar.PerformLayout();
				Assert.Same(bar, box.Parent);
				// The hosted control is reparented to the bar and inset one pixel: a 100-wide
				// panel gives (1, 1, 98, height − 2). Padding of 10 on the left and 4 at the
				// bottom moves it to x 11 with width 88 and height − 6, without another
				// PerformLayout.
				Assert.Equal(new Rectangle(1, 1, 98, bar.Height - 2), box.Bounds);
				panel.Padding.Left = 10;
				panel.Padding.Bottom = 4;
				Assert.Equal(new Rectangle(11, 1, 88, bar.Height - 6), box.Bounds);
			}
		}
		#endregion

		#region Progress bar
		[Fact]
		public void ProgressBarStepsWithinItsRangeAndDrawsItsProgress()
		{
			NProgressBar bar = new NProgressBar();
			bar.Properties.Step = 30;
			bar.Properties.ShowText = true;
			using (Form form = Show(bar))
			{
				// Step 30 takes 0 to 30. Increment(100) clamps at the Maximum of 100, and
				// Increment(-500) clamps at 0.
				bar.PerformStep();
				Assert.Equal(30, bar.Properties.Value);
				bar.Increment(100);
				Assert.Equal(100, bar.Properties.Maximum);
				Assert.Equal(100, bar.Properties.Value);
				bar.Increment(-500);
				Assert.Equal(0, bar.Properties.Value);
				bar.Properties.Value = 50;

				using (Bitmap bmp = new Bitmap(bar.Width, bar.Height))
				{
					bar.DrawToBitmap(bmp, new Rectangle(Point.Empty, bmp.Size));
					// At 50%, a point an eighth of the way in should differ in colour from a point
					// seven eighths of the way in.
					Color done = bmp.GetPixel(bar.Width / 8, bar.Height / 2);
					Color left = bmp.GetPixel(bar.Width * 7 / 8, bar.Height / 2);
					Assert.NotEqual(left.ToArgb(), done.ToArgb());
					// "50%" is drawn in the middle.
					Assert.True(DarkPixels(bmp, new Rectangle(bar.Width / 2 - 20, 2, 40, bar.Height - 4)) > 5);
				}
			}
		}

		[Fact]
		public void ProgressBarFillsItsShareOfTheRangeSolidOrInSegments()
		{
			NProgressBarRenderer renderer = new NProgressBarRenderer();
			NProgressBarRenderInfo info = new NProgressBarRenderInfo();
			info.m_Bounds = new Rectangle(0, 0, 102, 20);
			info.m_nMinimum = 10;
			info.m_nMaximum = 30;
			info.m_nValue = 15;
			using (Bitmap bmp = new Bitmap(102, 20))
			using (Graphics g = Graphics.FromImage(bmp))
			{
				// Inside the 1 pixel margin 100 pixels are left, a quarter of them filled.
				g.Clear(Color.White);
				// (15 − 10) / (30 − 10) = 0.25, so 25 pixels are filled, covering x 1 to 25. Pixel
				// 25 is filled and pixel 27 is not.
				renderer.DrawProgress(g, info);
				Assert.NotEqual(Color.White.ToArgb(), bmp.GetPixel(25, 10).ToArgb());
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(27, 10).ToArgb());

				info.m_nValue = 30;
				info.m_Style = ProgressBarStyle.Segments;
				info.m_nSegmentStep = 10;
				g.Clear(Color.White);
				renderer.DrawProgress(g, info);
				// Segments are 8 wide with a gap of 2, from x = 1: x = 10 is a gap.
				Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(10, 10).ToArgb());
				// x = 5 falls inside the first segment, which covers x 1 to 8.
				Assert.NotEqual(Color.White.ToArgb(), bmp.GetPixel(5, 10).ToArgb());
			}
		}

		[Fact]
		public void ProgressBarPropertiesRejectValuesOutOfRangeAndKeepDefaultsOnPartialData()
		{
			NProgressBarProperties props = new NProgressBarProperties();
			// Under the default range, 101 and -1 are rejected, and so is a SegmentStep of 3.
			// Raising Minimum to 150 pulls Maximum and Value up to 150.
			Assert.Throws<ArgumentException>(() => props.Value = 101);
			Assert.Throws<ArgumentException>(() => props.Minimum = -1);
			Assert.Throws<ArgumentException>(() => props.SegmentStep = 3);
			props.Minimum = 150;
			Assert.Equal(150, props.Maximum);
			Assert.Equal(150, props.Value);

			SerializationInfo data = new SerializationInfo(typeof(NProgressBarProperties), new FormatterConverter());
			data.AddValue("segments", true);
			// Calls the non-public (SerializationInfo, StreamingContext) constructor with only
			// "segments" stored. Every other setting is expected to keep its default: Maximum 100
			// and an empty Text.
			NProgressBarProperties read = (NProgressBarProperties)Activator.CreateInstance(typeof(NProgressBarProperties),
				System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic, null,
				new object[] { data, new StreamingContext() }, null);
			Assert.True(read.Segments);
			Assert.Equal(100, read.Maximum);
			Assert.Equal("", read.Text);
		}
		#endregion

		#region Scroll bars
		[Fact]
		public void ScrollBarArrowsTrackAndThumbChangeTheValue()
		{
			HBar bar = new HBar();
			bar.Bounds = new Rectangle(10, 10, 200, 17);
			int oldValue = -1, events = 0;
			bar.ValueChanged += delegate(object sender, ScrollBarEventArgs e) { events++; oldValue = e.OldValue; };
			using (Form form = Show(bar))
			{
				int arrow = bar.Button.Width;
				// The middle of the right arrow. A press and release there moves 0 to 1 with a
				// single ValueChanged event that reports OldValue 0.
				Point right = new Point(200 - arrow / 2, 8);
				bar.Press(right);
				bar.Release(right);
				Assert.Equal(1, bar.Value);
				Assert.Equal(1, events);
				Assert.Equal(0, oldValue);

				// A press on the track after the thumb pages by LargeChange.
				Point track = new Point(200 - arrow - 5, 8);
				Assert.Equal(HitButton.AfterThumb, bar.Hit(track));
				bar.Press(track);
				bar.Release(track);
				// A page from 1 to 11 shows a LargeChange of 10.
				Assert.Equal(11, bar.Value);

				// Dragging the thumb by a quarter of the track moves a quarter of the range.
				Point thumb = new Point(bar.ThumbPosition + 2, 8);
				Assert.Equal(HitButton.Thumb, bar.Hit(thumb));
				bar.Press(thumb);
				// A quarter of the track between the arrows maps to a quarter of the 0–100 range,
				// so 11 + 25 = 36. The range 35 to 37 absorbs pixel rounding.
				int quarter = (200 - 2 * arrow) / 4;
				bar.Drag(new Point(thumb.X + quarter, 8));
				bar.Release(new Point(thumb.X + quarter, 8));
				Assert.InRange(bar.Value, 35, 37);
			}
		}

		[Fact]
		public void VerticalScrollBarFirstArrowDecreasesTheValue()
		{
			VBar bar = new VBar();
			bar.Bounds = new Rectangle(10, 10, 17, 200);
			bar.Value = 50;
			using (Form form = Show(bar))
			{
				// A click on the top arrow of a vertical bar takes 50 to 49.
				bar.Click(new Point(8, bar.Button.Height / 2));
				Assert.Equal(49, bar.Value);
			}
		}

		[Fact]
		public void ScrollBarValueStaysInItsRangeAndRaisesNoEventWithoutAChange()
		{
			NHScrollBar bar = new NHScrollBar();
			int events = 0;
			bar.ValueChanged += delegate { events++; };
			bar.Value = 1000;
			// With LargeChange 10, the highest value is 100 − 10 = 90, so 1000 clamps to 90.
			// Setting 95 clamps to 90 again, and because the value does not change, no second
			// event is raised.
			Assert.Equal(90, bar.Value);
			bar.Value = 95;
			Assert.Equal(1, events);
			bar.Maximum = 85;
			// Lowering Maximum to 85 pulls the value down to 85 − 10 = 75.
			Assert.Equal(75, bar.Value);
			bar.Maximum = 100;
			bar.Value = -5;
			Assert.Equal(0, bar.Value);
			// SmallChange 50 is expected to come back as 10, and LargeChange 500 as 100, the full
			// range. A Maximum below Minimum pulls Minimum down to it. UpdateFrom rejects a Button
			// with ArgumentException.
			bar.SmallChange = 50;
			Assert.Equal(10, bar.SmallChange);
			bar.LargeChange = 500;
			Assert.Equal(100, bar.LargeChange);
			bar.Maximum = -10;
			Assert.Equal(-10, bar.Minimum);
			Assert.Throws<ArgumentException>(() => bar.UpdateFrom(new Button()));
		}

		[Fact]
		public void ScrollBarHitTestFindsArrowsThumbAndTrack()
		{
			HBar bar = new HBar();
			bar.Value = 50;
			int arrow = bar.Button.Width;
			// The bar is never shown and keeps its default size. The left arrow reports DownArrow
			// and the right arrow reports UpArrow, which is the same enum value as SecondButton.
			Assert.Equal(HitButton.DownArrow, bar.Hit(new Point(1, 5)));
			Assert.Equal(HitButton.BeforeThumb, bar.Hit(new Point(arrow + 2, 5)));
			Assert.Equal(HitButton.Thumb, bar.Hit(new Point(bar.ThumbPosition + 1, 5)));
			Assert.Equal(HitButton.UpArrow, bar.Hit(new Point(bar.Width - 1, 5)));
			Assert.Equal(HitButton.SecondButton, HitButton.UpArrow);
		}
		#endregion

		#region Panel bar
		/// <summary>
		/// Builds a 150×200 panel bar with three bands captioned "Band 0" to "Band 2", added as
		/// child controls in that order.
		/// </summary>
		static NPanelBar PanelBar(out NBand[] bands)
		{
			NPanelBar bar = new NPanelBar();
			bar.Bounds = new Rectangle(0, 0, 150, 200);
			bands = new NBand[3];
			for (int i = 0; i < 3; i++)
			{
				bands[i] = new NBand();
				bands[i].Caption = "Band " + i;
				bar.Controls.Add(bands[i]);
			}
			return bar;
		}

		[Fact]
		public void PanelBarExpandsTheClickedBandAndCollapsesTheOther()
		{
			NBand[] bands;
			NPanelBar bar = PanelBar(out bands);
			string log = "";
			bar.BandExpanding += delegate(object sender, NBandCancelEventArgs e) { log += "ing" + Array.IndexOf(bands, e.Band); };
			bar.BandExpanded += delegate(object sender, NBandEventArgs e) { log += "ed" + Array.IndexOf(bands, e.Band); };
			using (Form form = Show(bar))
			{
				bands[0].State = BandState.Expanded;
				foreach (Control c in bands[2].Controls)
					if (c is NButton)
						((NButton)c).PerformClick();

				// Only expansions raise the two events, each as Expanding then Expanded.
				// Collapsing band 0 raises neither.
				Assert.Equal("ing0ed0ing2ed2", log);
				Assert.Equal(BandState.Collapsed, bands[0].State);
				Assert.Equal(BandState.Expanded, bands[2].State);
				Assert.Same(bands[2], bar.GetExpandedBand());
				// Collapsed bands are 22 high, stacked from a one-pixel margin. Band 2 starts
				// below two captions at 1 + 44 = 45 and fills the rest: 200 − 2 − 44 = 154.
				Assert.Equal(new Rectangle(1, 1, 148, 22), bands[0].Bounds);
				Assert.Equal(new Rectangle(1, 45, 148, 200 - 2 - 44), bands[2].Bounds);
			}
		}

		[Fact]
		public void PanelBarExpansionCanBeCancelledAndCollapsingHandsItOn()
		{
			NBand[] bands;
			NPanelBar bar = PanelBar(out bands);
			Assert.Equal(3, bar.Bands.Count);
			bands[1].State = BandState.Expanded;
			// Cancelling band 0's expansion leaves band 1 expanded.
			bar.BandExpanding += delegate(object sender, NBandCancelEventArgs e) { e.Cancel = e.Band == bands[0]; };
			bands[0].State = BandState.Expanded;
			Assert.Same(bands[1], bar.GetExpandedBand());

			// Collapsing the expanded band hands expansion to the next band. For the last band it
			// goes back to the one before.
			bands[1].State = BandState.Collapsed;
			Assert.Same(bands[2], bar.GetExpandedBand());
			bands[2].State = BandState.Collapsed;
			Assert.Same(bands[1], bar.GetExpandedBand());

			// Removing a band control drops Bands.Count to 2. Assigning an ImageList to a band
			// throws ArgumentException.
			bar.Controls.Remove(bands[2]);
			Assert.Equal(2, bar.Bands.Count);
			Assert.Throws<ArgumentException>(() => bands[0].ImageList = new ImageList());
		}
		#endregion
	}
}
