using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Global services of the controls: the global palette and its application to forms and
	/// controls.
	/// </summary>
	public static partial class NUIManager
	{
		#region Palette
		/// <summary>
		/// Applies the global palette to the control and every control it holds.
		/// </summary>
		public static void ApplyPalette(Control control)
		{
			ApplyPalette(control, m_Palette, true);
		}
		/// <summary>
		/// Applies the palette to the control and every control it holds.
		/// </summary>
		public static void ApplyPalette(Control control, NPalette palette)
		{
			ApplyPalette(control, palette, true);
		}
		/// <summary>
		/// Applies the palette (the global one when null) to the control. A control drawn with a
		/// palette takes a copy of it and passes it on to its children itself; a form takes the
		/// palette's colours. With recurse, the children of any other control are reached too.
		/// </summary>
		public static void ApplyPalette(Control control, NPalette palette, bool recurse)
		{
			if (control == null)
				return;
			if (palette == null)
				palette = m_Palette;

			INPaletteProvider provider = control as INPaletteProvider;
			if (provider != null)
			{
				provider.ApplyPalette(palette);
				return;
			}

			if (control is Form)
			{
				control.BackColor = palette.m_ColorTable.m_Control.Color;
				control.ForeColor = palette.m_ColorTable.m_ControlText.Color;
			}

			if (recurse)
				UpdateChildControls(control, palette);
		}
		/// <summary>
		/// Applies the palette to every control the parent holds and to their children.
		/// </summary>
		public static void UpdateChildControls(Control parent, NPalette palette)
		{
			if (parent == null)
				return;

			foreach (Control child in parent.Controls)
				ApplyPalette(child, palette, true);
		}
		#endregion

		#region Fields
		/// <summary>
		/// The global palette, applied where no other is given.
		/// </summary>
		public static NPalette m_Palette = new NUIPalette();
		/// <summary>
		/// When set, the command bars manager suspends the layout of its host while it sets up
		/// its docks.
		/// </summary>
		internal static bool m_bSuspendHostLayout = true;
		/// <summary>
		/// When set, a disposed command bars manager neither unregisters itself nor disposes its
		/// toolbars and docks.
		/// </summary>
		internal static bool m_bSkipDisposeCleanup;
		#endregion
	}
}
