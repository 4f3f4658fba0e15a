/*
 * Draws and drives the caption strip at the top of a band. It docks to the top of its NBand and
 * never takes focus or shows as a default button. It paints only through the NPanelBarRenderer
 * that the band's parent bar holds. ComputeBorderPart picks which edges get a border from the
 * band's state and its neighbours.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls;

[ToolboxItemAttribute(false)]
internal class BandCaptionButton : NButton
{
	public BandCaptionButton()
	{
		base.Height = 20;
		Dock = DockStyle.Top;
		m_Info.m_bFocusOnClick = false;
		m_Info.m_bAllowFocusCue = false;
	}

	public override void NotifyDefault(bool value)
	{
		base.NotifyDefault(value);
		// Cleared after the base call so the caption is never drawn as a default button.
		m_Info.m_bIsDefault = false;
	}

	protected override NButtonBaseInfo CreateButtonInfo()
	{
		return new BandCaptionButtonInfo(this);
	}

	public override void ApplyPalette(NPalette Palette)
	{
	}

	protected override void OnPaint(PaintEventArgs e)
	{
		// A button whose band is not inside a panel bar has no such renderer and is left
		// unpainted.
		if (!(Renderer is NPanelBarRenderer nPanelBarRenderer))
		{
			return;
		}
		Graphics graphics = e.Graphics;
		graphics.Clear(BackColor);
		NBand nBand = Parent as NBand;
		nPanelBarRenderer.DrawButtonBackground(graphics, nBand);
		nPanelBarRenderer.DrawButtonBorder(graphics, nBand);
		nPanelBarRenderer.DrawButtonImage(graphics, nBand);
		nPanelBarRenderer.DrawButtonText(graphics, nBand);
	}

	protected override NButtonRenderer CreateRendererCore()
	{
		return null;
	}

	public override NUIRenderer Renderer
	{
		get
		{
			if (Parent == null || Parent.Parent == null)
			{
				return null;
			}
			return ((NPanelBar)(object)Parent.Parent).m_Renderer;
		}
		set
		{
		}
	}

	internal BorderPart ComputeBorderPart()
	{
		NBand nBand = Parent as NBand;
		NPanelBar nPanelBar = nBand.Parent as NPanelBar;
		int count = nPanelBar.Controls.Count;
		int num = nPanelBar.Controls.IndexOf(nBand);
		NBand nBand2 = null;
		if (num > 0)
		{
			nBand2 = nPanelBar.Controls[num - 1] as NBand;
		}
		NBand nBand3 = null;
		if (num < count - 1)
		{
			nBand3 = nPanelBar.Controls[num + 1] as NBand;
		}
		BorderPart borderPart = BorderPart.None;
		// Example with three bands and the first expanded: the first gets Bottom, the second Top
		// and Bottom, and the third None.
		switch (nBand.m_State)
		{
		case BandState.Expanded:
			borderPart |= BorderPart.Bottom;
			break;
		case BandState.Collapsed:
			if (nBand2 != null && nBand2.m_State == BandState.Expanded)
			{
				borderPart |= BorderPart.Top;
			}
			if (nBand3 != null)
			{
				borderPart |= BorderPart.Bottom;
			}
			break;
		}
		return borderPart;
	}
}
