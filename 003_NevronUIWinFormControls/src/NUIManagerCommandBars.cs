using System;
using System.Collections;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The global menu options and the registry of command bars managers and MDI menu targets.
	/// </summary>
	public static partial class NUIManager
	{
		#region Menu options
		/// <summary>
		/// Gets the global menu options: the default menu window type among them.
		/// </summary>
		public static NGlobalMenuOptions Instance
		{
			get { return s_MenuOptions; }
		}
		/// <summary>
		/// Gets the global menu options in force: the hover delay among them.
		/// </summary>
		public static NGlobalMenuOptions ActiveDefaults
		{
			get { return s_MenuOptions; }
		}
		#endregion

		#region Command bars managers
		/// <summary>
		/// Registers a command bars manager, so its menu bar can serve the MDI children of its
		/// form.
		/// </summary>
		public static void RegisterComponent(NCommandBarsManager manager)
		{
			if (manager != null && !s_Managers.Contains(manager))
				s_Managers.Add(manager);
		}
		/// <summary>
		/// Removes a command bars manager from the registry.
		/// </summary>
		public static void UnregisterComponent(NCommandBarsManager manager)
		{
			s_Managers.Remove(manager);
		}
		/// <summary>
		/// Returns the menu bar that shows the MDI child buttons of the form: the menu bar of a
		/// registered manager hosted on the form; null when there is none.
		/// </summary>
		public static INMdiMenuTarget GetMdiMenuTarget(Form form)
		{
			if (form == null)
				return null;

			foreach (INMdiMenuTarget target in s_MenuTargets)
			{
				if (target.Form == form)
					return target;
			}
			foreach (NCommandBarsManager manager in s_Managers)
			{
				if (manager.m_ParentControl == null || manager.m_ParentControl.FindForm() != form)
					continue;

				NMenuBar menu = manager.m_Toolbars.GetMenu();
				if (menu == null)
					continue;

				s_MenuTargets.Add(menu);
				return menu;
			}
			return null;
		}
		#endregion

		#region Fields
		/// <summary>
		/// The menu targets found for forms; a menu bar leaves it when disposed.
		/// </summary>
		internal static ArrayList s_MenuTargets = new ArrayList();
		private static ArrayList s_Managers = new ArrayList();
		private static NGlobalMenuOptions s_MenuOptions = new NGlobalMenuOptions();
		#endregion
	}
}
