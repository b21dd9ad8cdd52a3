/*
 * Binds module loading and export lookup in coredll.dll. Module handles and procedure addresses
 * are plain ints here, so the int from LoadLibrary goes unchanged to GetProcAddress and
 * FreeLibrary; zero means failure.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace Win32
{
	#pragma warning disable 1591

	internal class Kernel32
	{
		[DllImport("coredll.dll",  EntryPoint="GetModuleHandle")]
		internal static extern IntPtr GetModuleHandle(string lpModuleName);

		[DllImport("coredll.dll",  EntryPoint="LoadLibrary")]
		public static extern int LoadLibrary(string lpLibFileName);

		[DllImport("coredll.dll",  EntryPoint="FreeLibrary")]
		public static extern bool FreeLibrary(int hLibModule);
	
		[DllImport("coredll.dll",  EntryPoint="GetProcAddress")]
		public static extern int GetProcAddress(int hModule, string lpProcName);
	}

#pragma warning restore 1591
}
