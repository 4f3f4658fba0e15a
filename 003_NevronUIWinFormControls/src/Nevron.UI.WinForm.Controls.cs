using System;
using System.ComponentModel;
using System.Windows.Forms;


namespace Nevron.UI.WinForm.Controls
{
	#region NTooltip

	/// <summary>
	/// Represents the Nevron tooltip.
	/// </summary>
	public class NTooltip : IDisposable
	{
		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public NTooltip()
		{
			showDelayMs = 700;
			hideDelayMs	= 100;

			controller = new TooltipController(this);
		}

		/// <summary>
		/// Destructor.
		/// </summary>
		~NTooltip()
		{
			Dispose(false);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Releases the unmanaged resources used by the NTooltip and optionally 
		/// releases the managed resources..
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			// Suppressing finalization keeps the finalizer from running Dispose(false) again after
			// an explicit Dispose.
			GC.SuppressFinalize(this);	
		}
		
		/// <summary>
		/// Assigns a specified text to a given control.
		/// </summary>
		/// <param name="c">A Control to which to assign tooltip.</param>
		/// <param name="text">A String to be assigned as a tooltip for the control.</param>
		public void SetTooltip(Control c, string text)
		{
			// The show delay is copied into the timer on every call, so a change to ShowDelay
			// takes effect the next time a tooltip is set rather than at once.
			controller.m_Timer.Interval = showDelayMs;
			controller.SetTooltip(c, text);
		}

		/// <summary>
		/// Removes a tooltip from display, if any is currently displayed.
		/// </summary>
		public void RemoveTooltip()
		{
			controller.RemoveTooltip();
		}

		/// <summary>
		/// Removes a tooltip from display with Delay, if any is currently displayed.
		/// </summary>
		public void RemoveTooltip(bool delay)
		{
			// HideDelay is copied into the remove timer just before each delayed removal, so a new
			// value applies from the next call.
			controller.m_RemoveTimer.Interval = hideDelayMs;
			controller.RemoveTooltip(true);
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Releases the unmanaged resources used by the NTooltip and optionally 
		/// releases the managed resources.
		/// </summary>
		/// <param name="disposing">true to release both 
		/// managed and unmanaged resources; false to release only 
		/// unmanaged resources.</param>
		protected virtual void Dispose(bool disposing)
		{
			// The controller is disposed only on an explicit Dispose, because a finalizer must not
			// touch other managed objects that may already be finalized.
			m_bDisposed = true;
			if (disposing)
			{
				// Releases the managed resources
				if (controller != null)
				{
					controller.Dispose();
				}
			}
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets a value indicating the delay before the tooltip is shown.
		/// </summary>
		[
		Category("Nevron.Tooltip"),
		Description("Gets or sets a value indicating the delay before the tooltip is shown."),
		DefaultValue(700)
		]
		public int ShowDelay
		{
			get
			{
				return showDelayMs;
			}
			set
			{
				// Negative values clamp to zero, so -50 becomes 0.
				showDelayMs = Math.Max(0,value);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating the delay before the tooltip is closed.
		/// </summary>
		[
		Category("Nevron.Tooltip"),
		Description("Gets or sets a value indicating the delay before the tooltip is closed."),
		DefaultValue(100)
		]
		public int HideDelay
		{
			get
			{
				return hideDelayMs;
			}
			set
			{
				hideDelayMs = Math.Max(0,value);
			}
		}
		
		
		/// <summary>
		/// Determines whether the tooltip is visible or not
		/// </summary>
		[Browsable(false)]
		public bool Visible
		{
			get
			{
				return controller.m_bVisible;
			}
		}
		
		
		/// <summary>
		/// Determines whether the currently displaying tooltip is active or not.
		/// </summary>
		[Browsable(false)]
		public static bool Displaying
		{
			get
			{
				// This flag is static on the controller, so it is shared by every NTooltip,
				// including Default, not just this instance.
				return TooltipController.s_bActivated;
			}
		}
		
		/// <summary>
		/// Gets the text of the currently displaying tooltip.
		/// </summary>
		[Browsable(false)]
		public string Text
		{
			get
			{
				return controller.m_sText;
			}
		}


		/// <summary>
		/// Static NTooltip object, just for easier access NTooltip funktionalities.
		/// </summary>
		internal static NTooltip Default = new NTooltip();

		#endregion

		#region Internal Fields

		/// <summary>
		/// Specifies the delay in milliseconds before the tooltip will appear
		/// </summary>
		internal int showDelayMs;

		/// <summary>
		/// Specifies the delay in milliseconds before the tooltip will be closed
		/// </summary>
		internal int hideDelayMs;

		/// <summary>
		/// Internal TooltipController object
		/// </summary>
		internal TooltipController controller;

		/// <summary>
		/// Specifies whether the object is disposed or not
		/// </summary>
		internal bool m_bDisposed = false;

		internal TooltipWindow m_Window { get { return controller.m_Window; } }
		#endregion
	}

	#endregion
}
