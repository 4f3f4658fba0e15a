using System;
using System.Drawing;
using System.Reflection;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The colours of an NPalette, one entry a role.
	/// </summary>
	[Serializable]
	public class NColorTable
	{
		#region Constructors
		internal NColorTable(NPalette owner)
		{
			foreach (FieldInfo field in EntryFields)
				field.SetValue(this, new NColorTableEntry(owner));
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Copies the default and custom colour of every entry.
		/// </summary>
		internal void Copy(NColorTable table)
		{
			foreach (FieldInfo field in EntryFields)
			{
				NColorTableEntry from = (NColorTableEntry)field.GetValue(table);
				NColorTableEntry to = (NColorTableEntry)field.GetValue(this);
				to.m_DefaultColor = from.m_DefaultColor;
				to.m_CustomColor = from.m_CustomColor;
			}
		}
		/// <summary>
		/// Returns true when every entry gives the same colour as in the specified table.
		/// </summary>
		internal bool HasSameColors(NColorTable table)
		{
			foreach (FieldInfo field in EntryFields)
			{
				NColorTableEntry a = (NColorTableEntry)field.GetValue(this);
				NColorTableEntry b = (NColorTableEntry)field.GetValue(table);
				if (a.Color.ToArgb() != b.Color.ToArgb())
					return false;
			}
			return true;
		}
		private static FieldInfo[] EntryFields
		{
			get
			{
				if (s_EntryFields == null)
				{
					System.Collections.ArrayList list = new System.Collections.ArrayList();
					foreach (FieldInfo info in typeof(NColorTable).GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
					{
						if (info.FieldType == typeof(NColorTableEntry))
							list.Add(info);
					}
					s_EntryFields = (FieldInfo[])list.ToArray(typeof(FieldInfo));
				}
				return s_EntryFields;
			}
		}
		#endregion

		#region Fields
		[NonSerialized]
		private static FieldInfo[] s_EntryFields;

		/// <summary>Face of controls.</summary>
		public NColorTableEntry m_Control;
		/// <summary>Text on control faces.</summary>
		public NColorTableEntry m_ControlText;
		/// <summary>Light face shade.</summary>
		public NColorTableEntry m_ControlLight;
		/// <summary>Flat borders.</summary>
		public NColorTableEntry m_Border;
		/// <summary>Text.</summary>
		public NColorTableEntry m_Text;
		/// <summary>Text of buttons.</summary>
		public NColorTableEntry m_ButtonDefaultText;
		/// <summary>Start of background gradients.</summary>
		public NColorTableEntry m_BackgroundStart;
		/// <summary>End of background gradients.</summary>
		public NColorTableEntry m_BackgroundEnd;
		/// <summary>Border of the active item.</summary>
		public NColorTableEntry ActiveBorder;
		/// <summary>Lightest face shade.</summary>
		public NColorTableEntry m_LightLight;
		/// <summary>Dark face shade.</summary>
		public NColorTableEntry m_Dark;
		/// <summary>Darkest face shade.</summary>
		public NColorTableEntry m_DarkShadow;
		/// <summary>Caption text.</summary>
		public NColorTableEntry m_CaptionText;
		/// <summary>Caption background.</summary>
		public NColorTableEntry m_CaptionBackground;
		/// <summary>Inner shadow of sunken borders.</summary>
		public NColorTableEntry m_ShadowInner;
		/// <summary>Bar of progress bars.</summary>
		public NColorTableEntry m_ProgressBarBar;
		/// <summary>Menu background.</summary>
		public NColorTableEntry m_Menu;
		/// <summary>Text of hovered items.</summary>
		public NColorTableEntry m_HoverText;
		/// <summary>Border of hovered items.</summary>
		public NColorTableEntry m_HoverBorder;
		/// <summary>Text of highlighted items.</summary>
		public NColorTableEntry m_HighlightText;
		/// <summary>Background of pressed highlighted items.</summary>
		public NColorTableEntry m_HighlightBackPressed;
		/// <summary>Background of highlighted items.</summary>
		public NColorTableEntry m_HighlightBackColor;
		/// <summary>Light border of buttons.</summary>
		public NColorTableEntry m_ButtonLogicalBorderLightColor;
		/// <summary>Glyphs of hovered buttons.</summary>
		public NColorTableEntry m_ButtonHoveredBack;
		/// <summary>Dark border of buttons.</summary>
		public NColorTableEntry m_ButtonDisabledDark;
		/// <summary>Pressed highlight.</summary>
		public NColorTableEntry l1Illll11;
		/// <summary>Pressed highlight, second use.</summary>
		public NColorTableEntry l111l1IIl;
		/// <summary>Hovered highlight.</summary>
		public NColorTableEntry lIlllIl1;
		/// <summary>Highlight.</summary>
		public NColorTableEntry l1llIlIl1;
		/// <summary>Hovered highlight, second use.</summary>
		public NColorTableEntry l1lIl1l11I;
		/// <summary>Highlight, second use.</summary>
		public NColorTableEntry l1IlIl1l1;
		/// <summary>Text on highlight.</summary>
		public NColorTableEntry l11IIIll1;
		/// <summary>Glyphs in the default state.</summary>
		public NColorTableEntry lII1l1I11;
		/// <summary>Background of tab pages.</summary>
		public NColorTableEntry lIIlIlIll;
		#endregion
	}

	/// <summary>
	/// One colour of a colour table: a default colour, and a custom colour that takes its place
	/// when set.
	/// </summary>
	[Serializable]
	public class NColorTableEntry
	{
		#region Constructors
		internal NColorTableEntry(NPalette owner)
		{
			m_Owner = owner;
			m_DefaultColor = Color.Empty;
			m_CustomColor = Color.Empty;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Returns the colour as a gray of its own brightness, made lighter by -amount (darker by a
		/// positive amount).
		/// </summary>
		public Color GetGrayed(int amount)
		{
			Color color = Color;
			int gray = (int)(color.R * 0.3 + color.G * 0.59 + color.B * 0.11) - amount;
			gray = Math.Max(0, Math.Min(255, gray));
			return Color.FromArgb(color.A, gray, gray, gray);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the colour used while no custom colour is set.
		/// </summary>
		public Color DefaultColor
		{
			get { return m_DefaultColor; }
			set { m_DefaultColor = value; }
		}
		/// <summary>
		/// Gets or sets the custom colour; Color.Empty means none.
		/// </summary>
		public Color CustomColor
		{
			get { return m_CustomColor; }
			set
			{
				m_CustomColor = value;
				if (m_Owner != null)
					m_Owner.OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets the custom colour when set, else the default colour.
		/// </summary>
		public Color Color
		{
			get { return m_CustomColor.IsEmpty ? m_DefaultColor : m_CustomColor; }
		}
		/// <summary>
		/// Gets a dark shade of the colour.
		/// </summary>
		public Color Dark
		{
			get { return NColorHelper.Dark(Color); }
		}
		/// <summary>
		/// Gets a light shade of the colour.
		/// </summary>
		public Color Light
		{
			get { return System.Windows.Forms.ControlPaint.Light(Color); }
		}
		/// <summary>
		/// Gets the lightest shade of the colour.
		/// </summary>
		public Color LightLight
		{
			get { return NColorHelper.LightLight(Color); }
		}
		#endregion

		#region Fields
		[NonSerialized]
		internal NPalette m_Owner;
		internal Color m_DefaultColor;
		internal Color m_CustomColor;
		#endregion
	}
}
