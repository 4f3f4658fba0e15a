using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents an arrow button or the thumb of a scroll bar.
	/// </summary>
	public class NScrollBarButton
	{
		#region Internal Methods

		/// <summary>
		/// Constructor
		/// </summary>
		internal NScrollBarButton(NScrollBar parent)
		{
			// The parent is used for invalidation and for converting the mouse position to client
			// coordinates.
			m_Parent = parent;
			m_Bounds = Rectangle.Empty;
			m_State = InteractiveState.Default;
			m_IsThumb = false;
			m_IsPressed = false;
			this.m_Direction = Direction.None;
		}
		/// <summary>
		/// Internal state property
		/// </summary>
		internal InteractiveState State
		{
			get
			{
				return m_State;
			}
			set
			{
				// if the same state is set - return
				if (m_State == value)
					return;

				// set the new state
				m_State = value;

				// invalidate the buttons's rect
				m_Parent.Invalidate(m_Bounds);
				// Update repaints the invalidated area at once instead of waiting for the next
				// paint message.
				m_Parent.Update();
			}
		}
		/// <summary>
		/// Updates the state of the button based on the mouse position
		/// </summary>
		internal void UpdateState()
		{
			// get the current mouse position
			Point pt = m_Parent.PointToClient(Control.MousePosition);

			// get a value indicating whether this is the currently hovered button
			bool isCurrent = m_Bounds.Contains(pt);

			// if this is the button being pressed
			if (m_IsPressed)
			{
				// if the mouse is inside paint the button as pressed
				if (m_IsThumb)
					this.State = InteractiveState.Pressed;
				else
					this.State = isCurrent ? InteractiveState.Pressed : InteractiveState.Default;
			}
			else if (m_Parent.m_IsMouseOver)
			{
				// this is not the button being pressed check if the mouse is over it
				this.State = isCurrent ? InteractiveState.Hovered : InteractiveState.Default;
			}
			else
			{
				// With the mouse outside the bar and nothing pressed, every button returns to the
				// default look.
				this.State = InteractiveState.Default;
			}
		}
		/// <summary>
		/// Returns the button to its hover or default look, or keeps it pressed while captured
		/// </summary>
		internal void ResetState()
		{
			UpdateState();
		}
		#endregion

		#region Public Properties

		/// <summary>
		/// Returns the button rect
		/// </summary>
		public Rectangle				Bounds
		{
			get
			{
				return m_Bounds;
			}
		}
		/// <summary>
		/// Returns the rect of the button arrow
		/// </summary>
		public Rectangle				ArrowRect
		{
			get
			{
				return m_ArrowRect;
			}
		}
		/// <summary>
		/// Gets a value indicating whether the button is the thumb
		/// </summary>
		public bool						IsThumb
		{
			get
			{
				return m_IsThumb;
			}
		}
		/// <summary>
		/// Gets a value indicating whether the cursor is currently capturing this button
		/// </summary>
		public bool						Capture
		{
			get
			{
				return m_IsPressed;
			}
		}
		/// <summary>
		/// Gets the direction of this button
		/// </summary>
		public Direction				Direction
		{
			get
			{
				return m_Direction;
			}
		}
		/// <summary>
		/// Provides access to the parent of the button
		/// </summary>
		public NScrollBar				Parent
		{
			get
			{
				return m_Parent;
			}
		}
		/// <summary>
		/// Provides read only access to the current state of the button
		/// </summary>
		public InteractiveState			InteractiveState
		{
			get
			{
				return m_State;
			}
		}
		#endregion

		#region Private Fields

		internal Rectangle				m_Bounds;
		internal Rectangle				m_ArrowRect;
		internal InteractiveState		m_State;
		internal bool					m_IsThumb;
		internal bool					m_IsPressed;
		internal NScrollBar				m_Parent;
		// The names NScrollBar uses for m_IsThumb and m_IsPressed.
		internal bool m_bIsThumb { get { return m_IsThumb; } set { m_IsThumb = value; } }
		internal bool m_bCaptured { get { return m_IsPressed; } set { m_IsPressed = value; } }
		internal Direction				m_Direction;
		#endregion

	}
}
