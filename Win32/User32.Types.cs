using System;

namespace Win32
{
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
}
