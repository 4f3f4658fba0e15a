/*
 * Close button of a tab strip that paints through the owning strip's NTabStripRenderer and, for
 * any style other than Close, repeats its click while held down. Mouse down starts a 20 ms timer
 * and mouse up stops it; each tick raises OnClick again while the button is enabled and in the
 * Pressed state. The renderer is found two parents up: either an NTabStrip's own renderer or,
 * under an NTabBar, the renderer of the NTabControl above it. m_sTooltip is shown on mouse enter
 * and the tooltip is removed on press.
 */
using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	// ------------------------------------------------------------------
	/// <summary>
	/// Specialized close button that is used in the tab strip
	/// </summary>
	internal class NTabCloseButton : NButton
	{
		// ------------------------------------------------------------------
		#region Members
		internal NCloseButtonStyle m_Style;
		internal Timer m_Timer;
		internal string m_sTooltip = null;
		#endregion

		// ------------------------------------------------------------------
		#region Construction
		internal NTabCloseButton(NCloseButtonStyle style) 
		{
			Selectable	= false;
			m_Timer		= new Timer();
			m_Timer.Interval = 20;
			m_Timer.Tick += new EventHandler(OnTimer);
			m_Style = style;
		}
		#endregion

		// ------------------------------------------------------------------
		#region Overrides
		protected override void OnMouseEnter(EventArgs e)
		{
			base.OnMouseEnter (e);
			
			if (!Enabled) return;

			NTooltip.Default.SetTooltip(this, m_sTooltip);
		}
		public override void ApplyPalette(NPalette Palette)
		{
		}
		protected override void Dispose(bool disposing)
		{
			if (disposing)
				m_Timer.Dispose();
			base.Dispose (disposing);
		}
		protected override void OnTextChanged(EventArgs e)
		{
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			// The clear comes before the renderer lookup, so without a renderer the button is left
			// blank.
			e.Graphics.Clear(BackColor);
			NTabStripRenderer rend = Renderer as NTabStripRenderer;
			if (rend == null)
				return;

			rend.DrawTabCross(this, e.Graphics);
			rend.DrawCloseButtonBorder(this, e.Graphics);
			rend.DrawCloseButtonFocus(this, e.Graphics);
		}
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			NTooltip.Default.RemoveTooltip(false);

			if (m_Style != NCloseButtonStyle.Close)
				m_Timer.Start();
		}
		protected override void OnClick(EventArgs e)
		{
			base.OnClick (e);
			// Notify is true only while the left mouse button is down at click time, so
			// timer-repeated clicks during a left-button hold also notify.
			m_Info.Notify = MouseButtons == MouseButtons.Left;
		}
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp (e);
			if (m_Style != NCloseButtonStyle.Close)
				m_Timer.Stop();
		}
		#endregion

		// ------------------------------------------------------------------
		#region Properties
		protected override NButtonRenderer CreateRendererCore()
		{
			// The button has no renderer of its own; painting goes through the Renderer property
			// below.
			return null;
		}
		public override NUIRenderer Renderer 
		{
			get 
			{
				if (Parent == null) return null;
				Control parent = Parent.Parent;
				if (parent is NTabStrip)
					return (parent as NTabStrip).Renderer;
				if (parent is NTabBar)
					return (parent.Parent as NTabControl).m_Renderer;

				return null;
			}
			set {}
		}
		#endregion

		// ------------------------------------------------------------------
		#region Implementation
		private void OnTimer(object sender, EventArgs e)
		{
			// A disabled button stops the timer outright, while a tick outside the Pressed state,
			// such as with the mouse moved off the button, is only skipped.
			if (!Enabled) 
			{
				m_Timer.Stop();
				return;
			}
			if (m_Info.m_State != InteractiveState.Pressed) return;

			OnClick(EventArgs.Empty);
		}
		#endregion
	}
}
