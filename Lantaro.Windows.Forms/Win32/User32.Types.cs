using System;
using System.Runtime.InteropServices;

namespace Win32
{
	#pragma warning disable 1591

	/// <summary>
	/// The show state ShowWindow takes. The native SW_ values pass through as they are; no caller
	/// names one.
	/// </summary>
	internal enum WindowState : int
	{
	}

	/// <summary>
	/// A window message number, as DefWindowProc takes it. No caller names one.
	/// </summary>
	internal enum Messages : uint
	{
	}

	/// <summary>
	/// The PM_ flags PeekMessage takes in wRemoveMsg. No caller names one.
	/// </summary>
	internal enum PeekMessages : uint
	{
	}

	/// <summary>
	/// A queued message, as GetMessage and PeekMessage fill it. The fields are the native MSG
	/// layout, which the native side writes whole, so their order and sizes must not change.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	internal struct Msg
	{
		internal IntPtr hwnd;
		internal uint message;
		internal IntPtr wParam;
		internal IntPtr lParam;
		internal uint time;
		internal int ptX;
		internal int ptY;
	}

	/// <summary>
	/// The window class RegisterClassW reads. The fields are the native WNDCLASS layout of Windows
	/// CE, read whole by the native side, so their order and sizes must not change.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
	internal struct WndClassEx
	{
		internal uint style;
		internal IntPtr lpfnWndProc;
		internal int cbClsExtra;
		internal int cbWndExtra;
		internal IntPtr hInstance;
		internal IntPtr hIcon;
		internal IntPtr hCursor;
		internal IntPtr hbrBackground;
		internal string lpszMenuName;
		internal string lpszClassName;
	}

	#pragma warning restore 1591
}
