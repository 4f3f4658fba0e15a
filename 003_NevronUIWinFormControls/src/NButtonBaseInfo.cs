using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The interactive state of an NButton and the settings its renderer draws it by.
	/// </summary>
	public class NButtonBaseInfo
	{
		#region Constructors
		/// <summary>
		/// Creates the state of the button.
		/// </summary>
		public NButtonBaseInfo(NButton parent)
		{
			m_Parent = parent;
			m_State = InteractiveState.Default;
			m_bNeedFocus = true;
			m_bShowBorderWhenInactive = true;
			m_bFocusOnClick = true;
			m_bAllowFocusCue = true;
			m_ImageDrawSize = new Size(16, 16);
		}
		#endregion

		#region Methods
		/// <summary>
		/// Sets the interactive state and repaints the button when it changes.
		/// </summary>
		protected internal virtual void SetState(InteractiveState state)
		{
			if (m_State == state)
				return;

			m_State = state;
			m_Parent.Invalidate();
		}
		/// <summary>
		/// Measures the text of the button in its font.
		/// </summary>
		public virtual void Measure()
		{
			string text = m_Parent.Text;
			m_TextSize = string.IsNullOrEmpty(text) ? Size.Empty : TextRenderer.MeasureText(text, m_Parent.Font);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets whether the last click reached the button with the left mouse button.
		/// </summary>
		public bool Notify
		{
			get { return m_bNotify; }
			set { m_bNotify = value; }
		}
		#endregion

		#region Fields
		/// <summary>The button.</summary>
		protected internal NButton m_Parent;
		/// <summary>Hovered, pressed or neither.</summary>
		protected internal InteractiveState m_State;
		/// <summary>Whether the button's drop-down part is shown.</summary>
		protected internal bool m_bDropDownVisible;
		/// <summary>Whether the focus cue is drawn while the button is focused.</summary>
		protected internal bool m_bNeedFocus;
		/// <summary>Whether a flat border is drawn while the button is neither hovered nor pressed.</summary>
		protected internal bool m_bShowBorderWhenInactive;
		/// <summary>Size the image is drawn at.</summary>
		internal Size m_ImageDrawSize;
		/// <summary>Whether a press focuses the button.</summary>
		internal bool m_bFocusOnClick;
		/// <summary>Whether the focus cue may be drawn at all.</summary>
		internal bool m_bAllowFocusCue;
		/// <summary>Whether the button is the default button of its form.</summary>
		internal bool m_bIsDefault;
		/// <summary>Size of the text, set by Measure.</summary>
		internal Size m_TextSize;
		private bool m_bNotify;
		#endregion
	}

	/// <summary>
	/// State of a push button: it also gives the rectangle its content is drawn in.
	/// </summary>
	public class NButtonInfo : NButtonBaseInfo
	{
		#region Constructors
		/// <summary>
		/// Creates the state of the button.
		/// </summary>
		public NButtonInfo(NButton parent) : base(parent)
		{
		}
		#endregion

		#region Methods
		/// <summary>
		/// Returns the rectangle inside the border that the image and text are drawn in.
		/// </summary>
		protected internal virtual Rectangle GetPaintRect()
		{
			Rectangle rect = m_Parent.ClientRectangle;
			rect.Inflate(-3, -3);
			return rect;
		}
		#endregion
	}
}
