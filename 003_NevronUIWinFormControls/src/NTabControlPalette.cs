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
		// Theme colors are read only when l1llll1I is zero and l1IIIII1l is set. Otherwise the
		// base defaults stay.
		if (l1llll1I != 0 || !l1IIIII1l)
		{
			return;
		}
		m_ColorTable.m_Control.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "TAB", 9, 1, 3821);
		m_ColorTable.lIIlIlIll.DefaultColor = NUIRenderer.GetThemeColor(IntPtr.Zero, "TAB", 1, 1, 3822);
	}
}
