/*
 * Works out which Pocket PC platform the device runs, using the OS version and, on version 3, the
 * platform-type string that SystemParametersInfo returns. It also splits an int into its two
 * 16-bit halves. The OS version is read fresh on each call, and no state is shared between calls.
 */
using System;
using System.Runtime.InteropServices;
using Lantaro.Multi;

namespace Lantaro.Windows.Forms
{
	internal class Helper
	{
       /// <summary>
       /// Action code for SystemParametersInfo that asks for the platform-type string.
       /// </summary>
       internal const int SPI_GETPLATFORMTYPE = 0x101;  // 257
       
       // Getting the OS version
       [DllImport("coredll.dll")]
       internal static extern int GetVersionEx(OSVERSIONINFO
          lpVersionInformation);

       [DllImport("coredll.dll")]
       internal static extern int SystemParametersInfo(
          int uiAction, int uiParam, string pvParam, int fWinIni);

       /// <summary>
       /// On a little-endian device, bytes 0-1 of GetBytes are the low half, so 0x00020001 gives 1.
       /// </summary>
       public static short LoWord(int intValue)
       {
           Byte[] Bytes = BitConverter.GetBytes(intValue);
           return BitConverter.ToInt16(Bytes, 0);
       }

       /// <summary>
       /// Bytes 2-3 are the high half on little-endian, so 0x00020001 gives 2.
       /// </summary>
       public static short HiWord(int intValue)
       {
           Byte[] Bytes = BitConverter.GetBytes(intValue);
           return BitConverter.ToInt16(Bytes, 2);
       }
       
       public static bool IsPocketPC2002()
       {
          // A buffer of 25 spaces, passed with its length, for the platform-type string to be
          // written into; it must hold at least 8 characters for Substring(0, 8).
          String ret = "                         ";
		  String compString = "PocketPC";

          OperatingSystem os = Environment.OSVersion;

          // Returns false only when the major version is 3, the call succeeds and the text does
          // not start with "PocketPC". A failed call or any other major version gives true.
          if (os.Version.Major == 3) 
			  if (SystemParametersInfo(SPI_GETPLATFORMTYPE, ret.Length, ret, 0) != 0) 
			  {  
				   string subRet = ret.Substring(0, 8);
                   if (subRet == compString)
                      return true;
				   else
					  return false;
			 }
			 else
				return true;
		  else
			  return true;
       }

       public static PPCPlatform GetPPCPlatform()
       {
	       String ret = "                         ";
		   String compString = "PocketPC";

           OperatingSystem os = Environment.OSVersion;
           // Default result, kept when major is 3 and the call fails, and when major is neither 3
           // nor 4.
           PPCPlatform platform = PPCPlatform.PocketPC2002;

           if (os.Version.Major == 3) 
           {
			  if (SystemParametersInfo(SPI_GETPLATFORMTYPE, ret.Length, ret, 0) != 0) 
			  {  
				   string subRet = ret.Substring(0, 8);
                   if (subRet == compString)
                      platform = PPCPlatform.PocketPC2002;
				   else
					  platform = PPCPlatform.PocketPC2000;
			  }         
           }
		  else if (os.Version.Major == 4) 
		     if (os.Version.Minor == 21)
		        platform = PPCPlatform.PocketPC2003SE;
		     else
                platform = PPCPlatform.PocketPC2002;
           return platform;
       }

	   /// <summary>
	   /// Managed layout for the GetVersionEx parameter; the constructor starts every field at zero
	   /// or an empty string.
	   /// </summary>
	   internal class OSVERSIONINFO
       {
          // Fields
          internal UInt32 dwOSVersionInfoSize;
          internal UInt32 dwMajorVersion;
          internal UInt32 dwMinorVersion;
          internal UInt32 dwBuildNumber;
          internal UInt32 dwPlatformId;
          internal string szCSDVersion;

          // Methods
          public OSVERSIONINFO()
          {
             dwOSVersionInfoSize = 0;
             dwMajorVersion = 0;
             dwMinorVersion = 0;
             dwBuildNumber = 0;
             dwPlatformId = 0;
             szCSDVersion = "";
	      }
     }
   }
}
