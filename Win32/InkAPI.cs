/*
 * Collects the message numbers, flag values, native structures and coredll imports needed to drive
 * a Pocket PC RichInk or ink control through window messages. A caller picks an EM_ or IM_
 * message, builds wParam from the matching flag constants, and sends it with SendMessage, using a
 * byte buffer as lParam. NMHDR and ENLINK give a layout for reading notifications back. The
 * library initialization imports load their DLLs, and the control window classes are registered
 * before a control is created. The class holds no state: its members are constants, static imports
 * and two struct types.
 */
using System;
using System.Runtime.InteropServices;
namespace Win32
{

	#region Enums
	// GetWindow() Constants
	internal enum GetWindowFlags: int
	{
		/// <summary>
		/// Values for the GetWindow relation argument. GW_MAX shares the value 5 with GW_CHILD, so
		/// it is an upper bound rather than a separate relation.
		/// </summary>
		GW_HWNDFIRST	=	0,
		GW_HWNDLAST		=	1,
		GW_HWNDNEXT		=	2,
		GW_HWNDPREV		=	3,
		GW_OWNER		=	4,
		GW_CHILD		=	5,
		GW_MAX			=	5
	};
	#endregion
	/// <summary>
	/// C# wrappers for Win32 Pocket PC APIs and Win32 extensions
	/// to support RichInk control.
	/// </summary>
	internal class InkAPI
	{
		#region WM_USER messages
		/// <summary>
		/// Private control messages are numbered from WM_USER (0x0400) upward. For example,
		/// EM_SETPAGESTYLE is 1024 + 287 = 1311. The FW_ and FF_ values belong to LOGFONT: FW_ is a
		/// weight, and FF_ sits in the high nibble of the pitch-and-family byte. For instance,
		/// DEFAULT_PITCH | FF_SWISS gives 0x20.
		/// </summary>
		internal const int	
				WM_USER=						1024,
				EM_SETPAGESTYLE   =              WM_USER + 287,
				EM_GETPAGESTYLE   =              WM_USER + 323,
				EM_SETPENMODE     =              WM_USER + 329,
				EM_GETPENMODE     =              WM_USER + 328,
				IDC_INK			  =				 121,
				EM_SETVIEW        =              WM_USER + 284,
				EM_CLEARALL       =              WM_USER + 331,
				EM_SETINKLAYER    =              WM_USER + 288,
				MODE_PEN          =              0,
				MODE_SELECT       =              1,
				MODE_SPACE        =              2,
				FW_REGULAR =400,
				FW_BOLD=700,
				DEFAULT_PITCH =0,
				FF_DONTCARE       =              0x00,
				FF_ROMAN          =              0x10,
				FF_SWISS          =              0x20,
				FF_MODERN         =              0x30,
				FF_SCRIPT         =              0x40,
				FF_DECORATIVE     =              0x50;
		/// <summary>
		/// A LOGFONT face name holds at most this many characters, including the terminating null.
		/// A byte array passed to CreateFontIndirect must therefore reserve that many UTF-16
		/// characters (64 bytes) for the name after the fixed fields.
		/// </summary>
		internal const byte LF_FACESIZE = 32;
		/// <summary>
		/// These standard window messages are typed uint. Passing one to the SendMessage import
		/// below, whose msg parameter is int, needs an explicit cast.
		/// </summary>
		internal const uint
				WM_SETFONT              =        0x0030,
				WM_GETFONT				=		 0x0031,
				WM_CUT					=		 0x0300,
				WM_COPY					=		 0x0301,
				WM_PASTE				=		 0x0302,
				WM_CLEAR				=		 0x0303,
				WM_UNDO					=		 0x0304;
		internal const int
				WM_CTLCOLOREDIT			=		 0x0133;
		/// <summary>
		/// 0x80000000 does not fit in a signed int, so the access rights are long. They must be
		/// cast to uint for CreateFile's dwDesiredAccess. Several rights can be OR-ed, e.g.
		/// GENERIC_READ | GENERIC_WRITE = 0xC0000000.
		/// </summary>
		internal const long
				GENERIC_READ=			0x80000000,
				GENERIC_WRITE=			0x40000000,
				GENERIC_EXECUTE=		0x20000000,
				GENERIC_ALL =			0x10000000;
		/// <summary>
		/// The FILE_SHARE_ bits can be OR-ed together. The CREATE_ and OPEN_ values are exclusive
		/// choices for dwCreationDispostion. The IM_ numbers are also WM_USER offsets; for example,
		/// IM_GETDATALEN is 1024 + 514 = 1538.
		/// </summary>
		internal const int
				FILE_SHARE_READ =		0x00000001,
				FILE_SHARE_WRITE =		0x00000002,
				CREATE_NEW=				0x00000001,
				CREATE_ALWAYS=			0x00000002,
				OPEN_EXISTING=			0x00000003,
				OPEN_ALWAYS=			0x00000004,
				IM_VOICEBAR				=		WM_USER+530,
				IM_VOICE_STOP			=		WM_USER+537,
				IM_VOICE_PLAY			=		WM_USER+540,
				IM_VOICE_RECORD			=		WM_USER+541,
				IM_RECORDING			=		WM_USER+536,
				IM_VOICE_PLAYING		=		WM_USER+542,
				IM_GETDATALEN			=		WM_USER+514,
				IM_GETDATA				=		WM_USER+515,
				IM_SETDATA				=		WM_USER+516;
		/// <summary>
		/// Typed uint so it can be combined with other uint style bits without a cast.
		/// </summary>
		internal const uint
				IS_BOTTOMVOICEBAR		=		0x00000400;

