using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents a vertical scroll bar.
	/// </summary>
	[LicenseProvider(typeof(NLicenseProvider))]
	[ToolboxBitmap(typeof(NVScrollBar), "Resources.ToolboxBitmaps.NVScrollBar.bmp")]
	public class NVScrollBar : NScrollBar
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NVScrollBar()
		{
			// The top-pointing arrow is the "down" button and the bottom-pointing one the "up"
			// button, matching the horizontal layout where the first button decreases the value.
			this.m_DownArrowButton.m_Direction = Direction.Top;
			this.m_UpArrowButton.m_Direction = Direction.Bottom;
			this.m_ThumbButton.m_Direction = Direction.Top;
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
				// The height of 80 is only a starting size; the width follows the system scroll
				// bar width.
				return new Size(SystemInformation.VerticalScrollBarWidth, 80);
			}
		}
		/// <summary>
		/// Returns the button size
		/// </summary>
		protected internal override Size ButtonSize
		{
			get
			{
				// The arrow buttons are always as wide as the control, not the system width, so a
				// wider bar gets wider buttons of the same height.
				Size size = new Size(this.Width, 
									 SystemInformation.VerticalScrollBarArrowHeight); 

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
				int arrowHeight = SystemInformation.VerticalScrollBarArrowHeight;
				int width = SystemInformation.VerticalScrollBarWidth;

				// This leaves room for both arrow buttons plus 6 pixels of track, e.g. 17-pixel
				// arrows give 40 pixels.
				return new Size(width, arrowHeight * 2 + 6);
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
			int pos = m_ThumbCaptureOffset.Y;

			int currentPos;

			// When moving up, -(pos - pt.Y) equals pt.Y - pos, so both branches give the same
			// result.
			if(pt.Y >= m_PrevThumbMovePosition.Y)
				currentPos = pt.Y - pos ;
			else
				currentPos = -(pos - pt.Y);

			// the height of the whole control
			int width = this.Height;

			// restrict the max and min positions
			currentPos = Math.Max(size.Height, currentPos);
			// The variable holds the height; if the thumb's top edge is within one full thumb
			// length of the bottom button, the value is pinned to the last page so rounding cannot
			// leave it short.
			bool should_snap_to_end = currentPos > width - size.Height - m_DefaultThumbPixelSize;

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
					// The track runs from the bottom of the top button to the thumb's top edge.
					return new Rectangle(0, size.Height, this.Width, rect.Top - size.Height);
				case HitButton.AfterThumbPressed :
					// The track runs from the thumb's bottom edge to the top of the bottom button.
					return new Rectangle(0, rect.Bottom, this.Width, this.Height -  rect.Bottom - size.Height);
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

			// get the size us used by the buttons
			Size btnSize = this.ButtonSize;

			// calculate how much pixel we have for the thumb
			float totalPixel = clientRect.Height - 2 * btnSize.Height;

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
			int maxThumbSize = (int)Math.Round(totalPixel / (double)valueToPixelRatio);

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

			// calculate the rect height
			float totalPixel = this.ClientRectangle.Height -  btnSize.Height * 2;

			// get the max value, the min value and the visual capture start
			float max = m_Maximum;
			float min = m_Minimum;
			// Example: Minimum 0, Maximum 100, start 50, 200-pixel track and 17-pixel buttons
			// place the thumb at 50 * 200 / 100 + 17 = 117.
			float start = m_VisualCaptureStart;

			// calculate the value / pixel ratio
			float valueToPixelRatio = (max - min);

			// calcualte and return the position
			return (int)Math.Round((start - min) * totalPixel / valueToPixelRatio + btnSize.Height);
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

			//calculate the rect height
			float totalPixel = this.ClientRectangle.Height - size.Height * 2;

			// get the max value and the min value
			float max				 = m_Maximum;
			float min				 = m_Minimum;
			// Despite its name this is the value range, not a ratio.
			float valueToPixelRatio	 = max - min ;

			// calcualte and return the value
			return valueToPixelRatio * (pixelPos - size.Height) / totalPixel;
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

			// The top button is tested first, so a point inside it never counts as track.
			if (rect.Contains(pt))
				return m_IsPressed ? HitButton.DownArrowPressed : HitButton.DownArrow;

			// test for the thumb
			rect = m_ThumbButton.m_Bounds;

			// The thumb is tested before the track so a point on it is never treated as a page
			// click.
			if (rect.Contains(pt))
				return m_IsPressed ? HitButton.ThumbPressed : HitButton.Thumb;

			// test for the space before the thumb
			if (rect.Top > pt.Y)
				return m_IsPressed ? HitButton.BeforeThumbPressed : HitButton.BeforeThumb;

			// test for the up button
			rect = m_UpArrowButton.m_Bounds;

			// The bottom button is tested before the space below the thumb, because that button
			// also lies below the thumb.
			if (rect.Contains(pt))
				return m_IsPressed ? HitButton.UpArrowPressed : HitButton.UpArrow;

			// test for the space after the thumb
			int thumbEnd = m_ThumbButton.m_Bounds.Bottom;

			if (pt.Y > thumbEnd)
				return m_IsPressed ? HitButton.AfterThumbPressed : HitButton.AfterThumb;
		

			// This is reached only for points between the thumb's bottom edge and the bottom
			// button that are not beyond it, or outside every region.
			return HitButton.None;
		}
		#endregion
	}
}
