using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	#region TooltipController
	/// <summary>
	/// Shows the tooltip window of an NTooltip near the mouse after the show delay and removes
	/// it, at once or after the hide delay.
	/// </summary>
	public class TooltipController : IDisposable
	{
		#region Constructors
		/// <summary>
		/// Creates the controller of the tooltip.
		/// </summary>
		public TooltipController(NTooltip tooltip)
		{
			m_Tooltip = tooltip;
			m_Window = new TooltipWindow();
			m_Timer = new NDelayTimer();
			m_Timer.Tick += new EventHandler(OnShowTimer);
			m_RemoveTimer = new NDelayTimer();
			m_RemoveTimer.Tick += new EventHandler(OnRemoveTimer);
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Shows the text for the control once the show delay has passed.
		/// </summary>
		public void SetTooltip(Control c, string text)
		{
			m_RemoveTimer.Stop();
			if (m_bVisible && m_sText == text && m_Control == c)
				return;
			HideWindow();
			m_Control = c;
			m_sText = text;
			m_Timer.Stop();
			if (string.IsNullOrEmpty(text))
				return;
			m_Timer.Start();
		}
		/// <summary>
		/// Removes the tooltip at once.
		/// </summary>
		public void RemoveTooltip()
		{
			m_Timer.Stop();
			m_RemoveTimer.Stop();
			HideWindow();
			m_sText = null;
		}
		/// <summary>
		/// Removes the tooltip after the hide delay, or at once without a delay.
		/// </summary>
		public void RemoveTooltip(bool delay)
		{
			m_Timer.Stop();
			if (!delay || !m_bVisible)
			{
				RemoveTooltip();
				return;
			}
			m_RemoveTimer.Start();
		}
		/// <summary>
		/// Releases the timers and the window.
		/// </summary>
		public void Dispose()
		{
			RemoveTooltip();
			m_Timer.Dispose();
			m_RemoveTimer.Dispose();
			m_Window.Dispose();
		}
		#endregion

		#region Implementation
		private void OnShowTimer(object sender, EventArgs e)
		{
			m_Timer.Stop();
			ShowWindow();
		}
		private void OnRemoveTimer(object sender, EventArgs e)
		{
			RemoveTooltip();
		}
		private void ShowWindow()
		{
			if (m_Window.m_bDisposed || m_Control == null || m_Control.IsDisposed || string.IsNullOrEmpty(m_sText))
				return;
			Point pt = Control.MousePosition;
			m_Window.Text = m_sText;
			Size size = TextRenderer.MeasureText(m_sText, m_Window.Font);
			m_Window.Bounds = new Rectangle(pt.X, pt.Y + 20, size.Width + 6, size.Height + 4);
			m_Window.CreateHandle();
			m_Window.Visible = true;
			m_bVisible = true;
			s_bActivated = true;
		}
		private void HideWindow()
		{
			if (!m_bVisible)
				return;
			if (!m_Window.m_bDisposed)
				m_Window.Visible = false;
			m_bVisible = false;
			s_bActivated = false;
		}
		#endregion

		#region Fields
		internal NTooltip m_Tooltip;
		internal TooltipWindow m_Window;
		internal NDelayTimer m_Timer;
		internal NDelayTimer m_RemoveTimer;
		internal Control m_Control;
		internal string m_sText;
		internal bool m_bVisible;
		/// <summary>Whether any tooltip is shown now.</summary>
		internal static bool s_bActivated;
		#endregion
	}
	#endregion

	#region NDelayTimer
	/// <summary>
	/// A timer whose interval may be zero: then Start raises Tick at once.
	/// </summary>
	public class NDelayTimer : IDisposable
	{
		/// <summary>
		/// Creates a stopped timer.
		/// </summary>
		public NDelayTimer()
		{
			m_Timer = new Timer();
			m_Timer.Tick += new EventHandler(OnTick);
		}
		/// <summary>
		/// Raised when the interval has passed.
		/// </summary>
		public event EventHandler Tick;
		/// <summary>
		/// Gets or sets the interval in milliseconds; negative values count as zero.
		/// </summary>
		public int Interval
		{
			get { return m_iInterval; }
			set { m_iInterval = Math.Max(0, value); }
		}
		/// <summary>
		/// Starts the timer, or raises Tick at once for a zero interval.
		/// </summary>
		public void Start()
		{
			m_Timer.Stop();
			if (m_iInterval == 0)
			{
				OnTick(this, EventArgs.Empty);
				return;
			}
			m_Timer.Interval = m_iInterval;
			m_Timer.Start();
		}
		/// <summary>
		/// Stops the timer.
		/// </summary>
		public void Stop()
		{
			m_Timer.Stop();
		}
		/// <summary>
		/// Releases the timer.
		/// </summary>
		public void Dispose()
		{
			m_Timer.Dispose();
		}
		private void OnTick(object sender, EventArgs e)
		{
			if (Tick != null)
				Tick(this, EventArgs.Empty);
		}
		internal Timer m_Timer;
		internal int m_iInterval = 100;
	}
	#endregion

	#region TooltipWindow
	/// <summary>
	/// The borderless top-level window that shows a tooltip's text.
	/// </summary>
	public class TooltipWindow : Control
	{
		/// <summary>
		/// Creates the hidden tooltip window.
		/// </summary>
		public TooltipWindow()
		{
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			BackColor = SystemColors.Info;
			ForeColor = SystemColors.InfoText;
			Visible = false;
		}
		/// <summary>
		/// A popup tool window above the others.
		/// </summary>
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				cp.Style = unchecked((int)0x80000000) | 0x00800000; // WS_POPUP | WS_BORDER
				cp.ExStyle |= 0x00000080 | 0x00000008; // WS_EX_TOOLWINDOW | WS_EX_TOPMOST
				cp.Parent = IntPtr.Zero;
				return cp;
			}
		}
		/// <summary>
		/// Draws the text.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			TextRenderer.DrawText(e.Graphics, Text, Font, new Point(2, 2), ForeColor);
		}
		/// <summary>
		/// Creates the window handle.
		/// </summary>
		public new void CreateHandle()
		{
			if (!IsHandleCreated && !m_bDisposed)
				base.CreateHandle();
		}
		/// <summary>
		/// Destroys the window handle.
		/// </summary>
		public new void DestroyHandle()
		{
			if (IsHandleCreated)
				base.DestroyHandle();
		}
		/// <summary>
		/// Marks the window disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			m_bDisposed = true;
			base.Dispose(disposing);
		}
		internal bool m_bDisposed;
	}
	#endregion
}
