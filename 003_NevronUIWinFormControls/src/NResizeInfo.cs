using System;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The sizes of a tab strip resize.
	/// </summary>
	public class NResizeInfo
	{
		/// <summary>
		/// Creates resize information from the new and the old size.
		/// </summary>
		public NResizeInfo(Size newSize, Size oldSize)
		{
			NewSize = newSize;
			OldSize = oldSize;
		}

		/// <summary>The size the tabs have to fit into.</summary>
		public Size NewSize;
		/// <summary>The size before the resize.</summary>
		public Size OldSize;
	}
}
