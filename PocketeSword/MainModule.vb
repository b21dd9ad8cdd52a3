Option Explicit On
Option Strict On

Imports System.Data.SqlServerCe
Imports System.Text

Partial Module MainModule

    'Win32 API declarations
    Public Const WM_SETFOCUS As Integer = &H7
    ''' <summary>
    ''' Standard Win32 and Windows CE message numbers sent through SendMessage. WM_KEYDOWN, WM_KEYUP
    ''' and WM_CHAR are consecutive (&amp;H100 to &amp;H102), as are the clipboard edit messages
    ''' WM_CUT through WM_UNDO (&amp;H300 to &amp;H304).
    ''' </summary>
    Public Const WM_KEYDOWN As Integer = &H100
    Public Const WM_KEYUP As Integer = &H101
    Public Const WM_CHAR As Integer = &H102
    Public Const WM_VSCROLL As Integer = &H115
    Public Const WM_CUT As Integer = &H300
    Public Const WM_COPY As Integer = &H301
    Public Const WM_PASTE As Integer = &H302
    Public Const WM_CLEAR As Integer = &H303
    Public Const WM_UNDO As Integer = &H304
    Public Const WM_HOTKEY As Integer = &H312
    ''' <summary>
    ''' WM_USER starts the range of control-private messages, so DTM_ISSELECTION works out to
    ''' &amp;H400 + 112 = &amp;H470 (1136).
    ''' </summary>
    Public Const WM_USER As Integer = &H400
    ''' <summary>
    ''' Clipboard format 13 means null-terminated UTF-16 text, which matches the wide-character
    ''' SendMessageW and .NET strings.
    ''' </summary>
    Public Const CF_UNICODETEXT As Integer = 13
    Public Const DTM_ISSELECTION As Integer = WM_USER + 112
    Public Const GW_CHILD As Integer = 5
    ''' <summary>
    ''' EM_GETSEL and EM_SCROLL are edit-control messages. SB_PAGEDOWN and SB_PAGEUP are the wParam
    ''' codes that make EM_SCROLL or WM_VSCROLL move by one page.
    ''' </summary>
    Public Const EM_GETSEL As Integer = &HB0
    Public Const EM_SCROLL As Integer = &HB5
    Public Const SB_PAGEDOWN As Integer = 3
    Public Const SB_PAGEUP As Integer = 2
    ''' <summary>
    ''' A zero modifier mask tells RegisterHotKey that no Alt, Ctrl or Shift key is needed with the
    ''' virtual key.
    ''' </summary>
    Public Const MOD_NULL As Integer = &H0
    Private Const GMEM_FIXED As Integer = &H0
    Private Const LMEM_ZEROINIT As Integer = &H40
    ''' <summary>
    ''' LMEM_FIXED is zero, so OR-ing it with LMEM_ZEROINIT (&amp;H40) leaves &amp;H40, which is why
    ''' LPTR and LMEM_ZEROINIT share a value.
    ''' </summary>
    Private Const LPTR As Integer = &H40  ' Combines LMEM_FIXED & LMEM_ZEROINIT

    ''' <summary>
    ''' Platform-invoke entry points in coredll, the Windows CE system library that holds the
    ''' user-interface, clipboard and memory functions.
    ''' </summary>
    Public Declare Function GetCapture Lib "coredll" () As IntPtr
    Public Declare Function FindWindow Lib "coredll.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Public Declare Function GetWindow Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal uCmd As Integer) As IntPtr
    Public Declare Function SetForegroundWindow Lib "coredll.dll" (ByVal hWnd As IntPtr) As Boolean
    Public Declare Function SetWindowPos Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal pos As SetWindowPosZOrder, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) As Boolean
    ''' <summary>
    ''' Bound to the wide "W" export. wParam and lParam are declared as Integer, so any pointer
    ''' argument must be passed as a 32-bit number.
    ''' </summary>
    Public Declare Function SendMessage Lib "coredll.dll" Alias "SendMessageW" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
    ''' <summary>
    ''' RegisterHotKey returns nonzero on success. The same hWnd and id pair must later be given to
    ''' UnregisterHotKey to release the key.
    ''' </summary>
    Public Declare Function RegisterHotKey Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Integer
    Public Declare Function UnregisterHotKey Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal id As Integer) As Integer
    ''' <summary>
    ''' The clipboard calls follow the usual Win32 order: OpenClipboard, then EmptyClipboard before
    ''' SetClipboardData, then CloseClipboard once the data has been read or written.
    ''' </summary>
    Public Declare Function OpenClipboard Lib "coredll.dll" (ByVal hWndNewOwner As IntPtr) As Boolean
    Public Declare Function CloseClipboard Lib "coredll.dll" () As Boolean
    Public Declare Function EmptyClipboard Lib "coredll.dll" () As Boolean
    Public Declare Function GetClipboardData Lib "coredll.dll" (ByVal uFormat As Integer) As IntPtr
    Public Declare Function SetClipboardData Lib "coredll.dll" (ByVal uFormat As Integer, ByVal hMem As IntPtr) As IntPtr
    ''' <summary>
    ''' With LPTR, LocalAlloc returns a zero-filled fixed block whose handle is also its address,
    ''' the kind of memory SetClipboardData can take.
    ''' </summary>
    Public Declare Function LocalAlloc Lib "coredll.dll" (ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
    ''' <summary>
    ''' These functions come from the application's own native DLLs. Passing a StringBuilder
    ''' marshals it as a writable character buffer that the native side can fill.
    ''' </summary>
    Public Declare Function EnumerateFonts Lib "Message.dll" (ByVal hWnd As IntPtr, ByVal sbFonts As StringBuilder) As Integer
    Public Declare Function IsSelected Lib "WM5Select.dll" (ByVal hWnd As IntPtr) As Boolean
    Public Declare Function SelectionToClipboard Lib "WM5Select.dll" (ByVal hWnd As IntPtr) As Integer

    Public g_bVGA As Boolean
    Public hMainWnd As IntPtr
    Public g_nResScaler As Integer = 1

    ''' <summary>
    ''' Shared form references used across the program. FormPopup and FormPopup2 are both PopupForm,
    ''' so two popup instances can exist at the same time.
    ''' </summary>
    Public FormMain As MainForm
    Public FormBookmarks As BookmarksForm
    Public FormCompare As CompareForm
    Public FormBible As BibleForm
    Public FormBlanks As BlanksForm
    Public FormDevotional As DevotionalForm
    Public FormFont As FontForm
    Public FormFormat As FormatForm
    Public FormHighlight As HighlightForm
    Public FormLookup As LookupForm
    Public FormLetter As LetterForm
    Public FormMemorize As MemorizeForm
    Public FormMemory As MemoryForm
    Public FormPopup As PopupForm
    Public FormPopup2 As PopupForm
    Public FormPosition As PositionForm
    Public FormPrayer As PrayerForm
    Public FormReading As ReadingForm
    Public FormReference As ReferenceForm
    Public FormRequest As RequestForm
    Public FormResource As ResourceForm
    Public FormReview As ReviewForm
    Public FormSearch As SearchForm
    Public FormVerseNote As VerseNoteForm
    Public FormWizard As WizardForm

    Public Books As BooksCollection
    ''' <summary>
    ''' SearchList and RabbitTrail are two separate SearchesCollection variables declared on a
    ''' single line.
    ''' </summary>
    Public SearchList, RabbitTrail As SearchesCollection
    Public Highlights As HighlightsCollection
    Public VerseNotes As VerseNotesCollection
    Public Memorize As MemoryCollection
    Public MemoryTestVerse As MemoryClass
    Public WordOccurrences As WordsCollection

    ''' <summary>
    ''' The database helpers below build their SQL CE connection strings from these filename
    ''' globals, so the matching filename must be set before any of them is called.
    ''' </summary>
    Public g_sAppPath As String = ""

    Public g_sConfigPath As String = ""
    Public g_sResourcePath As String = ""
    Public g_sBookmarkFilename As String = ""
    Public g_sHighlightFilename As String = ""
    Public g_sVerseNoteFilename As String = ""
    Public g_sPrayerFilename As String = ""
    Public g_sReadingFilename As String = ""
    Public g_sMemoryFilename As String = ""
    ''' <summary>
    ''' The notes folder defaults to the Personal special folder and is the only path here that is
    ''' not empty at startup.
    ''' </summary>
    Public g_sNotesPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Public g_sNoteFilename As String = ""

    Public g_sBibleKey As String = ""
    Public g_sTranslation As String = ""
    Public g_sParallel1 As String = ""
    ''' <summary>
    ''' The second, third and fourth parallel translations start as the literal text "(None)", while
    ''' the first starts empty.
    ''' </summary>
    Public g_sParallel2 As String = "(None)"
    Public g_sParallel3 As String = "(None)"
    Public g_sParallel4 As String = "(None)"
    Public g_sCommentaryKey As String = ""
    Public g_sDictionaryKey As String = ""
    Public g_sDevotionalKey As String = ""
    Public g_sPopupBibleKey As String = ""
    Public g_sPopupStrongKey As String = ""
    Public g_sReadingBibleKey As String = ""
    Public g_sBookmarkCollectionKey As String = ""

    Public g_sBookKey As String = ""
    Public g_nBookID As Integer = 0
    Public g_nChapter As Integer = 0
    Public g_nVerse As Integer = 0
    Public g_bHasStrongs As Boolean = False
    Public g_sCurrentWord As String = ""
    Public g_sCurrentStrong As String = ""
    ''' <summary>
    ''' The current reference starts at "Joh 3:16" rather than empty, so a valid reference exists
    ''' before the user navigates anywhere.
    ''' </summary>
    Public g_sCurrentReference As String = "Joh 3:16"
    Public g_sPopupReference As String = ""
    Public g_sCurrentTopic As String = ""
    Public g_sTopicsFilter As String = ""
    Public g_nCurrentMonth As Integer = 0
    Public g_bGotoFormLoaded As Boolean = False

    ''' <summary>
    ''' These arrays stay Nothing until they are assigned, so code reading them must check for
    ''' Nothing first.
    ''' </summary>
    Public g_sSearchWords() As String

    Public g_bStrongSearchWords() As Boolean

    Public g_bDisplaySIP As Boolean = False
    Public g_bEnableSIP As Boolean = False

    Public g_bPartialSearch As Boolean = False

    Public g_sBaseFont As String = ""

    Public g_sDefaultFont As String = "Tahoma"

    Public g_sGreekFont As String = "Galatia SIL"
    Public g_sHebrewFont As String = "Ezra SIL"
    Public g_sLatinFont As String = "Doulos SIL"

    Public g_sChineseFont As String = "PMingLiU"
    Public g_sCyrillicFont As String = "Tahoma"
    Public g_sKoreanFont As String = "GulimChe"
    Public g_sThaiFont As String = "Cordia New"

    Public g_nHtmlTextSize As Integer = 2

    Public g_bClearType As Boolean = True

    ''' <summary>
    ''' Opens a complete HTML page and its body. It defines the styles used for titles, verse
    ''' numbers, Greek, Hebrew and Latin text, nine background highlight classes and five indent
    ''' levels in steps of 1/8 inch (indent3 is 3 × .125 = .375in). Generated content, such as the
    ''' links from BuildReferenceLink and BuildStrongLink, goes after it, and HtmlStopCodes closes
    ''' the page.
    ''' </summary>
    Public Const HtmlStartCodes As String = "<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">"
    Public Const HtmlStopCodes As String = "</body></html>"
    ''' <summary>
    ''' Opens an RTF document whose font table holds a single font, f0.
    ''' </summary>
    Public Const RtfFontCodes As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fprq0\fcharset0 Tahoma;}}"
    ''' <summary>
    ''' In an RTF color table the first entry is empty and means the automatic color, so \cf1
    ''' selects the first listed RGB color.
    ''' </summary>
    Public Const RtfColorCodes As String = "{\colortbl;\red0\green0\blue0;\red0\green0\blue255;\red0\green255\blue255;\red0\green255\blue0;\red255\green0\blue255;\red255\green0\blue0;\red255\green255\blue0;\red255\green255\blue255;\red0\green0\blue128;\red0\green128\blue128;\red0\green128\blue0;\red128\green0\blue128;\red128\green0\blue0;\red128\green128\blue0;\red128\green128\blue128;\red192\green192\blue192;}"
    ''' <summary>
    ''' Equals RtfFontCodes plus RtfColorCodes plus one empty plain paragraph and the final closing
    ''' brace, giving a whole empty document. \fs16 is in half-points, so the size is 8pt, the same
    ''' as the HTML body.
    ''' </summary>
    Public Const RtfNewFileCodes As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fprq0\fcharset0 Tahoma;}}{\colortbl;\red0\green0\blue0;\red0\green0\blue255;\red0\green255\blue255;\red0\green255\blue0;\red255\green0\blue255;\red255\green0\blue0;\red255\green255\blue0;\red255\green255\blue255;\red0\green0\blue128;\red0\green128\blue128;\red0\green128\blue0;\red128\green0\blue128;\red128\green0\blue0;\red128\green128\blue0;\red128\green128\blue128;\red192\green192\blue192;}{\pard\plain\f0\cf0\fs16  }}"

    Public g_PopupType As PopupTypes
    Public g_PopupParent As PopupParents
    Public g_SearchType As SearchTypes

    ''' <summary>
    ''' Inserts a bookmark into the Bookmarks table of g_sBookmarkFilename and returns its new
    ''' identity value, or 0 if the insert fails.
    ''' </summary>
    Public Function AddBookmark(ByVal sReference As String, ByVal nCollectionID As Integer) As Integer

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String
        Dim nId As Integer
        Dim decID As Decimal

        ' The wait cursor is shown for the whole database round trip and is reset to the default
        ' only after cleanup finishes.
        Cursor.Current = Cursors.WaitCursor

        Dim sConn As String = "Persist Security Info=False; Data Source=" & g_sBookmarkFilename & ""

        Try
