using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A copyable set of colours and style flags that the renderers draw with. Controls keep their
	/// own palette and take the values of another one through Copy.
	/// </summary>
	[Serializable]
	public class NPalette : NDisposableObject
	{
		#region Constructors
		/// <summary>
		/// Creates a palette with an empty colour table and the default styles.
		/// </summary>
		public NPalette()
		{
			m_ColorTable = new NColorTable(this);
			m_PaletteInheritance = PaletteInheritance.All;
			m_Style3D = Style3D.XP;
			m_ColorScheme = ColorScheme.WindowsDefault;
			m_ButtonStylePalette = ButtonStylePalette.Flat;
			m_Appearance = Appearance.WindowsDefault;
			m_AppearanceType = AppearanceType.WinXPDefault;
			m_PaletteRole = PaletteRole.Default;
			m_NStyle = NStyle.Blend;
			m_bXPThemeEnabled = IsThemeActive();
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Copies the colours and styles of the specified palette into this one. The inheritance
		/// setting stays; PaletteChanged fires unless events are suspended.
		/// </summary>
		public void Copy(NPalette palette)
		{
			if (palette == null || palette == this)
				return;

			m_ColorTable.Copy(palette.m_ColorTable);

			foreach (FieldInfo field in StyleFields)
				field.SetValue(this, field.GetValue(palette));

			OnPaletteChanged();
		}
		/// <summary>
		/// Returns true when any colour or style differs from a new palette of the same type.
		/// </summary>
		public bool ShouldSerialize()
		{
			NPalette defaults = (NPalette)Activator.CreateInstance(GetType());
			try
			{
				if (!m_ColorTable.HasSameColors(defaults.m_ColorTable))
					return true;

				foreach (FieldInfo field in StyleFields)
				{
					if (!object.Equals(field.GetValue(this), field.GetValue(defaults)))
						return true;
				}
				return false;
			}
			finally
			{
				defaults.Dispose();
			}
		}
		#endregion

		#region Events
		/// <summary>
		/// Fires when the palette changes, unless SuspendEvents is set.
		/// </summary>
		public event PaletteChangeEventHandler PaletteChanged
		{
			add { m_PaletteChanged += value; }
			remove { m_PaletteChanged -= value; }
		}
		/// <summary>
		/// Raises PaletteChanged unless events are suspended.
		/// </summary>
		protected internal virtual void OnPaletteChanged()
		{
			if (m_bSuspendEvents || m_PaletteChanged == null)
				return;

			m_PaletteChanged(this, new PaletteChangeEventArgs());
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets whether PaletteChanged is held back.
		/// </summary>
		[Browsable(false)]
		public bool SuspendEvents
		{
			get { return m_bSuspendEvents; }
			set { m_bSuspendEvents = value; }
		}
		/// <summary>
		/// Gets or sets which values of a higher level palette change are applied to this one.
		/// </summary>
		[DefaultValue(PaletteInheritance.All)]
		public PaletteInheritance PaletteInheritance
		{
			get { return m_PaletteInheritance; }
			set { m_PaletteInheritance = value; }
		}
		/// <summary>
		/// Gets or sets the 3-D style of borders and buttons.
		/// </summary>
		public Style3D Style3D
		{
			get { return m_Style3D; }
			set
			{
				m_Style3D = value;
				OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets or sets the style family of the palette.
		/// </summary>
		public NStyle NStyle
		{
			get { return m_NStyle; }
			set
			{
				m_NStyle = value;
				OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets whether the controls draw with the operating system theme.
		/// </summary>
		[Browsable(false)]
		public bool IsXPThemeEnabled
		{
			get { return m_bXPThemeEnabled; }
		}
		/// <summary>
		/// Gets whether the controls draw without a theme, in the classic look.
		/// </summary>
		[Browsable(false)]
		public bool IsWindowsClassicThemeEnabled
		{
			get { return !m_bXPThemeEnabled; }
		}
		/// <summary>
		/// Gets or sets whether toolbar commands track the mouse as the system toolbars do.
		/// </summary>
		[DefaultValue(false)]
		public bool MSDrawToolbarHotTracking
		{
			get { return m_bMSDrawToolbarHotTracking; }
			set
			{
				m_bMSDrawToolbarHotTracking = value;
				OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets or sets whether tab controls draw a single-line border.
		/// </summary>
		[DefaultValue(false)]
		public bool UseNet2Border
		{
			get { return m_bUseNet2Border; }
			set
			{
				m_bUseNet2Border = value;
				OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets or sets the style of tabs drawn with the palette.
		/// </summary>
		[DefaultValue(TabStyle.Standard)]
		public TabStyle Style
		{
			get { return m_TabStyle; }
			set
			{
				m_TabStyle = value;
				OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets or sets whether the palette or the strip decides the space between tabs.
		/// </summary>
		[DefaultValue(TabSpaceMode.Automatic)]
		public TabSpaceMode TabSpaceMode
		{
			get { return m_TabSpaceMode; }
			set
			{
				m_TabSpaceMode = value;
				OnPaletteChanged();
			}
		}
		/// <summary>
		/// Gets or sets whether tabs drawn with the palette leave no space between them.
		/// </summary>
		[DefaultValue(false)]
		public bool OverrideDefaultTabSpace
		{
			get { return m_bOverrideDefaultTabSpace; }
			set
			{
				m_bOverrideDefaultTabSpace = value;
				OnPaletteChanged();
			}
		}
		#endregion

		#region Second names
		internal PaletteInheritance m_eInheritance
		{
			get { return PaletteInheritance; }
			set { PaletteInheritance = value; }
		}
		internal PaletteInheritance m_InheritancePolicy
		{
			get { return PaletteInheritance; }
			set { PaletteInheritance = value; }
		}
		internal PaletteInheritance m_InheritanceFlags
		{
			get { return PaletteInheritance; }
			set { PaletteInheritance = value; }
		}
		internal Style3D m_Style
		{
			get { return m_Style3D; }
		}
		internal Style3D m_eLight3D
		{
			get { return m_Style3D; }
		}
		internal bool m_IsThemed
		{
			get { return IsXPThemeEnabled; }
		}
		#endregion

		#region Implementation
		private static FieldInfo[] StyleFields
		{
			get
			{
				if (s_StyleFields == null)
				{
					System.Collections.ArrayList list = new System.Collections.ArrayList();
					foreach (FieldInfo info in typeof(NPalette).GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
					{
						if (info.FieldType.IsValueType && !info.IsNotSerialized && info.Name != "m_PaletteInheritance")
							list.Add(info);
					}
					s_StyleFields = (FieldInfo[])list.ToArray(typeof(FieldInfo));
				}
				return s_StyleFields;
			}
		}
		private static bool IsThemeActive()
		{
			try
			{
				return System.Windows.Forms.VisualStyles.VisualStyleRenderer.IsSupported;
			}
			catch (Exception)
			{
				return false;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// The colours of the palette.
		/// </summary>
		public NColorTable m_ColorTable;
		internal PaletteInheritance m_PaletteInheritance;
		internal Style3D m_Style3D;
		internal ColorScheme m_ColorScheme;
		internal ButtonStylePalette m_ButtonStylePalette;
		internal Appearance m_Appearance;
		internal AppearanceType m_AppearanceType;
		internal PaletteRole m_PaletteRole;
		internal NStyle m_NStyle;
		internal bool m_bXPThemeEnabled;
		internal bool m_bSimulateWhenDisabled;
		internal bool m_bProgressBarHighlightEnabled;
		internal bool m_bMSDrawToolbarHotTracking;
		internal bool m_bUseNet2Border;
		internal TabStyle m_TabStyle;
		internal TabSpaceMode m_TabSpaceMode;
		internal bool m_bOverrideDefaultTabSpace;
		[NonSerialized]
		internal bool m_bSuspendEvents;
		[NonSerialized]
		private PaletteChangeEventHandler m_PaletteChanged;
		[NonSerialized]
		private static FieldInfo[] s_StyleFields;
		#endregion
	}

	/// <summary>
	/// Data of the PaletteChanged event.
	/// </summary>
	public class PaletteChangeEventArgs : EventArgs
	{
	}

	/// <summary>
	/// Handles the PaletteChanged event of an NPalette.
	/// </summary>
	public delegate void PaletteChangeEventHandler(NPalette palette, PaletteChangeEventArgs e);
}
