using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Loads the images the controls ship as embedded resources.
	/// </summary>
	public static class NResourceHelper
	{
		/// <summary>
		/// Builds an image list from a strip bitmap embedded in the assembly of the type: the strip
		/// is cut into images of the specified size, and the transparent colour is made clear. When
		/// the assembly holds no such resource the list is returned empty.
		/// </summary>
		public static ImageList ImageListFromBitmap(Type type, Size imageSize, Color transparent, string resourceName)
		{
			ImageList list = new ImageList();
			list.ImageSize = imageSize;
			list.ColorDepth = ColorDepth.Depth32Bit;

			Stream stream = type.Assembly.GetManifestResourceStream(resourceName);
			if (stream == null)
				return list;

			// The list keeps the strip and cuts it when its images are first drawn, so it gets a
			// copy that does not depend on the stream.
			using (stream)
			using (Bitmap loaded = new Bitmap(stream))
			{
				list.TransparentColor = transparent;
				list.Images.AddStrip(new Bitmap(loaded));
			}
			return list;
		}
	}
}
