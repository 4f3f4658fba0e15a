using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A scrolling panel that fills the part of its parent that docked controls leave free.
	/// </summary>
	public class ContainerPanelBase : Panel
	{
		/// <summary>
		/// Creates the panel.
		/// </summary>
		public ContainerPanelBase()
		{
			Dock = DockStyle.Fill;
			AutoScroll = true;
		}
	}
}