' Each pass opens a fresh connection. When SqlCeExceptionTryAgain approves a retry, the Catch
' block closes the old connection before jumping back here.
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            ' Doubling single quotes keeps the reference as one SQL string literal. For example,
            ' O'Neil becomes 'O''Neil'. The collection ID is inserted as a bare number.
            sSQL = "INSERT INTO Bookmarks (Reference, CollectionID) VALUES ('" & Replace(sReference, "'", "''") & "', " & CStr(nCollectionID) & ")"
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
            ' The command is reused on the same open connection. SELECT @@IDENTITY returns the
            ' identity created by the INSERT just run, and SQL CE returns it as a Decimal.
            cm.CommandText = "SELECT @@IDENTITY"
            decID = CType(cm.ExecuteScalar(), Decimal)
            ' The identity is a whole number, so Convert.ToInt32 turns a value such as 17D into 17
            ' with no rounding effect.
            nId = Convert.ToInt32(decID)
        Catch ex As Exception
            ' Among the helpers shown here, only AddBookmark calls SqlCeExceptionHandling, and it
            ' does so before deciding whether to retry.
            SqlCeExceptionHandling(ex)
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
            ' If no retry happens, the user sees the filename in an error message and the method
            ' returns 0, which callers can treat as "no bookmark created".
            MessageBox.Show("Error populating '" & g_sBookmarkFilename & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            nId = 0
        Finally
            ' Finally always closes the connection. Disposal of both objects follows after the Try
            ' block.
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        Cursor.Current = Cursors.Default

        Return nId

    End Function

    ''' <summary>
    ''' Inserts a new row into the Collections table, holding only its title. No ID is returned, so
    ''' callers must query for it if they need it.
    ''' </summary>
    Public Sub AddBookmarkCollection(ByVal sTitle As String)

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String

        Cursor.Current = Cursors.WaitCursor

        Dim sConn As String = "Persist Security Info=False; Data Source=" & g_sBookmarkFilename & ""

        Try
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            ' String.Replace is an instance call, so a Nothing title raises an exception inside
            ' the Try and goes down the Catch path. AddBookmark's Replace function instead treats
            ' Nothing as empty.
            sSQL = "INSERT INTO Collections (Title) VALUES ('" & sTitle.Replace("'", "''") & "')"
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
        Catch ex As Exception
            ' Unlike AddBookmark, this Catch block calls SqlCeExceptionTryAgain directly, with no
            ' SqlCeExceptionHandling call first.
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
            MessageBox.Show("Error populating '" & g_sBookmarkFilename & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Inserts a highlight row keyed by book, chapter and verse into g_sHighlightFilename. It
    ''' always inserts and never checks for an existing row for the same verse.
    ''' </summary>
    Public Sub AddHighlight(ByVal nBook As Integer, ByVal nChapter As Integer, ByVal nVerse As Integer, ByVal sColor As String)

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String

        Cursor.Current = Cursors.WaitCursor

        Dim sConn As String = "Persist Security Info=False; Data Source=" & g_sHighlightFilename & ""

        Try
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            ' Book 43, chapter 3, verse 16 with color "yellow" produces VALUES (43, 3, 16,
            ' 'yellow'). Only the color is quoted.
            sSQL = "INSERT INTO Bible (Book, Chapter, Verse, Highlight) VALUES (" & CStr(nBook) & ", " & CStr(nChapter) & ", " & CStr(nVerse) & ", '" & Replace(sColor, "'", "''") & "')"
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
        Catch ex As Exception
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
            MessageBox.Show("Error populating '" & g_sHighlightFilename & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds a verse to the Memorize table in g_sMemoryFilename, together with its translation,
    ''' category, review frequency and start date.
    ''' </summary>
    Public Sub AddMemoryVerse(ByVal sReference As String, ByVal sTranslation As String, ByVal sCategory As String, ByVal nFrequency As Integer, ByVal dateStart As Date)

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String

        Cursor.Current = Cursors.WaitCursor

        Dim sConn As String = "Persist Security Info=False; Data Source=" & g_sMemoryFilename & ""

        Try
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            ' The "yyyy-M-d" format does not pad the month or day, so month 3 day 7 is written as
            ' yyyy-3-7 inside quotes. Code that reads the Start column must accept that form.
            sSQL = "INSERT INTO Memorize (Reference, Translation, Category, Frequency, Start) VALUES ('" & Replace(sReference, "'", "''") & "', '" & Replace(sTranslation, "'", "''") & "', '" & Replace(sCategory, "'", "''") & "', " & CStr(nFrequency) & ", '" & dateStart.ToString("yyyy-M-d") & "')"
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
        Catch ex As Exception
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
            MessageBox.Show("Error populating '" & g_sMemoryFilename & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Inserts a prayer request into g_sPrayerFilename. A Nothing title or request raises inside
    ''' the Try, because both go through String.Replace.
    ''' </summary>
    Public Sub AddPrayerRequest(ByVal sTitle As String, ByVal nType As Integer, ByVal nFrequency As Integer, ByVal dateStart As Date, ByVal sRequest As String)

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String

        Cursor.Current = Cursors.WaitCursor

        Dim sConn As String = "Persist Security Info=False; Data Source=" & g_sPrayerFilename & ""

        Try
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            ' Type and Frequency are written as bare integers, and Start uses the same unpadded
            ' "yyyy-M-d" format as AddMemoryVerse.
            sSQL = "INSERT INTO Requests (Title, Type, Frequency, Start, Request) VALUES ('" & sTitle.Replace("'", "''") & "', " & CStr(nType) & ", " & CStr(nFrequency) & ", '" & dateStart.ToString("yyyy-M-d") & "', '" & sRequest.Replace("'", "''") & "')"
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
        Catch ex As Exception
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
            MessageBox.Show("Error populating '" & g_sPrayerFilename & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Inserts a note for one verse into g_sVerseNoteFilename, keyed by book, chapter and verse
    ''' just like highlights.
    ''' </summary>
    Public Sub AddVerseNote(ByVal nBook As Integer, ByVal nChapter As Integer, ByVal nVerse As Integer, ByVal sNote As String)

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String

        Cursor.Current = Cursors.WaitCursor

        ' This connection string holds only Data Source, without the "Persist Security Info=False"
        ' used by the other helpers.
        Dim sConn As String = "Data Source=" & g_sVerseNoteFilename

        Try
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            sSQL = "INSERT INTO Bible (Book, Chapter, Verse, Note) VALUES (" & CStr(nBook) & ", " & CStr(nChapter) & ", " & CStr(nVerse) & ", '" & sNote.Replace("'", "''") & "')"
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
        Catch ex As Exception
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
            MessageBox.Show("Error populating '" & g_sVerseNoteFilename & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Wraps the trimmed text in an anchor that uses the same text for both the target and the
    ''' visible label. Because of On Error Resume Next, a failure such as a Nothing argument skips
    ''' the Return, and the function yields Nothing.
    ''' </summary>
    Public Function BuildReferenceLink(ByVal sText As String) As String

        On Error Resume Next

        Return "<a href=""" & sText.Trim() & """>" & sText.Trim() & "</a>"

    End Function

    ''' <summary>
    ''' Scans the text one character at a time. Runs of digits and lowercase letters are collected
    ''' and emitted as Strong's links, and every other character is copied through unchanged. For
    ''' example, "1234 5678" with book 1 gives &lt;sup&gt;&lt;a href="H1234"&gt;1234&lt;/a&gt; &lt;a
    ''' href="H5678"&gt;5678&lt;/a&gt;&lt;/sup&gt;.
    ''' </summary>
    Public Function BuildStrongLink(ByVal sText As String, ByVal nBookID As Integer) As String

        Dim sbCode As New StringBuilder
        ' WM_USER (1024) is used here only as the StringBuilder's starting capacity. Longer output
        ' still grows normally.
        Dim sbNew As New StringBuilder(WM_USER)
        Dim nText As Integer
        Dim nLooper As Integer

        On Error Resume Next

        nText = sText.Length
        For nLooper = 1 To nText
            Dim sChar As String
            sChar = Mid(sText, nLooper, 1)
            ' And binds more tightly than Or, so the test reads "digit, or a character from a to
            ' z". Uppercase letters and punctuation end a run.
            If IsNumeric(sChar) Or sChar >= "a" And sChar <= "z" Then
                'reading a Strong's number
                sbCode.Append(sChar)
            Else
                'not reading a Strong's number
                If sbCode.Length > 0 Then
                    ' The book ID picks the prefix. IDs 1 to 39 link with "H" and any ID of 40 or
                    ' more links with "G", so book 40 is already Greek.
                    If nBookID < 40 Then
                        'Hebrew
                        sbNew.Append("<a href=""" & "H" & sbCode.ToString & """>" & sbCode.ToString & "</a>")
                    Else
                        'Greek
                        sbNew.Append("<a href=""" & "G" & sbCode.ToString & """>" & sbCode.ToString & "</a>")
                    End If
                    ' Clearing the buffer lets the next run start empty, so two numbers separated
                    ' by a space become two separate links.
                    sbCode.Remove(0, sbCode.Length)
                End If
                sbNew.Append(sChar)
            End If
        Next nLooper

        ' The loop flushes a run only when a non-run character follows, so a number at the very
        ' end of the text must be emitted here.
        If sbCode.Length > 0 Then
            If nBookID < 40 Then
                'Hebrew
                sbNew.Append("<a href=""" & "H" & sbCode.ToString & """>" & sbCode.ToString & "</a>")
            Else
                'Greek
                sbNew.Append("<a href=""" & "G" & sbCode.ToString & """>" & sbCode.ToString & "</a>")
            End If
        End If

        ' The whole result, including any plain characters copied through, is wrapped in a single
        ' superscript element.
        Return "<sup>" & sbNew.ToString & "</sup>"

    End Function

    ''' <summary>
    ''' Sets the Completed flag of one day in the Readings table of g_sReadingFilename. Unlike the
    ''' insert helpers, it shows no message when it fails.
    ''' </summary>
    Public Sub CompletedReading(ByVal nDay As Integer, ByVal bCompleted As Boolean)

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand()
        Dim sSQL As String

        ' The method returns quietly when no reading file is set, when the file does not exist, or
        ' when nDay is 0. These checks run before the cursor changes, so the cursor is left as it
        ' was.
        If g_sReadingFilename.Length = 0 Then
            Exit Sub
        End If
        If Not System.IO.File.Exists(g_sReadingFilename) Then
            Exit Sub
        End If
        If nDay = 0 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        Dim sConn As String = "Persist Security Info=False; Data Source=" & g_sReadingFilename & ""

        Try
retry:
            cn = New SqlCeConnection(sConn)
            cn.Open()
            ' Convert.ToByte turns True into 1 and False into 0, so day 5 marked done gives
            ' "UPDATE Readings SET Completed = 1 WHERE Day = 5". A day with no matching row
            ' changes nothing and raises no error.
            sSQL = "UPDATE Readings SET Completed = " & CStr(Convert.ToByte(bCompleted)) & " WHERE Day = " & CStr(nDay)
            cm = New SqlCeCommand(sSQL, cn)
            cm.ExecuteNonQuery()
        Catch ex As Exception
            ' Errors that are not retried are swallowed here, and the cleanup that follows still
            ' runs.
            If SqlCeExceptionTryAgain(ex) Then
                If Not cn Is Nothing Then cn.Close()
                GoTo retry
            End If
        Finally
            If Not cn Is Nothing Then
                cn.Close()
            End If
        End Try
        If Not cm Is Nothing Then
            cm.Dispose()
        End If
        If Not cn Is Nothing Then
            cn.Dispose()
        End If
        ' The cursor is restored only on the path that reached the database, matching the
        ' WaitCursor set just before the connection was built.
        Cursor.Current = Cursors.Default

    End Sub

End Module
