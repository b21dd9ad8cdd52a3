/*
 * Declares the window, message, cursor and scrolling calls of coredll.dll, with the constants
 * passed to them and a few helpers. The SendMessageW overloads differ only in how wParam and
 * lParam are marshaled, so the argument types pick the overload. The WS_HSCROLL and WS_VSCROLL
 * bits live in the GWL_STYLE value read and written by GetWindowLong and SetWindowLong. WM_HSCROLL
 * and WM_VSCROLL take SB_PAGEUP or SB_PAGEDOWN as wParam. Memory from AllocHGlobal goes back
 * through FreeHGlobal.
 */
using System;
using System.Runtime.InteropServices;
using IntPtr=System.IntPtr;

namespace Win32
{
	#pragma warning disable 1591

	internal class User32
	{
		#region Constants

		/// <summary>
		/// Indexes for GetSystemMetrics that return the screen width and height in pixels.
		/// </summary>
		internal const int SM_CXSCREEN = 0;
		internal const int SM_CYSCREEN = 1;

		/// <summary>
		/// Passed as lpCursorName to LoadCursor, whose int parameter takes this resource id
		/// directly; a zero hInstance selects the system cursors.
		/// </summary>
		internal const Int32 IDC_ARROW = 32512;

		internal const uint WM_HSCROLL = 0x0114;
		internal const uint WM_VSCROLL = 0x0115;

		internal const Int32 SB_PAGEDOWN = 3;
		internal const Int32 SB_PAGEUP = 2;

		/// <summary>
		/// A negative index passed to GetWindowLong or SetWindowLong; e.g. style | WS_VSCROLL sets
		/// bit 0x00200000 and style &amp; ~WS_VSCROLL clears it.
		/// </summary>
		internal const Int32 GWL_STYLE = (-16);

		internal const Int32 WS_HSCROLL = 0x00100000;
		internal const Int32 WS_VSCROLL = 0x00200000;

		#endregion  // Constants


		#region Native Windows API

		[DllImport("coredll.dll",  EntryPoint="LocalAlloc")]
		internal static extern IntPtr LocalAlloc(uint uFlags, uint uBytes);

		[DllImport("coredll.dll",  EntryPoint="LocalFree")]
		internal static extern IntPtr LocalFree(IntPtr hMem);


		[DllImport("coredll.dll",  EntryPoint="SetParent")]
		internal static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

		[DllImport("coredll.dll",  EntryPoint="FindWindowW")]
		internal static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

		[DllImport("coredll.dll",  EntryPoint="GetWindow")]
		internal static extern IntPtr GetWindow(IntPtr hWnd, int uCmd);

		[DllImport("coredll.dll",  EntryPoint="GetLastError")]
		internal static extern int GetLastError();

		[DllImport("coredll.dll",  EntryPoint="GetFocus")]
		internal static extern IntPtr GetFocus();

		/// <summary>
		/// Both overloads bind the same export: the IntPtr one replaces a window procedure and
		/// returns the previous one for CallWindowProc, and the int one writes a style value.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="SetWindowLong")]
		internal static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, IntPtr lpfnWndProc);

