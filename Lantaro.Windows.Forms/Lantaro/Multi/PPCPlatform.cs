using System;

namespace Lantaro.Multi
{
	/// <summary>
	/// The Pocket PC releases Helper.GetPPCPlatform tells apart.
	/// </summary>
	public enum PPCPlatform
	{
		PocketPC2000,
		PocketPC2002,
		PocketPC2003SE
	}
}