		/// <summary>
		/// Packs a into the low 16 bits and b into the high 16 bits of an lParam-sized value. For
		/// example, MAKELONG(3, 2) = 3 | (2 &lt;&lt; 16) = 0x00020003 = 131075. Because a is
		/// widened with its sign, a negative a sets every high bit and overwrites b.
		/// </summary>
		internal static int MAKELONG( short a, short b )
		{
			return ( int )( a | ( ( int )b << 16 ) );
		}
		internal const string szHotRecording = "WM_HOTRECORDING";
		// vt
		internal const int RI_WRAPTOPAGE=0;
		/// <summary>
		/// The RI_WRAPTO values are exclusive choices, 0 or 1, not bits.
		/// </summary>
		internal const int RI_WRAPTOWINDOW=1;
		/// <summary>
		/// The view numbers skip 1, so a view value cannot be derived by counting from
		/// VT_TYPINGVIEW.
		/// </summary>
		internal const int VT_TYPINGVIEW=0;
		internal const int VT_WRITINGVIEW=2;
		internal const int VT_DRAWINGVIEW=3;
		/// <summary>
		/// This is a CHARFORMAT dwEffects bit. It shares the value 0x40000000 with CFM_COLOR; one
		/// is read from the effects field and the other from the mask field.
		/// </summary>
		internal const uint CFE_AUTOCOLOR  =0x40000000;
		/// <summary>
		/// PS_LEFTMARGIN is zero, so a bit test against a page style can never detect it. The other
		/// PS_ values are distinct single bits.
		/// </summary>
		internal const int	PS_LEFTMARGIN=0x00000000;
		internal const int	PS_TOPMARGIN=0x00000001;
		internal const int	PS_RULEDLINES=0x00000002;
		internal const int	PS_GRIDLINES=0x00000004;
		internal const int	PS_TOPLEFTMARGIN=0x00000008;
		internal const int	PS_NONE=0x00000010;
		internal const int	PS_DOTTEDLINES=0x00000020;
		internal const int	PS_YELLOWBACKGROUND=0x00000040;
		internal const int IM_GETRICHINK=WM_USER+532;
		/// <summary>
		/// EM_SETWRAPMODE is numbered apart from EM_GETWRAPMODE (WM_USER+227) further below, so the
		/// two are not adjacent.
		/// </summary>
		internal const int EM_SETWRAPMODE   =         WM_USER+319;
		/// <summary>
		/// These values are the wParam of EM_SETCHARFORMAT and choose which text receives the
		/// format: the selection, or the word at the selection.
		/// </summary>
		internal const int SCF_SELECTION=0x0001;
		internal const int SCF_WORD=0x0002;

