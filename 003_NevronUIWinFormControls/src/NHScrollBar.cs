using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a horizontal scroll bar.
	/// </summary>
	[LicenseProvider(typeof(NLicenseProvider))]
	[ToolboxBitmap(typeof(NHScrollBar), "Resources.ToolboxBitmaps.NHScrollBar.bmp")]
	public class NHScrollBar : NScrollBar
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NHScrollBar()
		{
			// The left-pointing arrow is the "down" button and the right-pointing one the "up"
			// button, so the renderer's Direction.Left check identifies a horizontal bar.
			this.m_DownArrowButton.m_Direction = Direction.Left;
			this.m_UpArrowButton.m_Direction = Direction.Right;
			this.m_ThumbButton.m_Direction = Direction.Left;
			// The buttons are laid out once their directions are known.
			this.RefreshControl();
		}

		#endregion

		#region Protected Properties

		/// <summary>
		/// For grid scroll bar initializes it with the default values
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				// The width of 80 is only a starting size; the height follows the system scroll
				// bar height.
				return new Size(80, SystemInformation.HorizontalScrollBarHeight);
			}
		}
		/// <summary>
		/// Returns the button size
		/// </summary>
		protected internal override Size ButtonSize
		{
			get
			{
				// The arrow buttons are always square to the control height, not to the system
				// arrow height, so a taller bar gets taller buttons of the same width.
				Size size = new Size(SystemInformation.HorizontalScrollBarArrowWidth, 
									 this.Height);

				return size;
			}
		}
		/// <summary>
		/// Overridden in order to prevent minimum size from being set.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override Size MinimumSize
		{
			get
			{
				int arrowWidth = SystemInformation.HorizontalScrollBarArrowWidth;
				int height = SystemInformation.HorizontalScrollBarHeight;

				// This leaves room for both arrow buttons plus 6 pixels of track, e.g. 17-pixel
				// arrows give 40 pixels.
				return new Size(arrowWidth * 2 + 6, height);
			}
			// Assignments are ignored so the designer and callers cannot shrink the bar below room
			// for both arrows.
			set
			{}
		}
		#endregion

		#region Protected Internal Methods

		/// <summary>
		/// Override OnThumbMove in order to calculate the new value of the scroll bar
		/// </summary>
		protected internal override void OnThumbMove(Point pt)
		{
			Size size = this.ButtonSize;

			// the thumb capture offset
			int pos = m_ThumbCaptureOffset.X;

			int currentPos;

			// When moving left, -(pos - pt.X) equals pt.X - pos, so both branches give the same
			// result.
			if(pt.X >= m_PrevThumbMovePosition.X)
					currentPos = pt.X - pos ;
			else
					currentPos = -(pos - pt.X);

			// the width of the whole control
			int width = this.Width;

			// restrict the max and min positions
			currentPos = Math.Max(size.Width, currentPos);
			// If the thumb's leading edge is within one full thumb length of the right button, the
			// value is pinned to the last page rather than computed, so rounding cannot leave the
			// thumb short of the end.
			bool should_snap_to_end = currentPos > width - size.Width - m_DefaultThumbPixelSize;

			if (should_snap_to_end)
			{
				//In this case the the thumb should be at the end
				this.Value = m_Maximum - m_VisualCaptureSize;
			}
			else
			{
				// calculate the new value and update the bar
				int newValue = (int)Math.Round(this.GetThumbLogicalPosition(currentPos));
				// GetThumbLogicalPosition returns an offset from Minimum, so Minimum is added back
				// here.
				this.Value = newValue + m_Minimum;
			}

			// The previous point is stored after the value is set, for the direction test on the
			// next move.
			m_PrevThumbMovePosition = pt;
		}
		/// <summary>
		/// Returns a rectangle below or above the thumb
		/// </summary>
		/// <returns></returns>
		protected internal override Rectangle GetThumbTrackRect()
		{
			// get the size of the buttons
			Size size = this.ButtonSize;

			// get the thumb rectangle
			Rectangle rect = m_ThumbButton.m_Bounds;

			// calculate the track based on the current mouse position
			switch (m_HitButton)
			{
				case HitButton.BeforeThumbPressed :
					// The track runs from the end of the left button to the thumb's left edge.
					return new Rectangle(size.Width, 0, rect.Left - size.Width, this.Height);
				case HitButton.AfterThumbPressed :
					// The track runs from the thumb's right edge to the start of the right button.
					return new Rectangle(rect.Right, 0, this.Width - size.Width - rect.Right, this.Height);
				default :
					return Rectangle.Empty;
			}
		}
		/// <summary>
		/// This method calculates the current thumb pixel size based on the current value of Minimum, Maximum and VisibleRange
		/// </summary>
		/// <returns></returns>
		protected internal override int GetThumbPixelSize()
		{
			// get the client rect
			Rectangle clientRect = this.ClientRectangle;

			// get the sizeus used by the buttons
			Size btnSize = this.ButtonSize;

			// calculate how much pixel we have for the thumb
			double totalPixel = clientRect.Width - 2 * (double)btnSize.Width;

			// get the max value, the min value and the vsible range
			float max = m_Maximum;
			// Floats are used so the ratio below is not truncated by integer division.
			float min = m_Minimum;
			// Example: Minimum 0, Maximum 100, capture size 25 and a 200-pixel track give a ratio
			// of 4 and a 50-pixel thumb.
			float range = m_VisualCaptureSize;

			// calculate the value / pixel ratio
			float valueToPixelRatio = (max - min) / range;

			// calculate the max thumb length
			int maxThumbSize = (int)Math.Round(totalPixel / valueToPixelRatio);

			// store the max thumb length as the default length
			m_DefaultThumbPixelSize = maxThumbSize;

			// calculate the actual size
			maxThumbSize = Math.Min((int)Math.Round(totalPixel), maxThumbSize);

			// calculate the actual size
			// return the thumb length
			maxThumbSize = Math.Max(4, maxThumbSize);

			// The result never exceeds the track length and is never less than 4 pixels; the
			// unclamped length stays in m_DefaultThumbPixelSize for the snap test in OnThumbMove.
			return maxThumbSize;
		}
		/// <summary>
		/// This method calculates the current thumb pixel position based on the current value of Minimum, Maximum and VisibleRange
		/// </summary>
		/// <returns></returns>
		protected internal override int GetThumbPixelPosition()
		{
			// get the button size
			SizeF btnSize = this.ButtonSize;

			// calculate the rect width
			float totalPixel = this.ClientRectangle.Width - btnSize.Width * 2;

			// get the max value, the min value and the visual capture start
			float max = m_Maximum;
			float min = m_Minimum;
			// Example: Minimum 0, Maximum 100, start 50, 200-pixel track and 17-pixel buttons
			// place the thumb at 50 * 200 / 100 + 17 = 117.
			float start = m_VisualCaptureStart;

			// calculate the value / pixel ratio
			float valueToPixelRatio = (max - min);

			// calcualte and return the position
			return (int)Math.Round((start - min) * totalPixel / valueToPixelRatio + btnSize.Width);
		}
		/// <summary>
		/// Returns the logical position corresponding to the specified pixel position on the scroll bar.
		/// </summary>
		/// <param name="pixelPos"></param>
		/// <returns></returns>
		protected internal override float GetThumbLogicalPosition(float pixelPos)
		{
			// get the button size
			Size size = this.ButtonSize;

			//calculate the rect width
			float totalPixel = this.ClientRectangle.Width - size.Width * 2;

			// get the max value and the min value
			float max				 = m_Maximum;
			float min				 = m_Minimum;
			// Despite its name this is the value range, not a ratio.
			float valueToPixelRatio	 = max - min ;

			// calcualte and return the value
			return valueToPixelRatio * (pixelPos - size.Width) / totalPixel;
		}
		/// <summary>
		/// Constains the buttons  and the thumb hit test code
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		protected internal override HitButton HitTest(Point pt)
		{
			// test for the down button
			Rectangle rect = m_DownArrowButton.m_Bounds;

			// The left button is tested first, so a point inside it never counts as track.
			if (rect.Contains(pt))
				return m_IsPressed ? HitButton.DownArrowPressed : HitButton.DownArrow;

			// test for the thumb
			rect = m_ThumbButton.m_Bounds;

			// The thumb is tested before the track so a point on it is never treated as a page
			// click.
			if (rect.Contains(pt))
				return m_IsPressed ? HitButton.ThumbPressed : HitButton.Thumb;

			// test for the space before the thumb
			if (rect.Left > pt.X)
				return m_IsPressed ? HitButton.BeforeThumbPressed : HitButton.BeforeThumb;

			// test for the up button
			rect = m_UpArrowButton.m_Bounds;

			// The right button is tested before the space after the thumb, because that button
			// also lies to the right of the thumb.
			if (rect.Contains(pt))
				return m_IsPressed ? HitButton.UpArrowPressed : HitButton.UpArrow;

			// test for the space after the thumb
			int thumbEnd = m_ThumbButton.m_Bounds.Right;

			if (pt.X > thumbEnd)
				return m_IsPressed ? HitButton.AfterThumbPressed : HitButton.AfterThumb;
		

			// This is reached only for points between the thumb's right edge and the right button
			// that are not beyond it, or outside every region.
			return HitButton.None;
		}

		#endregion
	}
}
