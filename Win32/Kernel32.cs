/*
 * Declares coredll.dll module entry points: getting a loaded module's handle, loading and freeing
 * a library, and looking up an exported function's address by name.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;

namespace Win32
{
	internal class Kernel32
	{
		[DllImport("coredll.dll")]
		internal static extern IntPtr GetModuleHandle(string lpModuleName);
		[DllImport("coredll.dll")]
		public static extern int LoadLibrary( string lpLibFileName );
		[DllImport("coredll.dll")]
		public static extern bool FreeLibrary(int hLibModule );
		[DllImport("coredll.dll")]
		public static extern int GetProcAddress(int hModule , string lpProcName ); 

	}
}
