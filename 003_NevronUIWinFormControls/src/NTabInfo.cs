using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// A snapshot of the settings of a tab strip, handed to its layout and to every tab.
	/// </summary>
	public class NTabInfo
	{
		#region Constructors
		/// <summary>
		/// Creates the settings for the specified alignment, style and palette, with the default
		/// sizes of a tab strip.
		/// </summary>
		public NTabInfo(TabAlign align, TabStyle style, NPalette palette)
		{
			Align = align;
			Style = style;
			Palette = palette;
			FitMode = TabFitMode.None;
			TextOrientation = TextOrientation.Automatic;
			TextVisibility = TabTextVisibility.All;
			ImageSize = new Size(16, 16);
			HotTrack = true;
			SelectedTabOffset = 2;
			FirstTabOffset = 6;
			TabSpace = 2;
			CurveWidth = 4;
			Height = 20;
		}
		#endregion

		#region Static
		/// <summary>
		/// Gets new settings of a top aligned, standard strip that has no parent.
		/// </summary>
		public static NTabInfo Default
		{
			get { return new NTabInfo(TabAlign.Top, TabStyle.Standard, null); }
		}
		#endregion

		#region Fields
		/// <summary>The side at which the tabs stand.</summary>
		public TabAlign Align;
		/// <summary>The look of the tabs.</summary>
		public TabStyle Style;
		/// <summary>The palette the tabs are drawn with.</summary>
		public NPalette Palette;
		/// <summary>How the tabs fit into the strip.</summary>
		public TabFitMode FitMode;
		/// <summary>The direction of the tab text.</summary>
		public TextOrientation TextOrientation;
		/// <summary>Which tabs show their text.</summary>
		public TabTextVisibility TextVisibility;
		/// <summary>The images of the tabs.</summary>
		public ImageList ImageList;
		/// <summary>The size of a tab image.</summary>
		public Size ImageSize;
		/// <summary>Whether a hovered tab shows it.</summary>
		public bool HotTrack;
		/// <summary>How far the selected tab stands out.</summary>
		public int SelectedTabOffset;
		/// <summary>The gap before the first tab.</summary>
		public int FirstTabOffset;
		/// <summary>The space between tabs.</summary>
		public int TabSpace;
		/// <summary>The radius of the rounded tab corners.</summary>
		public int CurveWidth;
		/// <summary>The height of a tab across the strip.</summary>
		public int Height;
		/// <summary>The strip of the tabs, or null.</summary>
		public NTabStrip Parent;
		#endregion
	}
}