		[DllImport("coredll.dll",  EntryPoint="SetWindowLong")]
		internal static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, int Style);

		[DllImport("coredll.dll",  EntryPoint="GetWindowLong")]
		internal static extern IntPtr GetWindowLong(IntPtr hWnd, int nIndex);


		[DllImport("coredll.dll",  EntryPoint="SetWindowPos")]
		internal static extern int SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, int uFlags);

		[DllImport("coredll.dll",  EntryPoint="RegisterClassW")]
		internal static extern IntPtr RegisterClassW([In] ref WndClassEx rWndClassEx);

		[DllImport("coredll.dll",  EntryPoint="CreateWindowEx")]
		internal static extern IntPtr CreateWindowEx(uint dwExStyle, string lpClassName, string lpWindowName, uint dwStyle, int x, int y, int nWidth, int nHeight, IntPtr hWndParent, IntPtr hMenu, IntPtr hInstance, IntPtr lpParam);

		[DllImport("coredll.dll",  EntryPoint="ShowWindow")]
		internal static extern bool ShowWindow(IntPtr hWnd, WindowState nCmdShow);

		[DllImport("coredll.dll",  EntryPoint="SetFocus")]
		internal static extern bool SetFocus(IntPtr hWnd);

		[DllImport("coredll.dll",  EntryPoint="UpdateWindow")]
		internal static extern bool UpdateWindow(IntPtr hWnd);

		[DllImport("coredll.dll",  EntryPoint="GetWindowText")]
		internal static extern int GetWindowText(IntPtr hWnd, [Out] System.Text.StringBuilder text, int count);

		[DllImport("coredll.dll",  EntryPoint="DestroyWindow")]
		internal static extern bool DestroyWindow(IntPtr hWnd);


		/// <summary>
		/// Returns false at once when no message is queued; the PeekMessages value decides whether
		/// a found message is removed.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="PeekMessage")]
		internal static extern bool PeekMessage(out Msg lpMsg, IntPtr hWnd, int wMsgFilterMin, int wMsgFilterMax, PeekMessages wRemoveMsg);

		[DllImport("coredll.dll",  EntryPoint="PostMessageW")]
		internal static extern IntPtr PostMessage(IntPtr hWnd, int msg, int wParam, IntPtr lParam);

		[DllImport("coredll.dll",  EntryPoint="MoveWindow")]
		internal static extern bool MoveWindow(IntPtr hWnd, int X, int Y, int nWidth, int nHeight, bool bRepaint);

		/// <summary>
		/// Returns 0 once WM_QUIT is read and -1 on error, so a loop should stop on any value that
		/// is not positive rather than only on 0.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="GetMessage")]
		internal static extern int GetMessage(out Msg lpMsg, IntPtr hWnd, int wMsgFilterMin, int wMsgFilterMax);

		[DllImport("coredll.dll",  EntryPoint="TranslateMessage")]
		internal static extern bool TranslateMessage(ref Msg lpMsg);

		[DllImport("coredll.dll",  EntryPoint="DispatchMessage")]
		internal static extern int DispatchMessage(ref Msg lpMsg);

		[DllImport("coredll.dll",  EntryPoint="PostQuitMessage")]
		internal static extern void PostQuitMessage(int nExitCode);
		

		[DllImport("coredll.dll",  EntryPoint="LoadCursor")]
		internal static extern IntPtr LoadCursor(IntPtr hInstance, int lpCursorName);

		[DllImport("coredll.dll",  EntryPoint="ShowCursor")]
		internal static extern int ShowCursor(bool bShow);

		[DllImport("coredll.dll",  EntryPoint="GetSystemMetrics")]
		internal static extern int GetSystemMetrics(int nIndex);
		
		[DllImport("coredll.dll",  EntryPoint="DefWindowProc")]
		internal static extern int DefWindowProc(IntPtr hWnd, Messages msg, int wParam, int lParam);

		/// <summary>
		/// Forwards a message to the procedure that SetWindowLong returned, so a replacement
		/// procedure can pass on what it does not handle.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="CallWindowProc")]
		internal static extern int CallWindowProc(IntPtr lpfn, IntPtr hWnd, uint msg, int wParam, int lParam);

		/// <summary>
		/// Every overload calls SendMessageW and differs only in lParam marshaling: a class passes
		/// a pointer to its fields, a string or StringBuilder passes a text buffer the window reads
		/// or fills, and bool goes as a 4-byte BOOL.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, HTMLView.INLINEIMAGEINFO lParam);
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, string lParam);
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, IntPtr lParam);
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, int lParam);
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, bool lParam);
		[DllImport("coredll.dll",  EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, System.Text.StringBuilder lParam);

		#endregion Native Windows API

		#region Methods
	
		/// <summary>
		/// Maps true to -1, all bits set, and false to 0; Win32 treats any non-zero value as true.
		/// </summary>
		internal static int BOOL( bool bvalue){
			return bvalue ? -1 : 0;
		}

		/// <summary>
		/// Splits a packed 32-bit value: for 0x00050003, LOWORD gives 3 and HIWORD gives 5; HIWORD
		/// masks after the shift, so the result stays within 0 to 65535.
		/// </summary>
		internal static int LOWORD(uint lValue)               {
			return ((int)(lValue & 0xffff));                              
    }
		internal static int HIWORD(uint lValue)               {
			return ((int)(lValue >> 16) & 0xffff);
    }
		#endregion  // Methods

		#region Memory allocation
		/// <summary>
		/// Flags 0 asks LocalAlloc for fixed memory that is not zeroed; FreeHGlobal releases the
		/// block and discards the result of LocalFree.
		/// </summary>
		internal static IntPtr AllocHGlobal(IntPtr cb) {
			return User32.LocalAlloc (0, (uint) cb);
		}

		internal static void FreeHGlobal(IntPtr hglobal) {
			User32.LocalFree(hglobal);
		}
		#endregion  // Memory allocation
	}
#pragma warning restore 1591
}
