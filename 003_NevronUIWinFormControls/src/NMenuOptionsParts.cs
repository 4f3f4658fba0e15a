using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region MenuAnimation
	/// <summary>
	/// How menus appear.
	/// </summary>
	public enum MenuAnimation
	{
		/// <summary>Menus appear at once.</summary>
		None,
		/// <summary>Menus fade in.</summary>
		Fade
	}
	#endregion

	#region NDrawImageInfo
	/// <summary>
	/// The image drawn as a menu background and how it is drawn.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NDrawImageInfo
	{
		/// <summary>
		/// Gets or sets the image; null draws none.
		/// </summary>
		[DefaultValue(null)]
		public Image Image
		{
			get { return m_Image; }
			set { m_Image = value; }
		}
		/// <summary>
		/// Gets or sets whether the image is tiled.
		/// </summary>
		[DefaultValue(false)]
		public bool Tile
		{
			get { return m_bTile; }
			set { m_bTile = value; }
		}
		/// <summary>
		/// Copies the settings of another info.
		/// </summary>
		public void Copy(NDrawImageInfo info)
		{
			if (info == null)
				return;
			m_Image = info.m_Image;
			m_bTile = info.m_bTile;
		}
		internal Image m_Image;
		internal bool m_bTile;
	}
	#endregion

	#region NMenuOptions
	/// <summary>
	/// The defaults of the menu options.
	/// </summary>
	public partial class NMenuOptions
	{
		/// <summary>
		/// Creates menu options with their defaults.
		/// </summary>
		public NMenuOptions()
		{
			m_bImageAndCheck = false;
			m_bCOL = true;
			m_bImageSpace = true;
			m_bShadow = true;
			m_ImageSize = new Size(16, 16);
			m_CommandSize = new Size(20, 20);
			m_ImageInfo = new NDrawImageInfo();
		}
		/// <summary>Offset of a menu towards its owner command.</summary>
		internal int m_iDropDownMargin;
		/// <summary>Whether the menu shows a caption above its commands.</summary>
		internal bool l1lIlII1;
	}
	#endregion

	#region NContextMenu
	/// <summary>
	/// The members of the context menu that forward to its window.
	/// </summary>
	public partial class NContextMenu
	{
		/// <summary>
		/// Closes the menu and ends its keyboard loop.
		/// </summary>
		public void ExitLoop()
		{
			m_Menu.Close();
		}
		internal NKeyboardTool m_KeyboardHook { get { return m_Menu.m_lifHook; } }
		internal NMenuMessenger m_Messenger { get { return m_Menu.m_Messenger; } }
		internal NCommandRenderer m_Renderer { get { return m_Menu.m_Renderer; } }
		/// <summary>Options of the window the menu shows.</summary>
		internal NContextMenuInfo m_Info = new NContextMenuInfo();
	}
	/// <summary>
	/// Display flags of a context menu.
	/// </summary>
	public class NContextMenuInfo
	{
		internal bool m_bShowBorderWhenInactive;
		internal bool m_bNeedFocus;
	}
	#endregion
}
