/*
 * Copies the progress bar's bounds, border settings, value range, segment, orientation and text
 * options, font and enabled state into its render info object, which drawing then reads.
 */
using System;

namespace Nevron.UI.WinForm.Controls
{
	public partial class NProgressBar
	{
		/// <summary>
		/// Fills the render information from the properties, the bounds and the border before a paint.
		/// </summary>
		protected virtual void UpdateRenderInfo()
		{
			// One info object is reused, and each call overwrites the fields assigned below.
			NProgressBarRenderInfo info = m_ProgressBarRenderInfo;
			NProgressBarProperties props = m_Properties;

			info.m_Bounds = this.ClientRectangle;
			info.m_nBorderWidth = this.BorderWidth;
			// A border style of UseDefault resolves to DefaultBorderStyle; any other style is
			// copied unchanged.
			info.m_BorderStyle = m_Border.m_BorderStyle3D == BorderStyle3D.UseDefault ? this.DefaultBorderStyle : m_Border.m_BorderStyle3D;
			info.m_BorderColor = this.DefaultBaseBorderColor;
			info.m_nMinimum = props.m_Minimum;
			info.m_nMaximum = props.m_Maximum;
			info.m_nValue = props.m_Value;
			info.m_nSegmentStep = props.m_SegmentStep;
			info.m_Style = props.m_Style;
			info.m_bSegments = props.m_bSegments;
			info.m_Orientation = props.m_Orientation;
			info.m_bShowText = props.m_bShowText;
			info.m_sText = props.m_sText;
			info.m_Font = this.Font;
			info.m_bEnabled = this.Enabled;
		}
	}
}
