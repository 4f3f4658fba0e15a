/*
 * Tests for NUIPalette copying and colour entries, for NUIManager.ApplyPalette on control trees,
 * and for NButton's dialog result, renderer rules and painting. One test changes the global
 * palette in NUIManager, which other tests also read, so it resets the entry in a finally block.
 * PaintedButton renders through OnPaint into an offscreen bitmap, so the button's colours can be
 * checked without showing it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Nevron.UI.WinForm.Controls;
using Xunit;

namespace Nevron.UI.WinForm.Controls.Tests
{
	/// <summary>
	/// The palette, NUIManager.ApplyPalette and NButton.
	/// </summary>
	public class PaletteAndButtonTests
	{
		#region Jobs
		[Fact]
		public void ApplyPaletteGivesAFormAndItsButtonsTheGlobalPaletteColours()
		{
			// This entry belongs to the global palette that every test shares. The finally block
			// sets it back to Color.Empty, which clears the custom colour.
			NColorTableEntry control = NUIManager.m_Palette.m_ColorTable.m_Control;
			control.CustomColor = Color.FromArgb(10, 120, 200);
			try
			{
				using (Form form = new Form())
				{
					Panel panel = new Panel();
					NButton button = new NButton();
					panel.Controls.Add(button);
					form.Controls.Add(panel);

					// The button sits inside a Panel, so this overload has to reach nested
					// controls. The button is expected to receive its own palette copy, not the
					// global instance.
					NUIManager.ApplyPalette(form);

					Assert.Equal(Color.FromArgb(10, 120, 200).ToArgb(), form.BackColor.ToArgb());
					Assert.Equal(Color.FromArgb(10, 120, 200).ToArgb(), button.Palette.m_ColorTable.m_Control.Color.ToArgb());
					Assert.NotSame(NUIManager.m_Palette, button.Palette);
				}
			}
			finally
			{
				control.CustomColor = Color.Empty;
			}
		}

		[Fact]
		public void ButtonOnAModalFormClosesItWithItsDialogResult()
		{
			using (Form form = new Form())
			{
				NButton ok = new NButton();
				ok.DialogResult = DialogResult.OK;
				ok.Text = "OK";
				int clicks = 0;
				ok.Click += delegate { clicks++; };
				form.Controls.Add(ok);
				// ShowDialog blocks until the form closes. If the click never closes it, the
				// 5-second timer sets Abort so the test fails instead of hanging.
				Timer failSafe = new Timer();
				failSafe.Interval = 5000;
				failSafe.Tick += delegate { failSafe.Stop(); form.DialogResult = DialogResult.Abort; };
				// BeginInvoke delays the click until the modal loop is running.
				form.Shown += delegate { failSafe.Start(); form.BeginInvoke(new MethodInvoker(ok.PerformClick)); };

				Assert.Equal(DialogResult.OK, form.ShowDialog());
				Assert.Equal(1, clicks);
			}
		}

		[Fact]
		public void ButtonPaintsItsStateInThePaletteColours()
		{
			using (PaintedButton button = new PaintedButton())
			{
				button.Size = new Size(60, 24);
				button.Palette.m_ColorTable.m_Control.CustomColor = Color.FromArgb(0, 128, 0);
				button.Palette.m_ColorTable.m_HighlightBackColor.CustomColor = Color.FromArgb(200, 0, 0);

				// With nothing set, the pixel is expected in the Control colour; once the state is
				// Hovered, it is expected in the highlight back colour.
				Assert.Equal(Color.FromArgb(0, 128, 0).ToArgb(), button.PixelAt(5, 5).ToArgb());

				button.State = InteractiveState.Hovered;
				Assert.Equal(Color.FromArgb(200, 0, 0).ToArgb(), button.PixelAt(5, 5).ToArgb());
			}
		}
		#endregion

		#region Rules
		[Fact]
		public void CopyTakesValuesKeepsInheritanceAndRaisesPaletteChangedUnlessSuspended()
		{
			NUIPalette source = new NUIPalette();
			source.m_ColorTable.m_Border.CustomColor = Color.Red;
			source.Style3D = Style3D.Light3D;
			NUIPalette target = new NUIPalette();
			int changes = 0;
			target.PaletteChanged += delegate { changes++; };

			// The copy is expected to raise PaletteChanged once and to fill the target's own
			// colour table, so later changes to the source do not reach the target.
			target.Copy(source);
			Assert.Equal(1, changes);
			Assert.Equal(Color.Red.ToArgb(), target.m_ColorTable.m_Border.Color.ToArgb());
			Assert.Equal(Style3D.Light3D, target.Style3D);
			Assert.NotSame(source.m_ColorTable, target.m_ColorTable);

			source.m_ColorTable.m_Border.CustomColor = Color.Blue;
			Assert.Equal(Color.Red.ToArgb(), target.m_ColorTable.m_Border.Color.ToArgb());

			// SuspendEvents stops the event; the change count stays at 1.
			target.SuspendEvents = true;
			target.Copy(source);
			Assert.Equal(1, changes);
		}

		[Fact]
		public void ColourEntryGivesTheCustomColourWhenSetAndShouldSerializeFollowsIt()
		{
			NUIPalette palette = new NUIPalette();
			NColorTableEntry entry = palette.m_ColorTable.m_Text;
			// Without a custom colour the entry reports SystemColors.ControlText. ShouldSerialize
			// is true only while some entry has a custom colour, and setting Color.Empty clears it
			// again.
			Assert.False(palette.ShouldSerialize());
			Assert.Equal(SystemColors.ControlText.ToArgb(), entry.Color.ToArgb());

			entry.CustomColor = Color.Orange;
			Assert.Equal(Color.Orange.ToArgb(), entry.Color.ToArgb());
			Assert.True(palette.ShouldSerialize());

			entry.CustomColor = Color.Empty;
			Assert.False(palette.ShouldSerialize());
		}

		[Fact]
		public void NonProviderChildrenAreReachedOnlyWhenRecursing()
		{
			NUIPalette palette = new NUIPalette();
			palette.m_ColorTable.m_Control.CustomColor = Color.Purple;
			using (Panel panel = new Panel())
			{
				NButton button = new NButton();
				panel.Controls.Add(button);

				// Panel does not take a palette itself. Only the recursive call reaches the button
				// inside it.
				NUIManager.ApplyPalette(panel, palette, false);
				Assert.NotEqual(Color.Purple.ToArgb(), button.Palette.m_ColorTable.m_Control.Color.ToArgb());

				NUIManager.ApplyPalette(panel, palette, true);
				Assert.Equal(Color.Purple.ToArgb(), button.Palette.m_ColorTable.m_Control.Color.ToArgb());
			}
		}

		[Fact]
		public void ButtonRendererAcceptsOnlyButtonRenderersAndKeepsThePalette()
		{
			using (NButton button = new NButton())
			{
				button.Palette.m_ColorTable.m_Control.CustomColor = Color.Teal;
				// The Renderer setter rejects renderers that are not NButtonRenderer, and the
				// Palette setter rejects null, each with ArgumentException. A valid new renderer
				// keeps the custom colour already set on the palette.
				Assert.Throws<ArgumentException>(() => button.Renderer = new NControlRenderer());
				Assert.Throws<ArgumentException>(() => button.Palette = null);

				NButtonRenderer renderer = new NButtonRenderer(button);
				button.Renderer = renderer;
				Assert.Same(renderer, button.Renderer);
				Assert.Equal(Color.Teal.ToArgb(), button.Palette.m_ColorTable.m_Control.Color.ToArgb());
			}
		}
		#endregion

		#region Helpers
		/// <summary>
		/// An NButton whose painting a test can look at.
		/// </summary>
		private class PaintedButton : NButton
		{
			/// <summary>
			/// Draws through OnPaint into a bitmap the size of the button. The Graphics is disposed
			/// before the pixel is read.
			/// </summary>
			public Color PixelAt(int x, int y)
			{
				using (Bitmap bmp = new Bitmap(Width, Height))
				{
					using (Graphics g = Graphics.FromImage(bmp))
						OnPaint(new PaintEventArgs(g, ClientRectangle));
					return bmp.GetPixel(x, y);
				}
			}
		}
		#endregion
	}
}
