using System;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Helpers for controls.
	/// </summary>
	public static class NControlHelper
	{
		/// <summary>
		/// Suspends the layout of the control until EndUpdate.
		/// </summary>
		public static void BeginUpdate(Control control)
		{
			if (control != null)
				control.SuspendLayout();
		}
		/// <summary>
		/// Resumes the layout of the control; with update it is laid out and repainted.
		/// </summary>
		public static void EndUpdate(Control control, bool update)
		{
			if (control == null)
				return;

			control.ResumeLayout(update);
			if (update)
				control.Invalidate(true);
		}
		/// <summary>
		/// Returns the active window, or null.
		/// </summary>
		public static Control GetActiveControl()
		{
			// For Mono: ActiveForm stays null without a window manager, so the form holding the
			// focus is taken first.
			foreach (Form form in Application.OpenForms)
				if (form.ContainsFocus)
					return form;
			return Form.ActiveForm;
		}
	}
}
