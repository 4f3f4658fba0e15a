/*
 * A palette whose Init fills highlight entries of its color table after the base setup. The colors
 * come either from system colors or from entries copied onto each other.
 */
using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls;
[Serializable]
internal class HighlightColorPalette : NUIPalette
{
	public HighlightColorPalette()
	{
	}

	protected internal override void Init()
	{
		base.Init();
		// When m_ColorScheme is zero, the colors come from SystemColors. 180 and 150 are the blend
		// arguments passed to NColorHelper.CalculateColor for two shades.
		if (m_ColorScheme == 0)
		{
			// Each chained assignment gives two entries one shared color: the plain highlight pair
			// first, then one blended shade for each of the next two pairs.
			m_ColorTable.l1llIlIl1.DefaultColor = (m_ColorTable.l1IlIl1l1.DefaultColor = SystemColors.Highlight);
			m_ColorTable.l11IIIll1.DefaultColor = SystemColors.HighlightText;
			m_ColorTable.lIlllIl1.DefaultColor = (m_ColorTable.l1lIl1l11I.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 180));
			m_ColorTable.l1Illll11.DefaultColor = (m_ColorTable.l111l1IIl.DefaultColor = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 150));
			return;
		}
		// For any nonzero scheme the entries are copied pairwise. l1Illll11 takes l111l1IIl's
		// LightLight, and l111l1IIl then takes that value back as its own default, so the order of
		// these assignments matters.
		m_ColorTable.l1IlIl1l1.DefaultColor = m_ColorTable.l1llIlIl1.DefaultColor;
		m_ColorTable.l1IlIl1l1.CustomColor = m_ColorTable.l1llIlIl1.CustomColor;
		m_ColorTable.l1Illll11.DefaultColor = m_ColorTable.l111l1IIl.LightLight;
		m_ColorTable.l1Illll11.CustomColor = m_ColorTable.l111l1IIl.CustomColor;
		m_ColorTable.l111l1IIl.DefaultColor = m_ColorTable.l1Illll11.DefaultColor;
		m_ColorTable.l111l1IIl.CustomColor = m_ColorTable.l1Illll11.CustomColor;
		m_ColorTable.l1lIl1l11I.DefaultColor = m_ColorTable.lIlllIl1.DefaultColor;
		m_ColorTable.l1lIl1l11I.CustomColor = m_ColorTable.lIlllIl1.CustomColor;
	}
}
