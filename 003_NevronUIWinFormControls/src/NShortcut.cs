using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A key with its modifiers that executes a command.
	/// </summary>
	[Serializable]
	public class NShortcut
	{
		#region Constructors
		/// <summary>
		/// Creates a shortcut of the key and modifiers.
		/// </summary>
		public NShortcut(Keys key, Keys modifiers)
		{
			m_Key = key;
			m_Modifiers = modifiers;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Returns true when the shortcut has no key and no modifiers.
		/// </summary>
		public bool IsEmpty()
		{
			return m_Key == Keys.None && m_Modifiers == Keys.None;
		}
		/// <summary>
		/// Two shortcuts are equal when their key and modifiers are.
		/// </summary>
		public override bool Equals(object obj)
		{
			NShortcut shortcut = obj as NShortcut;
			return shortcut != null && shortcut.m_Key == m_Key && shortcut.m_Modifiers == m_Modifiers;
		}
		/// <summary>
		/// Returns a hash of the key and modifiers.
		/// </summary>
		public override int GetHashCode()
		{
			return (int)(m_Key | m_Modifiers);
		}
		/// <summary>
		/// Returns the shortcut as it is shown in menus, for example "Ctrl+Shift+E"; empty for an
		/// empty shortcut.
		/// </summary>
		public override string ToString()
		{
			if (IsEmpty())
				return string.Empty;
			return new KeysConverter().ConvertToString(m_Key | m_Modifiers);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the key.
		/// </summary>
		public Keys KeyCode
		{
			get { return m_Key; }
		}
		/// <summary>
		/// Gets the modifiers.
		/// </summary>
		public Keys Modifiers
		{
			get { return m_Modifiers; }
		}
		#endregion

		#region Fields
		internal Keys m_Key;
		internal Keys m_Modifiers;
		#endregion
	}
}