		/// <summary>
		/// The CFM_ bits go in CHARFORMAT dwMask and say which fields are valid. The CFE_ bits
		/// below go in dwEffects and carry the on/off value. To turn bold off, set CFM_BOLD in the
		/// mask and leave CFE_BOLD clear in the effects.
		/// </summary>
		internal const uint CFM_BOLD       =           0x00000001;
		internal const uint CFM_ITALIC     =           0x00000002;
		internal const uint CFM_UNDERLINE  =           0x00000004;
		internal const uint CFM_STRIKEOUT  =           0x00000008;
		internal const uint CFM_PROTECTED  =           0x00000010;
		internal const uint CFM_SIZE       =           0x80000000;
		internal const uint CFM_COLOR      =           0x40000000;
		internal const uint CFM_FACE       =           0x20000000;
		internal const uint CFM_OFFSET     =           0x10000000;
		internal const uint CFM_CHARSET    =           0x08000000;
		internal const int CFE_BOLD        =             0x0001;
		internal const int CFE_ITALIC      =          0x0002;
		internal const int CFE_UNDERLINE   =          0x0004;
		internal const int CFE_STRIKEOUT   =          0x0008;
		internal const int CFE_PROTECTED   =          0x0010;
		/// <summary>
		/// The SF_ values form the wParam of EM_STREAMIN and EM_STREAMOUT. SF_UTEXT is 16 + 1 = 17,
		/// meaning plain text as UTF-16.
		/// </summary>
		internal const int SF_TEXT          =                   1;
		internal const int SF_RTF           =                                          2;
		internal const int SF_UNICODE       =                                         16;
		internal const int SF_UTEXT         =                           SF_UNICODE + SF_TEXT;
		/* Flag for NT's UNICODE PlainText */
		internal const int SFF_PWI          =                           0x00000800;
		/// <summary>
		/// SF_PWI is 0x10000 + 0x800 + 2 = 0x10802 (67586). The SF_RTF bit is therefore also set
		/// inside it.
		/// </summary>
		internal const int SF_PWI           =                           0x00010000 + SFF_PWI + SF_RTF;

		/// <summary>
		/// The standard edit-control messages use absolute numbers below WM_USER, not offsets.
		/// These include EM_SCROLLCARET, EM_SETMODIFY, EM_POSFROMCHAR, EM_CHARFROMPOS,
		/// EM_LINEFROMCHAR and EM_REPLACESEL.
		/// </summary>
		internal const int EM_SCROLLCARET   =         183;
		internal const int EM_INSERTLINKS	=	WM_USER+333;
		internal const int EM_SETMODIFY     =         185;
		internal const int EM_POSFROMCHAR   =         214;
		internal const int EM_CHARFROMPOS   =         215;
		internal const int EM_LINEFROMCHAR  =         201;
		/// <summary>
		/// The WM_USER+200 to +302 block is the control's extended message set. Get and set pairs
		/// mostly sit on adjacent numbers.
		/// </summary>
		internal const int EM_OUTLINE                 =        WM_USER+200;
		internal const int EM_GETSCROLLPOS            =        WM_USER+201;
		internal const int EM_SETSCROLLPOS            =        WM_USER+202;
		internal const int EM_SETFONTSIZE             =        WM_USER+203;
		internal const int EM_REPLACESEL              =        194;
		internal const int EM_SELECT                  =        WM_USER+204;
		internal const int EM_SPACE                   =        WM_USER+205;
		internal const int EM_SELECTALL               =        WM_USER+206;
		internal const int EM_SELECTTAP               =        WM_USER+207;
		internal const int EM_SELECTYIELD             =        WM_USER+208;
		internal const int EM_GETSELECTBOUNDS         =        WM_USER+209;
		internal const int EM_SELECTED                =        WM_USER+210;
		internal const int EM_GETSTYLE                =        WM_USER+212;
		internal const int EM_SETSTYLE                =        WM_USER+213;
		internal const int EM_SELECTSHOW              =        WM_USER+214;
		internal const int EM_FINDSTRING              =        WM_USER+215;
		internal const int EM_FINDNEXTSTRING          =        WM_USER+216;
		internal const int EM_REPLACESTRING           =        WM_USER+217;
		internal const int EM_REPLACEALLSTRING        =        WM_USER+218;
		internal const int EM_CASE                    =        WM_USER+219;
		internal const int EM_INSERTASCII             =        WM_USER+220;
		internal const int EM_PAGEBREAK               =        WM_USER+222;
		/// <summary>
		/// Messages marked pocketpc in this block keep that mark as it stands.
		/// </summary>
		internal const int EM_GETDRAWBORDER           =        WM_USER+223; /*[pocketpc]*/
		internal const int EM_SETDRAWBORDER           =        WM_USER+224; /*[pocketpc]*/
		internal const int EM_GETLINEHEIGHT           =        WM_USER+225; /*[pocketpc]*/
		internal const int EM_SETLINEHEIGHT           =        WM_USER+226; /*[pocketpc]*/
		internal const int EM_GETWRAPMODE             =        WM_USER+227; /*[pocketpc]*/
		internal const int EM_SETWRAPWIDTH            =        WM_USER+228; /*[pocketpc]*/
		internal const int EM_GETDEFAULTFONT          =        WM_USER+229; /*[pocketpc]*/
		internal const int EM_SETDEFAULTFONT          =        WM_USER+230; /*[pocketpc]*/
		internal const int EM_GETCOLOR                =        WM_USER+231; /*[pocketpc]*/
		internal const int EM_SETCOLOR                =        WM_USER+232; /*[pocketpc]*/
		internal const int EM_DRAWHANDLEHIT           =        WM_USER+233; /*[pocketpc]*/
		internal const int EM_UNDOEVENT               =        WM_USER+234; /*pocketpc */
		internal const int EM_REDOEVENT               =        WM_USER+235; /*pocketpc */
		internal const int EM_GETFINDREC              =        WM_USER+236; /*pocketpc */
		internal const int EM_SETFINDCURSOR           =        WM_USER+237; /*pocketpc */
		
