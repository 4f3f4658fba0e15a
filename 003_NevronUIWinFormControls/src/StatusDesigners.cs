using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Design-time support of NHScrollBar and NVScrollBar: the standard control designer.
	/// </summary>
	public class NScrollBarDesigner : ControlDesigner
	{
	}

	/// <summary>
	/// Design-time support of NProgressBar: the standard control designer.
	/// </summary>
	public class NProgressBarDesigner : ControlDesigner
	{
	}

	/// <summary>
	/// Design-time support of NBand: a band hosts the controls dropped on it.
	/// </summary>
	public class NBandDesigner : ParentControlDesigner
	{
	}

	/// <summary>
	/// Design-time editor of NBand.ImageIndex: picks an image of the band's image list.
	/// </summary>
	public class BandImageIndexEditor : NCommandImageIndexEditor
	{
	}
}
