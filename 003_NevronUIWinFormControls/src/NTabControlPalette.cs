using System;

namespace Nevron.UI.WinForm.Controls;

[Serializable]
public class NTabControlPalette : NUIPalette
{
	public NTabControlPalette()
	{
	}

	protected internal override void Init()
	{
		base.Init();
		// Theme colors are read only when m_ColorScheme is zero and IsXPThemeEnabled is set. Otherwise the
		// base defaults stay.
		if (m_ColorScheme != 0 || !IsXPThemeEnabled)
		{
			return;
		}
		m_ColorTable.m_Control.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "TAB", 9, 1, 3821);
		m_ColorTable.lIIlIlIll.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "TAB", 1, 1, 3822);
	}
}
