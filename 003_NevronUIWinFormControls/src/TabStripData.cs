/*
 * Pairs a tab strip with an untyped item list that starts empty.
 */
using System.Collections;

namespace Nevron.UI.WinForm.Controls;
internal class TabStripData
{
	internal ArrayList Items;

	internal NTabStrip Strip;

	internal TabStripData(NTabStrip strip)
	{
		Strip = strip;
		Items = new ArrayList();
	}
}
