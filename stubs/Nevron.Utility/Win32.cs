// Stand-in for the Win32 wrappers of the outside Nevron.Utility assembly (NUser32, NGdi32, NWin32,
// NativeWindowMessage). The program runs under Mono, where user32 and gdi32 do not exist, so each
// call takes a managed path through Windows Forms: messages go to the managed window procedure of
// the control that owns the handle, regions are System.Drawing regions behind GC handles.
using System;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Nevron.Utility
{
	#region NUser32
	/// <summary>
	/// Window functions of user32, answered through Windows Forms.
	/// </summary>
	public static class NUser32
	{
		#region Constants
		/// <summary>Hit-test result: client area.</summary>
		public const int HTCLIENT = 1;
		/// <summary>Hit-test result: lower-right sizing corner.</summary>
		public const int HTBOTTOMRIGHT = 17;
		/// <summary>ShowWindow command: hide.</summary>
		public const int SW_HIDE = 0;
		/// <summary>ShowWindow command: show without activating.</summary>
		public const int SW_SHOWNOACTIVATE = 4;
		#endregion

		#region Types
		/// <summary>
		/// Window message numbers used by the MDI package.
		/// </summary>
		public enum Messages
		{
			WM_CREATE = 0x0001,
			WM_DESTROY = 0x0002,
			WM_NCCALCSIZE = 0x0083,
			WM_MDIDESTROY = 0x0221,
			WM_MDINEXT = 0x0224,
			WM_MDITILE = 0x0226,
			WM_MDICASCADE = 0x0227,
			WM_MDIICONARRANGE = 0x0228,
			WM_MDIGETACTIVE = 0x0229,
			WM_MDISETMENU = 0x0230,
			WM_MDIREFRESHMENU = 0x0234
		}
		/// <summary>
		/// Window style flags.
		/// </summary>
		[Flags]
		public enum WindowStyleFlags : uint
		{
			WS_VSCROLL = 0x00200000,
			WS_HSCROLL = 0x00100000
		}
		/// <summary>
		/// Window placement flags.
		/// </summary>
		[Flags]
		public enum WindowPlacementFlags : uint
		{
			WPF_SETMINPOSITION = 0x0001
		}
		/// <summary>
		/// Creation data of an MDI client window.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct CLIENTCREATESTRUCT
		{
			public IntPtr hWindowMenu;
			public int idFirstChild;
		}
		/// <summary>
		/// Placement of a window.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct WINDOWPLACEMENT
		{
			public int length;
			public uint flags;
			public int showCmd;
			public int ptMinPosition_x;
			public int ptMinPosition_y;
			public int ptMaxPosition_x;
			public int ptMaxPosition_y;
			public NWin32.RECT rcNormalPosition;
		}
		#endregion

		#region Messages
		/// <summary>
		/// Sends a message to the managed window procedure of the control that owns the handle and
		/// returns its result; zero when no control owns the handle.
		/// </summary>
		public static IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam)
		{
			Control control = Control.FromHandle(hWnd);
			if (control == null)
				return IntPtr.Zero;

			Message m = Message.Create(hWnd, msg, wParam, lParam);
			object[] args = new object[] { m };
			s_WndProc.Invoke(control, args);
			return ((Message)args[0]).Result;
		}
		/// <summary>
		/// Queues a message for the managed window procedure of the control that owns the handle.
		/// </summary>
		public static bool PostMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam)
		{
			Control control = Control.FromHandle(hWnd);
			if (control == null || !control.IsHandleCreated)
				return false;

			control.BeginInvoke(new MethodInvoker(delegate { SendMessage(hWnd, msg, wParam, lParam); }));
			return true;
		}
		/// <summary>
		/// Makes the frame of the window be recalculated.
		/// </summary>
		public static void SendNCCalcSize(IntPtr hWnd)
		{
			Control control = Control.FromHandle(hWnd);
			if (control == null)
				return;

			control.PerformLayout();
			control.Invalidate(true);
		}
		#endregion

		#region Focus, capture, z-order, visibility
		/// <summary>
		/// Focuses the control that owns the handle; returns the handle.
		/// </summary>
		public static IntPtr SetFocus(IntPtr hWnd)
		{
			Control control = Control.FromHandle(hWnd);
			if (control != null)
				control.Focus();
			return hWnd;
		}
		/// <summary>
		/// Returns the window that captures the mouse. The managed path knows none, so zero.
		/// </summary>
		public static IntPtr GetCapture()
		{
			return IntPtr.Zero;
		}
		/// <summary>
		/// Brings the control that owns the handle to the front of the z-order.
		/// </summary>
		public static void BringToFront(IntPtr hWnd, bool activate)
		{
			Control control = Control.FromHandle(hWnd);
			if (control == null)
				return;

			control.BringToFront();
			if (activate && control is Form)
				((Form)control).Activate();
		}
		/// <summary>
		/// Shows or hides the control that owns the handle; returns whether it was visible.
		/// </summary>
		public static bool ShowWindow(IntPtr hWnd, int cmdShow)
		{
			Control control = Control.FromHandle(hWnd);
			if (control == null)
				return false;

			bool wasVisible = control.Visible;
			control.Visible = cmdShow != SW_HIDE;
			return wasVisible;
		}
		#endregion

		#region Placement, frame, region
		/// <summary>
		/// Reads the placement of a window; the managed path has none to give.
		/// </summary>
		public static bool GetWindowPlacement(IntPtr hWnd, ref WINDOWPLACEMENT placement)
		{
			return false;
		}
		/// <summary>
		/// Sets the placement of a window; the managed path has none to set.
		/// </summary>
		public static bool SetWindowPlacement(IntPtr hWnd, ref WINDOWPLACEMENT placement)
		{
			return false;
		}
		/// <summary>
		/// Grows a client rectangle by the window frame; managed windows draw no native frame, so
		/// the rectangle stays as it is.
		/// </summary>
		public static bool AdjustWindowRectEx(ref NWin32.RECT rect, int style, bool menu, int exStyle)
		{
			return true;
		}
		/// <summary>
		/// Gives the region made by NGdi32 to the control that owns the handle.
		/// </summary>
		public static int SetWindowRgn(IntPtr hWnd, IntPtr hRgn, bool redraw)
		{
			Control control = Control.FromHandle(hWnd);
			Region region = NGdi32.FromHandle(hRgn);
			if (control == null)
				return 0;

			control.Region = region == null ? null : region.Clone();
			NGdi32.DeleteObject(hRgn);
			if (redraw)
				control.Invalidate();
			return 1;
		}
		#endregion

		#region Words
		/// <summary>
		/// Returns the signed low word of a value.
		/// </summary>
		public static int LoWord(IntPtr value)
		{
			return (short)((long)value & 0xFFFF);
		}
		/// <summary>
		/// Returns the signed high word of a value.
		/// </summary>
		public static int HiWord(IntPtr value)
		{
			return (short)(((long)value >> 16) & 0xFFFF);
		}
		#endregion

		private static readonly MethodInfo s_WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic, null, new Type[] { typeof(Message).MakeByRefType() }, null);
	}
	#endregion

	#region NGdi32
	/// <summary>
	/// Region functions of gdi32, kept as System.Drawing regions behind GC handles.
	/// </summary>
	public static class NGdi32
	{
		/// <summary>
		/// Creates a rectangular region.
		/// </summary>
		public static IntPtr CreateRectRgn(int left, int top, int right, int bottom)
		{
			Region region = new Region(Rectangle.FromLTRB(left, top, right, bottom));
			return GCHandle.ToIntPtr(GCHandle.Alloc(region));
		}
		/// <summary>
		/// Combines two regions into the destination (1 and, 2 or, 3 xor, 4 diff, 5 copy); returns
		/// 1 for an empty result, 2 otherwise and 0 on error.
		/// </summary>
		public static int CombineRgn(IntPtr hDest, IntPtr hSrc1, IntPtr hSrc2, int mode)
		{
			Region dest = FromHandle(hDest);
			Region src1 = FromHandle(hSrc1);
			Region src2 = FromHandle(hSrc2);
			if (dest == null || src1 == null || (src2 == null && mode != 5))
				return 0;

			Region result = src1.Clone();
			switch (mode)
			{
				case 1: result.Intersect(src2); break;
				case 2: result.Union(src2); break;
				case 3: result.Xor(src2); break;
				case 4: result.Exclude(src2); break;
				case 5: break;
				default: return 0;
			}
			dest.MakeEmpty();
			dest.Union(result);
			result.Dispose();

			using (Bitmap bmp = new Bitmap(1, 1))
			using (Graphics g = Graphics.FromImage(bmp))
				return dest.IsEmpty(g) ? 1 : 2;
		}
		/// <summary>
		/// Frees a region made by CreateRectRgn.
		/// </summary>
		public static bool DeleteObject(IntPtr hObject)
		{
			Region region = FromHandle(hObject);
			if (region == null)
				return false;

			GCHandle.FromIntPtr(hObject).Free();
			region.Dispose();
			return true;
		}
		/// <summary>
		/// Returns the region behind a handle made by CreateRectRgn, or null.
		/// </summary>
		internal static Region FromHandle(IntPtr hRgn)
		{
			if (hRgn == IntPtr.Zero)
				return null;
			GCHandle handle = GCHandle.FromIntPtr(hRgn);
			return handle.IsAllocated ? handle.Target as Region : null;
		}
	}
	#endregion

	#region NWin32
	/// <summary>
	/// Win32 structures.
	/// </summary>
	public static class NWin32
	{
		/// <summary>
		/// A rectangle by its edges.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct RECT
		{
			public int left;
			public int top;
			public int right;
			public int bottom;
		}
		/// <summary>
		/// Data of WM_NCCALCSIZE.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct NCCALCSIZE_PARAMS
		{
			public RECT rgc1;
			public RECT rgc2;
			public RECT rgc3;
			public IntPtr lppos;
		}
	}
	#endregion

	#region NativeWindowMessage
	/// <summary>
	/// Window message numbers.
	/// </summary>
	public static class NativeWindowMessage
	{
		/// <summary>Non-client hit test.</summary>
		public const int WM_NCHITTEST = 0x0084;
	}
	#endregion
}
