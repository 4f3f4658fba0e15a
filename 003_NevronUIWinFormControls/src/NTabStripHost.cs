using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A control that hosts a tab strip and a panel of its own buttons at the far end.
	/// </summary>
	public class NTabStripHost : Control
	{
		#region Construction
		internal NTabStripHost()
		{
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

			m_Buttons = new Panel();
			m_Buttons.Visible = false;
			m_Buttons.Parent = this;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Lays out the strip and the buttons again and repaints; the strip calls it when its size
		/// may have changed.
		/// </summary>
		internal virtual void RelayoutAndInvalidate()
		{
			Invalidate(true);
		}
		#endregion

		#region Fields
		/// <summary>
		/// The hosted strip.
		/// </summary>
		internal NTabStrip m_TabStrip;
		/// <summary>
		/// The panel of the host's buttons.
		/// </summary>
		internal Panel m_Buttons;
		#endregion
	}
}
