using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Everything an NProgressBarRenderer needs for one paint of an NProgressBar; the bar
	/// refreshes it before each paint.
	/// </summary>
	public class NProgressBarRenderInfo
	{
		#region Constructors
		/// <summary>
		/// Creates empty render information.
		/// </summary>
		public NProgressBarRenderInfo()
		{
			m_nMaximum = 100;
			m_nSegmentStep = 20;
			m_bEnabled = true;
		}
		#endregion

		#region Fields
		/// <summary>The client rectangle of the bar.</summary>
		public Rectangle m_Bounds;
		/// <summary>The width of the border inside the bounds.</summary>
		public int m_nBorderWidth;
		/// <summary>The border style drawn, UseDefault resolved.</summary>
		public BorderStyle3D m_BorderStyle;
		/// <summary>The base colour of the border.</summary>
		public Color m_BorderColor;
		/// <summary>The start of the range.</summary>
		public int m_nMinimum;
		/// <summary>The end of the range.</summary>
		public int m_nMaximum;
		/// <summary>The current position.</summary>
		public int m_nValue;
		/// <summary>The width of a segment.</summary>
		public int m_nSegmentStep;
		/// <summary>Solid or segmented.</summary>
		public ProgressBarStyle m_Style;
		/// <summary>Whether a solid bar is drawn in segments.</summary>
		public bool m_bSegments;
		/// <summary>The direction the bar grows in.</summary>
		public Orientation m_Orientation;
		/// <summary>Whether text is shown.</summary>
		public bool m_bShowText;
		/// <summary>The text; null or empty shows the percentage.</summary>
		public string m_sText;
		/// <summary>The font of the text.</summary>
		public Font m_Font;
		/// <summary>Whether the bar is enabled.</summary>
		public bool m_bEnabled;
		#endregion
	}
}
