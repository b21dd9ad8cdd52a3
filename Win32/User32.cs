/*
 * Collects coredll.dll window-management, cursor and messaging imports, together with the
 * constants and small helpers callers combine with them. The many SendMessage overloads all bind
 * to SendMessageW and differ only in how wParam and lParam are marshaled. The overload chosen
 * therefore decides whether a string, an array, a writable buffer or the address of an int reaches
 * the window. LOWORD and HIWORD split packed message parameters, BOOL builds an integer flag, and
 * AllocHGlobal and FreeHGlobal give LocalAlloc-backed unmanaged memory.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;

namespace Win32
{
    internal class User32
    {
		internal struct POINT
		{
			internal int X;
			internal int Y;
		}
		/// <summary>
		/// Indexes for GetSystemMetrics that return the primary screen's width and height in
		/// pixels.
		/// </summary>
		internal const int SM_CXSCREEN = 0;
		internal const int SM_CYSCREEN = 1;

		/// <summary>
		/// Resource id passed to LoadCursor with a null instance to get the standard arrow cursor.
		/// </summary>
		internal const int IDC_ARROW = 32512;

		internal const uint WM_HSCROLL = 276; // Horizontal scroll
		internal const uint WM_VSCROLL = 277; // Vertical scroll


		/// <summary>
		/// Scroll request codes sent as wParam with WM_HSCROLL or WM_VSCROLL.
		/// </summary>
		internal const int SB_PAGEDOWN = 3;
        internal const int SB_PAGEUP = 2;

		internal const int GWL_STYLE = -16;
		/// <summary>
		/// Style bits to test or set in the value read through GWL_STYLE; they mark whether a
		/// window shows scroll bars.
		/// </summary>
		internal const int WS_HSCROLL = 0x00100000;
		internal const int WS_VSCROLL = 0x00200000;

        [DllImport("coredll.dll")]
        internal static extern IntPtr LocalAlloc(int uFlags, int uBytes);

        [DllImport("coredll.dll")]
        internal static extern IntPtr LocalFree(IntPtr hMem);

		[DllImport("coredll.dll")]
		internal static extern IntPtr SetParent (IntPtr hWndChild, IntPtr hWndNewParent);
		
		[DllImport("coredll.dll", EntryPoint="FindWindowW")]
		internal static extern IntPtr FindWindow(string lpClassName ,string lpWindowName );
		[DllImport("coredll.dll")]
		internal static extern IntPtr GetWindow(IntPtr hWnd , int uCmd );
		[DllImport("coredll.dll")]
		internal static extern int GetLastError();
		[DllImport("coredll.dll")]
		internal static extern IntPtr GetFocus();
		/// <summary>
		/// Two overloads of the same export. The IntPtr form stores pointers, such as a window
		/// procedure or a GWL_USERDATA record, and the uint form stores style bits.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, IntPtr lpfnWndProc);
		[DllImport("coredll.dll")]
		internal static extern IntPtr SetWindowLong(IntPtr hWnd, int nIndex, uint Style);
		[DllImport("coredll.dll")]
		internal static extern IntPtr GetWindowLong(IntPtr hWnd, int nIndex);
		[DllImport("coredll.dll")]
		internal static extern int SetWindowPos(IntPtr hWnd,IntPtr hWndInsertAfter,
			int X,int Y,int cx,int cy,int uFlags);
		[DllImport("coredll.dll")]
		internal static extern int GetCursorPos(ref POINT lpPoint);
		[DllImport("coredll.dll")]
		internal static extern IntPtr CreateWindowEx
			( uint dwExStyle ,  // extended window style  
			string lpClassName,      // pointer to registered class name 
              string lpWindowName,    // pointer to window name 
              uint dwStyle,              // window style 
              int x,                   // horizontal position of window 
              int y,                   // vertical position of window 
		    int nWidth,              // window width 
              int nHeight,             // window height 
              IntPtr hWndParent,    // handle to parent or owner window 
              IntPtr hMenu,         // handle to menu, or child-window identifier 
              IntPtr hInstance,     // handle to application instance 
              IntPtr lpParam       // pointer to window-creation data 
			);
		[DllImport("coredll.dll")]
		internal static extern  bool ShowWindow( 
			IntPtr hWnd,             // handle to window 
			WindowState nCmdShow  // show state of window 
			);
		[DllImport("coredll.dll")]
		internal static extern bool UpdateWindow( IntPtr hWnd ); 

		/// <summary>
		/// count is the most characters Windows writes, including the terminator, so it should not
		/// exceed the StringBuilder's capacity.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern int GetWindowText
			(
			IntPtr hWnd, [Out] System.Text.StringBuilder text, int count);


		[DllImport("coredll.dll")]
		internal static extern bool DestroyWindow( 
			IntPtr hWnd  // handle to window 
			);

		[DllImport("coredll.dll")]
		internal static extern uint RegisterWindowMessage(
			string lpString);


		[DllImport("coredll.dll")]
		internal static extern bool RegisterHotKey(
			IntPtr hWnd,
			int id,
			uint fsModifiers,
			uint vk);
		[DllImport("coredll.dll")]
		internal static extern bool MoveWindow(
			IntPtr hWnd,              // handle to window
			int X,                 // horizontal position
			int Y,                 // vertical position
			int nWidth,               // width
			int nHeight,              // height
			bool bRepaint             // repaint option
			);
		[DllImport("coredll.dll", EntryPoint="PostMessageW")]
		internal static extern IntPtr PostMessage(
			IntPtr hWnd,
			int msg,
			int wParam,
			IntPtr lParam
			);

		[DllImport("coredll.dll")]
		internal static extern IntPtr LoadCursor( IntPtr hInstance ,int lpCursorName );
		[DllImport("coredll.dll")]
		internal static extern int ShowCursor( bool bShow );
		[DllImport("coredll.dll")]
		internal static extern int GetSystemMetrics(int nIndex);

		[DllImport("coredll.dll")]
		internal static extern int DefWindowProc(IntPtr hWnd, Messages msg, int wParam, int lParam );
		[DllImport("coredll.dll")]
		internal static extern int CallWindowProc( IntPtr lpfn , IntPtr hWnd , uint msg ,int  wParam ,
			int lParam);
		[DllImport("coredll.dll")]
		internal static extern   int EnableWindow( IntPtr hWnd ,int bEnable );
		/// <summary>
		/// A separate name for SendMessageW with an IntPtr wParam, so a font handle can be passed
		/// directly.
		/// </summary>
		[DllImport("coredll.dll", EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessageSetFont( IntPtr hWnd, uint iMsg, IntPtr wParam, int lParam); // FONT

		/// <summary>
		/// string arguments are passed as pointers to null-terminated text that stays valid for the
		/// duration of the call.
		/// </summary>
		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, string lParam);

        [DllImport("coredll.dll", EntryPoint = "SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, byte[] lParam );

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, string wParam, string lParam);

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, IntPtr lParam);

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, int lParam);

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, ref byte[] lParam);

		/// <summary>
		/// ref int passes the address of the caller's variable, so a value the window writes there
		/// comes back to the caller.
		/// </summary>
		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
        internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, ref int lParam);

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, ref int wParam, ref int lParam);

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, ref Point pt);

		/// <summary>
		/// bool is marshaled as a 4-byte Win32 BOOL, so true arrives as 1, unlike the -1 that
		/// BOOL() produces.
		/// </summary>
		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, bool lParam);

		/// <summary>
		/// The StringBuilder is passed as a writable buffer sized by its capacity, and text the
		/// window writes is copied back into it.
		/// </summary>
		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage
			(IntPtr hWnd, int msg, int wParam, System.Text.StringBuilder lParam);

		[DllImport("coredll.dll",EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, ref IntPtr lParam);

		/// <summary>
		/// true maps to -1 (all bits set) and false to 0. Win32 treats any nonzero value as TRUE,
		/// so the result suits int flags such as EnableWindow's bEnable.
		/// </summary>
		internal static int BOOL(bool bvalue)
		{
			if (bvalue)
				return -1;
			else
				return 0;
		}

		/// <summary>
		/// Keeps the low 16 bits, so 0x00030002 gives 2.
		/// </summary>
		internal static int LOWORD(uint lValue)
		{
			return (int)(lValue & 0xFFFF);

		}
		/// <summary>
		/// The cast to int makes the shift arithmetic, so the mask is what removes the sign bits:
		/// 0xFFFF0001 becomes -65535, shifts to -1, and masks to 65535.
		/// </summary>
		internal static int HIWORD(uint lValue)
		{
			return ((int)lValue >> 0x10) & 0xffff;
		}
		/// <summary>
		/// Passing flag 0 asks LocalAlloc for fixed, non-zeroed memory whose handle is directly
		/// usable as a pointer. Release it with FreeHGlobal.
		/// </summary>
		internal static IntPtr AllocHGlobal(IntPtr cb)
		{

			return User32.LocalAlloc(0, (int)cb);

		}

		internal static void FreeHGlobal(IntPtr hglobal)
		{
			User32.LocalFree(hglobal);
		}
	}


}
