/*
 * Shrinks the base paint rectangle by ArrowWidth + 4 when the arrow is shown. For example, with an
 * arrow width of 14, the width drops by 18.
 */
using System.Drawing;
using System.ComponentModel.Design;


namespace Nevron.UI.WinForm.Controls
{
	internal class NOptionButtonInfo : NButtonInfo
	{
		internal NOptionButtonInfo(NOptionButton parent) : base(parent)
		{
		}
		protected internal override Rectangle GetPaintRect()
		{
			NOptionButton opButton = (NOptionButton)m_Parent;
			Rectangle rect = base.GetPaintRect();
			if(opButton.m_bShowArrow) rect.Width -= (opButton.m_iArrowWidth+4);
			return rect;
		}
	}
}