		internal const int EM_ZOOM                    =        WM_USER+238;
		internal const int EM_CONVERT                 =        WM_USER+239;
		internal const int EM_GETPEN                  =        WM_USER+240;
		internal const int EM_SETPEN                  =        WM_USER+241;
		internal const int EM_PEN                     =        WM_USER+242;
		internal const int EM_SMARTINK                =        WM_USER+243;
		internal const int EM_WRITINGINK              =        WM_USER+244;
		internal const int EM_DRAWINGINK              =        WM_USER+245;
		
		internal const int EM_CANREDO                 =        WM_USER+246;
		internal const int EM_FLUSH                   =        WM_USER+247;
		internal const int EM_QUIT                    =        WM_USER+248;
		internal const int EM_GETSELECTFINDSTRING     =        WM_USER+249;
		internal const int EM_TYPINGVIEW              =        WM_USER+250;
		internal const int EM_WRITINGVIEW             =        WM_USER+251;
		internal const int EM_DRAWINGVIEW             =        WM_USER+252;
		internal const int EM_OUTLINEVIEW             =        WM_USER+253;
		internal const int EM_GETVIEW                 =        WM_USER+254;
		internal const int EM_GETOUTLINEVIEWLEVEL     =        WM_USER+255;
		internal const int EM_SETOUTLINEVIEWLEVEL     =        WM_USER+256;
		internal const int EM_OUTLINESELECT           =        WM_USER+257;			
		internal const int EM_GETFAREAST              =        WM_USER+258;
		internal const int EM_SETFAREAST              =        WM_USER+259;
		internal const int EM_JOINSELECTION           =        WM_USER+260;
		internal const int EM_REVERTSELECTION         =        WM_USER+261;
		internal const int EM_SETRECOGINITIONSTRING   =        WM_USER+262;
		internal const int EM_EXTVSCROLL              =        WM_USER+263;
		internal const int EM_TEXTSELECTED            =        WM_USER+264;
		internal const int EM_FLUSHIME		          =        WM_USER+265;
		internal const int EM_IMECLEAR                =        WM_USER+266;
		internal const int EM_SELECTMODE              =        WM_USER+267;
		
