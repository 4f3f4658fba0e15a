/*
 * Builds a palette whose default colours all come from the system colours. The constructor calls
 * Init, which writes the DefaultColor of each entry in the inherited colour table. Two blends of
 * Highlight with ControlLightLight are computed once and shared by several highlight entries.
 * Together they give one hover colour and one pressed colour.
 */
using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The palette of the controls: its colours come from the system colours.
	/// </summary>
	[Serializable]
	public class NUIPalette : NPalette
	{
		#region Constructors
		/// <summary>
		/// Creates a palette filled with the system colours.
		/// </summary>
		public NUIPalette()
		{
			// Init is virtual and called from here, so a subclass override runs before the
			// subclass's own constructor body. The override must not depend on fields that body
			// sets.
			Init();
		}
		#endregion

		#region Protected Virtuals
		/// <summary>
		/// Fills the default colours of the colour table from the system colours. Subclasses call
		/// the base first and then change what they need.
		/// </summary>
		protected internal virtual void Init()
		{
			NColorTable t = m_ColorTable;
			// The two blends differ only in their last argument, 180 versus 150. Any change to
			// either one reaches every entry that shares it below.
			Color hover = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 180);
			Color pressed = NColorHelper.CalculateColor(SystemColors.Highlight, SystemColors.ControlLightLight, 150);

			t.m_Control.DefaultColor = SystemColors.Control;
			t.m_ControlText.DefaultColor = SystemColors.ControlText;
			t.m_ControlLight.DefaultColor = SystemColors.ControlLight;
			t.m_Border.DefaultColor = SystemColors.ControlDark;
			t.m_Text.DefaultColor = SystemColors.ControlText;
			t.m_ButtonDefaultText.DefaultColor = SystemColors.ControlText;
			t.m_BackgroundStart.DefaultColor = SystemColors.ControlLightLight;
			t.m_BackgroundEnd.DefaultColor = SystemColors.Control;
			t.ActiveBorder.DefaultColor = SystemColors.ControlDark;
			t.m_LightLight.DefaultColor = SystemColors.ControlLightLight;
			t.m_Dark.DefaultColor = SystemColors.ControlDark;
			t.m_DarkShadow.DefaultColor = SystemColors.ControlDarkDark;
			t.m_CaptionText.DefaultColor = SystemColors.ActiveCaptionText;
			t.m_CaptionBackground.DefaultColor = SystemColors.ActiveCaption;
			t.m_ShadowInner.DefaultColor = SystemColors.ControlDark;
			t.m_ProgressBarBar.DefaultColor = SystemColors.Highlight;
			t.m_Menu.DefaultColor = SystemColors.Menu;
			t.m_HoverText.DefaultColor = SystemColors.ControlText;
			t.m_HoverBorder.DefaultColor = SystemColors.Highlight;
			t.m_HighlightText.DefaultColor = SystemColors.HighlightText;
			t.m_HighlightBackPressed.DefaultColor = pressed;
			t.m_HighlightBackColor.DefaultColor = hover;
			t.m_ButtonLogicalBorderLightColor.DefaultColor = SystemColors.ControlLight;
			t.m_ButtonHoveredBack.DefaultColor = SystemColors.ControlText;
			t.m_ButtonDisabledDark.DefaultColor = SystemColors.ControlDark;
			// These entries reuse Highlight and HighlightText, and the shared hover and pressed
			// blends. Hover and pressed each feed two entries here in addition to
			// m_HighlightBackColor and m_HighlightBackPressed above.
			t.l1llIlIl1.DefaultColor = SystemColors.Highlight;
			t.l1IlIl1l1.DefaultColor = SystemColors.Highlight;
			t.l11IIIll1.DefaultColor = SystemColors.HighlightText;
			t.lIlllIl1.DefaultColor = hover;
			t.l1lIl1l11I.DefaultColor = hover;
			t.l1Illll11.DefaultColor = pressed;
			t.l111l1IIl.DefaultColor = pressed;
			t.lII1l1I11.DefaultColor = SystemColors.ControlText;
			t.lIIlIlIll.DefaultColor = SystemColors.Control;
		}
		#endregion
	}
}
