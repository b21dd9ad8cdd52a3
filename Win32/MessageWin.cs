/*
 * Declares Message.dll imports for loading and saving files, setting and reading text, and
 * subclassing, each taking a window handle first. MessageSubclass declares the same six
 * signatures.
 */
using System;
using System.Runtime.InteropServices;

namespace Win32
{
	internal class  MessageWin
	{
		[DllImport("Message.dll")]
		internal static extern int LoadFile(IntPtr hWnd,string pcszFileName,int FileType);
		[DllImport("Message.dll")]
		internal static extern int SaveFile(IntPtr hWnd,string pcszFileName,int FileType);
		[DllImport("Message.dll")]
		internal static extern void LoadText(IntPtr hWnd,string pcszFileName,int length,int FileType);
		/// <summary>
		/// The StringBuilder is passed as a writable buffer sized by its capacity, and text written
		/// into it comes back to the caller.
		/// </summary>
		[DllImport("Message.dll")]
		internal static extern int GetText(IntPtr hWnd, System.Text.StringBuilder pcszFileName,int length,int FileType);
		[DllImport("Message.dll")]
		internal static extern int SubClass(IntPtr hWndSource,IntPtr hWndTarget);
		[DllImport("Message.dll")]
		internal static extern int UnSubClass(IntPtr hWndSource);
	}
}