		internal const int EM_GETZOOM                 =        WM_USER+268;
		internal const int EM_ISEMPTY                 =        WM_USER+269;
		internal const int EM_GETHEAPHANDLE           =        WM_USER+270;
		internal const int EM_SETHEAPHANDLE           =        WM_USER+271;
		internal const int EM_SETHEAPMAXSIZE          =        WM_USER+272;
		internal const int EM_FREEUNDO                =        WM_USER+273;
		internal const int EM_GETFILENAME             =        WM_USER+274;
		/// <summary>
		/// EM_GETMODIFY is an absolute edit message, 184, placed one below EM_SETMODIFY (185). It
		/// is not a WM_USER offset like its neighbours.
		/// </summary>
		internal const int EM_GETMODIFY               =        184;
		internal const int EM_SETAUTOSCROLL           =        WM_USER+275;
		internal const int EM_GETAUTOSCROLL           =        WM_USER+276;
		internal const int EM_SETAUTOCAPS             =        WM_USER+277;
		internal const int EM_GETAUTOCAPS             =        WM_USER+278;
		internal const int EM_SETINKSMOOTHING=		WM_USER+279;
		internal const int EM_GETINKSMOOTHING=		WM_USER+280;
		/// <summary>
		/// These two messages convert between a color index and an RGB COLORREF.
		/// </summary>
		internal const int EM_COLOR_INDEX_TO_RGB	=	(WM_USER+281);
		internal const int EM_COLOR_RGB_TO_INDEX	=	(WM_USER+282);
		internal const int EM_PRINT               =      WM_USER+283;
		internal const int EM_INSERTWORDSPACE     =      WM_USER+285;
		internal const int EM_INSERTBLANKLINES    =      WM_USER+286;
		internal const int EM_SETSELTOALIGNTOP    =      WM_USER+299;
		internal const int EM_SETSELTOALIGNBOTTOM =      WM_USER+300;
		internal const int EM_SETSELTOALIGNLEFT   =      WM_USER+301;
		internal const int EM_SETSELTOALIGNRIGHT  =      WM_USER+302;

		/// <summary>
		/// The WM_USER+50 to +81 block uses the rich edit message numbers. Their wParam and lParam
		/// follow the rich edit conventions, such as CHARFORMAT for EM_SETCHARFORMAT.
		/// </summary>
		internal const int EM_CANPASTE               =   WM_USER+50          ;
		internal const int EM_DISPLAYBAND            =   WM_USER+51          ;
		internal const int EM_EXGETSEL               =   WM_USER+52          ;
		internal const int EM_EXLIMITTEXT            =   WM_USER+53          ;
		internal const int EM_EXLINEFROMCHAR         =   WM_USER+54          ;
		internal const int EM_EXSETSEL               =   WM_USER+55          ;
		internal const int EM_FINDTEXT               =   WM_USER+56          ;
		internal const int EM_FORMATRANGE            =   WM_USER+57          ;
		internal const int EM_GETCHARFORMAT          =   WM_USER+58          ;
		internal const int EM_GETEVENTMASK           =   WM_USER+59          ;
		internal const int EM_GETOLEINTERFACE        =   WM_USER+60          ;
		internal const int EM_GETPARAFORMAT          =   WM_USER+61          ;
		internal const int EM_GETSELTEXT             =   WM_USER+62          ;
		internal const int EM_HIDESELECTION          =   WM_USER+63          ;
		internal const int EM_PASTESPECIAL           =   WM_USER+64          ;
		internal const int EM_REQUESTRESIZE          =   WM_USER+65          ;
		internal const int EM_SELECTIONTYPE          =   WM_USER+66          ;
		internal const int EM_SETBKGNDCOLOR          =   WM_USER+67          ;
		internal const int EM_SETCHARFORMAT          =   WM_USER+68          ;
		internal const int EM_SETEVENTMASK           =   WM_USER+69          ;
		internal const int EM_SETOLECALLBACK         =   WM_USER+70          ;
		internal const int EM_SETPARAFORMAT          =   WM_USER+71          ;
		internal const int EM_SETTARGETDEVICE        =   WM_USER+72          ;
		internal const int EM_STREAMIN               =   WM_USER+73          ;
		internal const int EM_STREAMOUT              =   WM_USER+74          ;
		internal const int EM_GETTEXTRANGE           =   WM_USER+75          ;
		internal const int EM_FINDWORDBREAK          =   WM_USER+76          ;
		internal const int EM_SETOPTIONS             =   WM_USER+77          ;
		internal const int EM_GETOPTIONS             =   WM_USER+78          ;
		internal const int EM_FINDTEXTEX             =   WM_USER+79          ;
		internal const int EM_GETWORDBREAKPROCEX     =   WM_USER+80          ;
		internal const int EM_SETWORDBREAKPROCEX     =   WM_USER+81          ;
		/// <summary>
		/// EM_GETSEL (0xB0) and EM_SETSEL (0xB1) are the standard edit-control selection messages
		/// and take character positions.
		/// </summary>
		internal const int EM_GETSEL                 =   176                 ;
		internal const int EM_SETSEL                 =   177                 ;
		#endregion
		#region Structs
		/// <summary>
		/// This is the common header at the start of every WM_NOTIFY lParam. The field order must
		/// match the native layout, or values read from the pointer will land in the wrong fields.
		/// </summary>
		internal struct NMHDR
		{
			internal IntPtr hwndFrom;
			internal uint idFrom;
			internal uint code;
		}
		/// <summary>
		/// The first three fields repeat the NMHDR layout, so the same pointer can be read as
		/// either struct. Here idFrom and code are typed int instead of uint.
		/// </summary>
		internal struct ENLINK
		{
				
