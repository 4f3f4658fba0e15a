using System;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Design-time support of NTabStrip: a plain control designer (no control needs it to run).
	/// </summary>
	public class NTabStripDesigner : ControlDesigner
	{
	}

	/// <summary>
	/// Design-time support of NTabControl: a parent designer, since the control hosts its pages.
	/// </summary>
	public class NTabControlDesigner : ParentControlDesigner
	{
	}

	/// <summary>
	/// Design-time support of NTabPage: a parent designer, since a page hosts controls.
	/// </summary>
	public class NTabPageDesigner : ParentControlDesigner
	{
	}

	/// <summary>
	/// Design-time editor of NTabPage.ImageIndex: picks an image of the page's image list.
	/// </summary>
	public class NTabPageImageIndexEditor : NCommandImageIndexEditor
	{
	}
}
