/*
 * Maps caption-button interaction states to the owning band. A collapsed band's caption behaves
 * like an ordinary button, while an expanded band's caption stays pressed except while hovered.
 */
namespace Nevron.UI.WinForm.Controls;

internal class BandCaptionButtonInfo : NButtonBaseInfo
{
	internal BandCaptionButtonInfo(BandCaptionButton button)
		: base(button)
	{
	}

	protected internal override void SetState(InteractiveState state)
	{
		if (m_State == state)
		{
			return;
		}
		BandCaptionButton captionButton = m_Parent as BandCaptionButton;
		NBand nBand = captionButton.Parent as NBand;
		switch (nBand.m_State)
		{
		default:
			return;
		case BandState.Collapsed:
			base.SetState(state);
			return;
		case BandState.Expanded:
			// Any other requested state leaves m_State as it is, but the button still repaints.
			switch (state)
			{
			case InteractiveState.Default:
			case InteractiveState.Pressed:
				m_State = InteractiveState.Pressed;
				break;
			case InteractiveState.Hovered:
				m_State = InteractiveState.Hovered;
				break;
			}
			captionButton.Refresh();
			return;
		}
	}
}
