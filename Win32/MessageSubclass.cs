/*
 * Swaps a window's procedure for a callback exported by the native Message.dll and attaches the
 * data that callback works with to the window. SetHook gathers the source and target handles and
 * the current procedure into a DISPSUB. It copies that record into a LocalAlloc buffer stored
 * under GWL_USERDATA, then installs the callback. Start installs the callback alone. The remaining
 * imports pass window handles, file names and buffers to Message.dll.
 */
using System;
using System.Runtime.InteropServices;


namespace Win32
{
	internal class MessageSubclass
	{
		internal const int GWL_WNDPROC = -4;
		internal const int GWL_STYLE = -16;
		internal const int GWL_EXSTYLE = -20;
		internal const int GWL_USERDATA = -21;
		internal const int GWL_ID  =  -12;

		internal const int WM_APP = 0x8000;
		internal const int WM_SUBCLASS = WM_APP+0x141;

		internal struct DISPSUB
		{
			internal IntPtr hWndSource;
			internal IntPtr lpfnOldWndProc;
			internal IntPtr hWndTarget;
		}

		[DllImport("Message.dll")]
		internal static extern int SubClass(IntPtr hWndSource,IntPtr hWndTarget);

		[DllImport("Message.dll")]
		internal static extern int UnSubClass(IntPtr hWndSource);
		[DllImport("Message.dll")]
		internal static extern int LoadFile(IntPtr hWnd,string pcszFileName,int FileType);
		[DllImport("Message.dll")]
		internal static extern int SaveFile(IntPtr hWnd,string pcszFileName,int FileType);
		[DllImport("Message.dll")]
		internal static extern void LoadText(IntPtr hWnd,string pcszFileName,int length,int FileType);
		[DllImport("Message.dll")]
		internal static extern int GetText(IntPtr hWnd, System.Text.StringBuilder pcszFileName,int length,int FileType);

        
		[DllImport("Message.dll")]
		internal static extern IntPtr GetCallBack();

		[DllImport("Message.dll")]
		internal static extern IntPtr CaptureScreen(IntPtr hWnd,string pcszFileName);

		[DllImport("Message.dll")]
		internal static extern int EnumerateFonts(IntPtr hWnd, System.Text.StringBuilder strFonts);

		internal static IntPtr SetHook(IntPtr hWndSource,IntPtr hWndTarget)
		{

			IntPtr IntPtrCallBack;
			DISPSUB disp = new DISPSUB();

			IntPtrCallBack = MessageSubclass.GetCallBack();

			disp.hWndSource = hWndSource;
			disp.hWndTarget = hWndTarget;
			// Read before the procedure is replaced below. Afterwards, GWL_WNDPROC would return
			// the callback itself and the original procedure would be lost.
			disp.lpfnOldWndProc = User32.GetWindowLong(
				hWndSource,
				GWL_WNDPROC);
			IntPtr IntPtrDISPSUB = User32.AllocHGlobal(
				(IntPtr)Marshal.SizeOf(disp));

			Marshal.StructureToPtr(disp,IntPtrDISPSUB,false);
            
			// Stored before the procedure swap, so the record is already in place when the first
			// message reaches the new procedure.
			User32.SetWindowLong(hWndSource, GWL_USERDATA, IntPtrDISPSUB);

			User32.SetWindowLong(hWndSource, GWL_WNDPROC, IntPtrCallBack);

			return IntPtrCallBack;
		}

		internal static bool Start(IntPtr hWndSource)
		{

			// Returns true whatever SetWindowLong reports, and stores no GWL_USERDATA record of
			// its own.
			User32.SetWindowLong(hWndSource, GWL_WNDPROC, GetCallBack());
			return true;
		}
	}
}