			/// <summary>
			/// Same position and meaning as NMHDR.hwndFrom, the handle of the control that sent the
			/// notification.
			/// </summary>
			internal IntPtr hwndFrom;
			internal int idFrom;			// Control id
			internal int code;			// Notification code
			/// <summary>
			/// These are native string pointers, not managed strings. The text has to be read with
			/// Marshal, for example with PtrToStringUni, while the notification is still being
			/// handled.
			/// </summary>
			internal IntPtr szTarget;			// Target string
			internal IntPtr szData;   
		}
		#endregion
		/// <summary>
		/// This must run before a common control window is created, or its class may not be
		/// registered.
		/// </summary>
		[DllImport("commctrl.dll")]
		internal static extern void InitCommonControls();
		/// <summary>
		/// This loads inkx.dll and runs its initialization. It must happen before a window of the
		/// ink control class is created.
		/// </summary>
		[DllImport("inkx.dll")]
		internal static extern void InitInkX();
		
		/// <summary>
		/// The byte array must hold a complete LOGFONT in native layout. The returned font handle
		/// is zero on failure, and can be sent to a control with WM_SETFONT.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern IntPtr CreateFontIndirect( byte[] lf );
		/// <summary>
		/// Returns a device context for the whole window, including its non-client area.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern IntPtr GetWindowDC( IntPtr hWnd );
		/// <summary>
		/// In Win32, iBkMode is 1 for TRANSPARENT or 2 for OPAQUE. The previous mode is returned.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern int SetBkMode( IntPtr hdc, int iBkMode );
		/// <summary>
		/// Colors are COLORREF values laid out as 0x00BBGGRR, so pure red is 0x000000FF. The
		/// previous color is returned.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern int SetBkColor( IntPtr hdc, int crColor );
		[DllImport("coredll.dll")]
		internal static extern int SetTextColor( IntPtr hdc, int crColor );
		/// <summary>
		/// On failure this returns INVALID_HANDLE_VALUE (-1), not IntPtr.Zero, so a result check
		/// must compare against -1.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern IntPtr CreateFile(string lpFileName,  uint dwDesiredAccess,
                           uint dwShareMode,  IntPtr lpSecurityAttributes,   uint dwCreationDispostion,  uint dwFlagsAndAttributes,  IntPtr hTemplateFile);
		/// <summary>
		/// When lpFileSizeHigh is IntPtr.Zero, only the low 32 bits of the size come back. A
		/// failure reads as -1 in this int return type.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern int GetFileSize(  IntPtr hFile, IntPtr lpFileSizeHigh	);
		/// <summary>
		/// This binds to SendMessageW, the UTF-16 entry point. The lParam is passed as a byte
		/// buffer, which suits messages that fill or read a caller-sized buffer, such as IM_GETDATA
		/// after IM_GETDATALEN.
		/// </summary>
		[DllImport("coredll.dll", EntryPoint="SendMessageW")]
		internal static extern IntPtr SendMessage( IntPtr hWnd, int msg, int wParam,
			ref byte[] bbyte );
		/// <summary>
		/// Initializes richink.dll. Like the other init calls, it runs before the RichInk control
		/// is created.
		/// </summary>
		[DllImport("richink.dll")]
		internal static extern void InitRichInkDLL();
		/// <summary>
		/// Adjusts the display counter by +1 or -1 and returns the new count. The cursor is visible
		/// while that count is zero or more.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern int	ShowCursor(bool bShow);
		/// <summary>
		/// Returns the handle of the window that had focus before the call.
		/// </summary>
		[DllImport("coredll.dll")]
		internal static extern IntPtr SetFocus(IntPtr hWnd);
	}
}
