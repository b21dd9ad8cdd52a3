/*
 * Declares interop for a native HTML view control and for GDI bitmap work in coredll.dll,
 * htmlview.dll and aygshell.dll. HTMLView holds the notification structs the control sends and the
 * entry point that registers it. Gdi32 and GDI wrap stock objects, device contexts, DIB sections
 * and image loading. The bitmap structs mirror native layouts field by field, so their order and
 * sizes must not change, and memory from GDI.AllocHGlobal goes back through GDI.FreeHGlobal.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;

namespace Win32
{
	#pragma warning disable 1591

	internal class HTMLView
    {
        #region Constants

		internal const int IDC_HTMLVIEW = 111;

		#endregion  // Constants

		/// <summary>
		/// A class, so passing an instance to the matching User32.SendMessage overload hands the
		/// native side a pointer to these fields; bOwnBitmap is an int used as a Win32 BOOL.
		/// </summary>
		internal class INLINEIMAGEINFO {		  
			internal uint  dwCookie;
			internal int iOrigHeight;
			internal int iOrigWidth;
			internal IntPtr hbm;
			internal int bOwnBitmap;
		};
		/// <summary>
		/// Each value is a single bit, so several can be set at once, e.g. 0x3 is LINK and IMAGE
		/// together; BACKGROUND is zero and is what remains when no bit is set.
		/// </summary>
		internal enum HTMLCONTEXT : uint {
			HTMLCONTEXT_BACKGROUND		= 0x00000000,
			HTMLCONTEXT_LINK			= 0x00000001,
			HTMLCONTEXT_IMAGE			= 0x00000002,
			HTMLCONTEXT_IMAGENOTLOADED	= 0x00000004

		};
		/// <summary>
		/// Standard notification header; NM_HTMLVIEW and NM_HTMLCONTEXT repeat its three fields at
		/// their start, so one lParam can be read first as this header and then as the fuller
		/// struct.
		/// </summary>
		internal struct NMHDR{
			internal IntPtr hwndFrom;
			internal uint idFrom;
			internal uint code;          
		};

		internal struct NM_HTMLVIEW{
			internal int    hwndFrom;
			internal int    idFrom;
			internal int    code;
			internal IntPtr szTarget;
			internal IntPtr szData;
			internal IntPtr dwCookie;
			internal int dwFlags;
		};

		internal struct NM_HTMLCONTEXT{				// htmlctx
			internal int hwndFrom;
			internal int idFrom;			
			internal int code;
			internal int x;
			internal int y;
			internal uint uTypeFlags;
			internal IntPtr szLinkHREF;
			internal IntPtr szImageSrc;
			internal IntPtr hbmImage;
			internal int dwImageCookie;
		};

		#region Native

		/// <summary>
		/// Registers the HTML view window class for the given module instance; it has to return
		/// true before a window of that class is created.
		/// </summary>
		[DllImport("htmlview.dll",  EntryPoint="InitHTMLControl")]
        internal static extern bool InitHTMLControl(IntPtr hinst);

		
		/// <summary>
		/// Converts cbMultiByte bytes in CodePage to UTF-16 in the builder, writing at most
		/// cchWideChar characters, so the builder's capacity must be at least that; a cbMultiByte
		/// of -1 reads up to the terminating null.
		/// </summary>
		[DllImport("coredll.dll", EntryPoint="MultiByteToWideChar")]
		internal static extern int MultiByteToWideChar(uint CodePage,int dwFlags,IntPtr lpMultiByteStr,int cbMultiByte,
			System.Text.StringBuilder lpWideCharStr,int cchWideChar);
		#endregion
	}

	internal class Gdi32
    {
		#region Constants

		internal const int BLACK_BRUSH = 4;
		#endregion  // Constants

		[DllImport("coredll.dll",  EntryPoint="GetStockObject")]
		internal static extern IntPtr GetStockObject(int fnObject);
	}

	internal class GDI {
		#region Native GDI API

		[DllImport("coredll.dll",  EntryPoint="GetModuleHandle")]
		internal static extern IntPtr GetModuleHandle(string lpModuleName);

		[DllImport("coredll.dll",  EntryPoint="GetWindowDC")]
		internal static extern IntPtr GetWindowDC(IntPtr hWnd);

		[DllImport("coredll.dll",  EntryPoint="CreateCompatibleDC")]
		internal static extern IntPtr CreateCompatibleDC(IntPtr hdc);

		/// <summary>
		/// pbmi points to a BITMAPINFO already copied into unmanaged memory, and ppvBits is the
		/// address of a pointer that receives the pixel buffer; the returned bitmap is released
		/// with DeleteObject.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="CreateDIBSection")]
		internal static extern IntPtr CreateDIBSection(IntPtr hdc, IntPtr pbmi, uint iUsage, IntPtr ppvBits, int hSection, uint dwOffset);

		/// <summary>
		/// Returns the object that was selected before, which should be selected back before the
		/// device context is released.
		/// </summary>
		[DllImport("coredll.dll",  EntryPoint="SelectObject")]
		internal static extern IntPtr SelectObject(IntPtr hdc, IntPtr hgdiobj);

		[DllImport("coredll.dll",  EntryPoint="DeleteObject")]
		internal static extern int DeleteObject(IntPtr hObject);

		[DllImport("coredll.dll",  EntryPoint="SHLoadDIBitmap")]
		internal static extern IntPtr SHLoadDIBitmap(string fileName);

		[DllImport("aygshell.dll",  EntryPoint="SHLoadImageFile")]
		internal static extern IntPtr SHLoadImageFile(string fileName);

		[DllImport("coredll.dll",  EntryPoint="BitBlt")]
		internal static extern int BitBlt(IntPtr hdcDest, int nXDest, int nYDest, int nWidth, int nHeight, IntPtr hdcSrc, int nXSrc, int nYSrc, uint dwRop);

		[DllImport("coredll.dll",  EntryPoint="ReleaseDC")]
		internal static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);

		[DllImport("coredll.dll",  EntryPoint="GetWindowRect")]
		internal static extern int GetWindowRect(IntPtr hWnd,  RECT lpRect);

		[DllImport("coredll.dll",  EntryPoint="FindWindowW")]
		internal static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

		[DllImport("coredll.dll",  EntryPoint="CreateCompatibleBitmap")]
		internal static extern IntPtr CreateCompatibleBitmap(IntPtr hdc, int nWidth, int nHeight);
		
		[DllImport("coredll.dll",  EntryPoint="GetObject")]
		internal unsafe static extern int GetObject(IntPtr hgdiobj, int cbBuffer, void * lpvObject);
		#endregion  // Native GDI API

		#region Methods

		[DllImport("coredll.dll", EntryPoint="LocalAlloc")]
		internal static extern IntPtr LocalAlloc(uint uFlags, uint uBytes);
		[DllImport("coredll.dll", EntryPoint="LocalFree")]
		internal static extern IntPtr LocalFree(IntPtr hMem);
		#endregion  // Methods
		#region GDI API structs

		[StructLayout(LayoutKind.Sequential)]
		internal class RECT{
			internal int left;
			internal int top;
			internal int right;
			internal int bottom;
		};

		/// <summary>
		/// BITMAPINFO has a header followed by a colour table. Init reserves one entry, which is
		/// marshaled inline after the header as in the native struct.
		/// </summary>
		internal struct BITMAPINFO 
		{
			internal BITMAPINFOHEADER bmiHeader;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=1)]
			internal RGBQUAD[] bmiColors;

			/// <summary>
			/// Leaves every header field zero, biSize included, so the caller still fills in the
			/// header; it only creates the one-entry colour array so the inline slot exists.
			/// </summary>
			internal void Init() 
			{
				bmiHeader = new BITMAPINFOHEADER();
				bmiColors = new RGBQUAD[1];

			}
		}

		internal struct _MonoDIBSpec 
		{		
			internal BITMAPINFOHEADER ih;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=2)]
			internal RGBQUAD [] Colors;

			internal void Init() 
			{
				ih = new BITMAPINFOHEADER();
				Colors = new RGBQUAD [2];
			}
		}

		internal struct BITMAP 
		{
			internal int bmType;
			internal int bmWidth;
			internal int bmHeight;
			internal int bmWidthBytes;
			internal short bmPlanes;
			internal short bmBitsPixel; 
			internal IntPtr bmBits;
		}

		/// <summary>
		/// Pack=2 removes the padding after bfType, so bfSize sits at offset 2 and the struct is
		/// 2+4+2+2+4 = 14 bytes, the size of the file header on disk.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, Pack=2)]
		internal struct BITMAPFILEHEADER
		{ 
			internal short bfType;
			internal int bfSize;
			internal short bfReserved1; 
			internal short bfReserved2; 
			internal uint bfOffBits;
		}


		internal struct BITMAPINFOHEADER
		{
			internal int biSize;
			internal int biWidth;
			internal int biHeight;
			internal short biPlanes;
			internal short biBitCount;
			internal int biCompression;
			internal int biSizeImage;
			internal int biXPelsPerMeter;
			internal int biYPelsPerMeter;
			internal uint biClrUsed;
			internal uint biClrImportant;
		}

		internal struct DIBSECTION
		{
			internal BITMAP      dsBm;
			internal BITMAPINFOHEADER    dsBmih;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=3)]
			internal int[]      dsBitfields;
			internal IntPtr      dshSection;
			internal uint      dsOffset;
		}

		internal struct RGBQUAD
		{
			internal byte    rgbBlue;
			internal byte    rgbGreen;
			internal byte    rgbRed;
			internal byte    rgbReserved;
		}

		#endregion
		#region Memory allocation
		/// <summary>
		/// Flags 0 requests fixed memory that is not zeroed; the size is narrowed to uint, and
		/// FreeHGlobal calls LocalFree and discards its result.
		/// </summary>
		internal static IntPtr AllocHGlobal(IntPtr cb) {
			return GDI.LocalAlloc (0, (uint) cb);
		}

		internal static void FreeHGlobal(IntPtr hglobal) {
			GDI.LocalFree(hglobal);
		}
		#endregion  // Memory allocation
	}

	#pragma warning restore 1591
}
