/*
 * Empty ContainerPanelBase subclass that NBand creates on demand to hold a band's controls.
 */
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls;

[BrowsableAttribute(false)]
[ToolboxItemAttribute(false)]
[EditorBrowsableAttribute(EditorBrowsableState.Never)]
public class BandContentPanel : ContainerPanelBase
{
	public BandContentPanel()
	{
	}
}
