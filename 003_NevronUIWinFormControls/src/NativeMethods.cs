/*
 * Holds the state numbers of the scroll bar theme class's parts, as plain integer constants for
 * the theme drawing calls.
 */
using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Part and state numbers of the scroll bar theme class.
	/// </summary>
	public static class NativeMethods
	{
		public const int SCRBS_NORMAL = 1;
		public const int SCRBS_HOT = 2;
		public const int SCRBS_PRESSED = 3;
		public const int SCRBS_DISABLED = 4;

		/// <summary>
		/// States come in groups of four per direction (up, down, left, right), each ordered like
		/// SCRBS: normal, hot, pressed, disabled. For example, left pressed = 4 × 2 + SCRBS_PRESSED
		/// = 11.
		/// </summary>
		public const int ARROWBTNS_UPNORMAL = 1;
		public const int ARROWBTNS_UPHOT = 2;
		public const int ARROWBTNS_UPPRESSED = 3;
		public const int ARROWBTNS_UPDISABLED = 4;
		public const int ARROWBTNS_DOWNNORMAL = 5;
		public const int ARROWBTNS_DOWNHOT = 6;
		public const int ARROWBTNS_DOWNPRESSED = 7;
		public const int ARROWBTNS_DOWNDISABLED = 8;
		public const int ARROWBTNS_LEFTNORMAL = 9;
		public const int ARROWBTNS_LEFTHOT = 10;
		public const int ARROWBTNS_LEFTPRESSED = 11;
		public const int ARROWBTNS_LEFTDISABLED = 12;
		public const int ARROWBTNS_RIGHTNORMAL = 13;
		public const int ARROWBTNS_RIGHTHOT = 14;
		public const int ARROWBTNS_RIGHTPRESSED = 15;
		public const int ARROWBTNS_RIGHTDISABLED = 16;
	}
}
