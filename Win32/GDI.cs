/*
 * Declares GDI bitmap structures laid out to match their native counterparts, plus coredll.dll and
 * aygshell.dll imports for device contexts, DIB sections, loading images from files, blitting and
 * window rectangles. Structures holding inline arrays need Init before they are marshaled.
 * AllocHGlobal and FreeHGlobal wrap LocalAlloc and LocalFree to provide unmanaged buffers, for
 * example a place to copy a BITMAPINFO whose address CreateDIBSection takes as pbmi.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;

namespace Win32
{
	internal class GDI
	{

		/// <summary>
		/// A BITMAPINFOHEADER followed inline by a two-entry RGBQUAD color table. Init must run
		/// before marshaling, because a default instance leaves Colors null rather than the two
		/// elements that SizeConst fixes.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal struct _MonoDIBSpec {
			internal GDI.BITMAPINFOHEADER ih;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=2)]
			internal GDI.RGBQUAD[] Colors;
			internal void Init() {
				ih = new GDI.BITMAPINFOHEADER();
				Colors = new GDI.RGBQUAD[2];
			}
		}
		/// <summary>
		/// Mirrors the native BITMAPINFO with room for a single color entry inline. As with
		/// _MonoDIBSpec, Init allocates the array at its SizeConst length before the struct is
		/// marshaled.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal struct BITMAPINFO {
			internal GDI.BITMAPINFOHEADER bmiHeader;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=1)]
			internal GDI.RGBQUAD[] bmiColors;
			internal void Init()
			{
				bmiHeader = new GDI.BITMAPINFOHEADER();
				bmiColors= new GDI.RGBQUAD[1];
			}
			
		}
		/// <summary>
		/// Sequential layout gives 4+4+4+2+2+4+4+4+4+4+4 = 40 bytes, which is the value biSize is
		/// expected to hold.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal struct BITMAPINFOHEADER
		{
			internal int biSize;
			internal int biWidth;
			internal int biHeight;
			internal ushort biPlanes;
			internal ushort biBitCount;
			internal int biCompression;
			internal int biSizeImage;
			internal int biXPelsPerMeter;
			internal int biYPelsPerMeter;
			internal uint biClrUsed;
			internal uint biClrImportant;
		}
		/// <summary>
		/// Pack=2 keeps the 14-byte file layout (2+4+2+2+4). With default packing, bfSize would be
		/// aligned to offset 4 and the struct would grow to 16 bytes, misplacing every later field.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, Pack=2)]
		internal struct BITMAPFILEHEADER
		{
			internal ushort bfType;
			internal int bfSize;
			internal ushort bfReserved1;
			internal ushort bfReserved2;
			internal uint bfOffBits;
		}

		[StructLayout(LayoutKind.Sequential)]
		internal struct BITMAP
		{
			internal int bmType;
			internal int bmWidth;
			internal int bmHeight;
			internal int bmWidthBytes;
			internal ushort bmPlanes;
			internal ushort bmBitsPixel;
			internal IntPtr bmBits;
		}
		[StructLayout(LayoutKind.Sequential)]
		internal struct  DIBSECTION// Section object representing a DIB.
		{
			internal GDI.BITMAP dsBm;  //   bitmap dimensions
			internal GDI.BITMAPINFOHEADER dsBmih;
			/// <summary>
			/// Exactly three masks are marshaled inline. GetObject can fill this whole struct when
			/// given a DIB section handle and a buffer of this struct's size.
			/// </summary>
			[MarshalAs(UnmanagedType.ByValArray, SizeConst=3)]
			internal int[] dsBitfields;   // color masks
			internal IntPtr dshSection;  // section handle
			internal uint dsOffset;    // file offset to bitmap bits
		}
		[StructLayout(LayoutKind.Sequential)]
		internal struct RGBQUAD // rgbq
		{
			internal byte rgbBlue;
			internal byte rgbGreen;
			internal byte rgbRed;
			internal byte rgbReserved;
		}

		/// <summary>
		/// Declared as a class, so passing it by value to GetWindowRect sends a pointer to its
		/// fields. Being blittable, it is pinned, and the coordinates Windows writes land in this
		/// instance.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal class RECT
		{
			internal int left;
			internal int top;
			internal int right;
			internal int bottom;
		}

		[DllImport("coredll.dll")]
		internal static extern IntPtr GetModuleHandle(string lpModuleName);
		[DllImport("coredll.dll")]
		internal static extern IntPtr GetWindowDC(
			IntPtr hWnd
			);
		[DllImport("coredll.dll")]
		internal static extern IntPtr CreateCompatibleDC(
			IntPtr hdc
			);
		/// <summary>
		/// pbmi points to a BITMAPINFO-style header in unmanaged memory, such as a buffer from
		/// AllocHGlobal. ppvBits points to a location that receives the address of the created
		/// pixel bits.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern IntPtr CreateDIBSection(
			IntPtr hdc,
			IntPtr pbmi,
			uint iUsage,
			IntPtr ppvBits,
			int hSection,
			uint dwOffset);
		[DllImport("coredll.dll")]
		internal static extern  IntPtr SelectObject(
			IntPtr hdc,
			IntPtr hgdiobj);
		[DllImport("coredll.dll")]
		internal static extern int DeleteObject(
			IntPtr hObject);
		[DllImport("coredll.dll")]
		internal static extern IntPtr SHLoadDIBitmap(
			string fileName
			);
		[DllImport("aygshell.dll")]
		internal static extern IntPtr SHLoadImageFile(
			string fileName);
		[DllImport("coredll.dll")]
		internal static extern int BitBlt(
					IntPtr hdcDest, // handle to destination DC
			int nXDest,    // x-coord of destination upper-left corner
			int nYDest,    // y-coord of destination upper-left corner
			int nWidth,    // width of destination rectangle
			int nHeight,   // height of destination rectangle
			IntPtr hdcSrc,   // handle to source DC
			int nXSrc,     // x-coordinate of source upper-left corner
			int nYSrc,     // y-coordinate of source upper-left corner
			uint dwRop     // raster operation code
			);
		[DllImport("coredll.dll")]
		internal static extern int ReleaseDC( 
			IntPtr hWnd,  // handle to window 
			IntPtr hDC   // handle to DC 
			); 
		[DllImport("coredll.dll")]
		internal static extern int GetWindowRect
			(  IntPtr hWnd,  
			RECT lpRect 
			);
		[DllImport("coredll.dll", EntryPoint="FindWindowW")]
		internal static extern IntPtr FindWindow(
			string lpClassName,  // pointer to class name 
			string lpWindowName
			);
		[DllImport("coredll.dll")]
		internal static extern IntPtr CreateCompatibleBitmap(
			IntPtr hdc,  // handle to a device context 
			int nWidth,  // width of the bitmap		
			int nHeight // height of the bitmap
			);

		[DllImport("coredll.dll")]
		internal static extern unsafe int GetObject
			(
		IntPtr hgdiobj,  
			int cbBuffer, 
		void *lpvObject 
		);

		[DllImport("coredll.dll")]
		internal static extern IntPtr LocalAlloc(
			uint uFlags,
			uint uBytes
			);
		[DllImport("coredll.dll")]
		internal static extern IntPtr LocalFree(IntPtr hMem);
		/// <summary>
		/// Flag 0 requests fixed memory, so the returned handle is itself a usable pointer. The
		/// contents are not zeroed.
		/// </summary>
		internal static IntPtr AllocHGlobal(IntPtr cb)
		{

			return LocalAlloc(0,(uint)cb);

		}

		internal static void FreeHGlobal (IntPtr hglobal)
		{
			LocalFree(hglobal);
		}


	}
}
