' Runs the main form's lifecycle and its navigation controls. On load it shows a splash form,
' copies an embedded image to disk if it is missing, and builds the settings and data collections.
' It then makes sure each feature's data file exists, enables the matching toolbar or menu item
' only if that file exists, and moves to the current reference. Activation registers hotkeys and
' deactivation unregisters them; deactivation and closing both hide the input-panel button window,
' and closing also saves settings and disposes every secondary form that was created. The combo
' box and lookup handlers rebuild the HTML in the viewers from shared globals (book, chapter,
' verse, translation), with m_bSkip silencing some handlers while code fills the boxes itself.
' Every handler uses On Error Resume Next, so a failing statement is skipped and the rest of the
' sequence still runs.
Option Strict Off
Option Explicit On

#Region "Imports statements"

Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.ComponentModel
Imports System.IO

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Form Event Handlers"

    ' **********************************************************************************
    '   Sub:  MainForm_Activated
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        ' Paired with UnregisterHotKeys in MainForm_Deactivate, so the hotkeys are held only while
        ' this form is the active one.
        HotKeyHandler.RegisterHotKeys()
        DisplaySIP(g_bDisplaySIP)
        ' The input panel's Enabled state is applied only when the panel is displayed; when
        ' g_bDisplaySIP is False, Enabled is left as it was.
        If g_bDisplaySIP Then InputPanel1.Enabled = g_bEnableSIP
    End Sub

    ' **********************************************************************************
    '   Sub:  MainForm_Closing
    '   Date: 6/16/2007
    ' **********************************************************************************
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Errors are skipped, so a failure while saving settings or disposing one form does not
        ' stop the remaining disposals.
        On Error Resume Next
        ' Settings are saved before any secondary form is disposed.
        SaveConfigSettings()
        ' Secondary forms are created only on first use (as FormLookup is in
        ' ButtonReference_Click), so the Nothing checks skip forms that were never opened.
        If Not FormBible Is Nothing Then FormBible.Dispose()
        If Not FormBlanks Is Nothing Then FormBlanks.Dispose()
        If Not FormBookmarks Is Nothing Then FormBookmarks.Dispose()
        If Not FormDevotional Is Nothing Then FormDevotional.Dispose()
        If Not FormFont Is Nothing Then FormFont.Dispose()
        If Not FormFormat Is Nothing Then FormFormat.Dispose()
        If Not FormHighlight Is Nothing Then FormHighlight.Dispose()
        If Not FormLetter Is Nothing Then FormLetter.Dispose()
        If Not FormLookup Is Nothing Then FormLookup.Dispose()
        If Not FormMemorize Is Nothing Then FormMemorize.Dispose()
        If Not FormMemory Is Nothing Then FormMemory.Dispose()
        If Not FormPopup Is Nothing Then FormPopup.Dispose()
        If Not FormPopup2 Is Nothing Then FormPopup2.Dispose()
        If Not FormPosition Is Nothing Then FormPosition.Dispose()
        If Not FormPrayer Is Nothing Then FormPrayer.Dispose()
        If Not FormReading Is Nothing Then FormReading.Dispose()
        If Not FormReference Is Nothing Then FormReference.Dispose()
        If Not FormRequest Is Nothing Then FormRequest.Dispose()
        If Not FormResource Is Nothing Then FormResource.Dispose()
        If Not FormReview Is Nothing Then FormReview.Dispose()
        If Not FormSearch Is Nothing Then FormSearch.Dispose()
        If Not FormVerseNote Is Nothing Then FormVerseNote.Dispose()
        If Not FormWizard Is Nothing Then FormWizard.Dispose()

        Dim hSIPButton As IntPtr
        ' Looks up a top-level window by its title alone; the class name argument is Nothing.
        hSIPButton = FindWindow(Nothing, "MS_SIPBUTTON")
        ' Moves that window to the bottom-right corner, sized 36 by 24 units scaled by
        ' g_nResScaler, puts it at the bottom of the z-order and hides it. For a 240x320 screen
        ' with scaler 1 this gives X 204, Y 295 and a 36x24 size; with a 480x640 screen and scaler
        ' 2 it gives X 408, Y 590 and 72x48.
        SetWindowPos(hSIPButton, SetWindowPosZOrder.HWND_BOTTOM, Screen.PrimaryScreen.Bounds.Width - 36 * g_nResScaler, Screen.PrimaryScreen.Bounds.Height - 25 * g_nResScaler, 36 * g_nResScaler, 24 * g_nResScaler, SetWindowPosFlags.SWP_HIDEWINDOW)

    End Sub

    ' **********************************************************************************
    '   Sub:  MainForm_Deactivate
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub MainForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        On Error Resume Next
        ' Undoes the registration made in MainForm_Activated.
        HotKeyHandler.UnregisterHotKeys()

        Dim hSIPButton As IntPtr
        hSIPButton = FindWindow(Nothing, "MS_SIPBUTTON")
        ' Same placement and hiding as in MainForm_Closing, so the button window is hidden
        ' whenever this form loses activation.
        SetWindowPos(hSIPButton, SetWindowPosZOrder.HWND_BOTTOM, Screen.PrimaryScreen.Bounds.Width - 36 * g_nResScaler, Screen.PrimaryScreen.Bounds.Height - 25 * g_nResScaler, 36 * g_nResScaler, 24 * g_nResScaler, SetWindowPosFlags.SWP_HIDEWINDOW)

    End Sub

    ' **********************************************************************************
    '   Sub:  MainForm_Load
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing step is skipped and loading continues; for example, a missing embedded
        ' resource leaves only an empty image file behind.
        On Error Resume Next
        Dim FormSplash As SplashForm
        Dim nResource As Integer
        ' VB array bounds are inclusive, so this buffer holds 1025 bytes.
        Dim Buffer(1024) As Byte
        Dim oStream As FileStream

        FormSplash = New SplashForm
        FormSplash.Show()
        ' Lets the splash form paint before the long loading work below blocks the message loop.
        Application.DoEvents()

        ' The image is extracted only when no file exists yet, so an existing file is never
        ' overwritten.
        If Not File.Exists(g_sAppPath & "\note.jpg") Then
            oStream = New FileStream(g_sAppPath & "\note.jpg", FileMode.Create, FileAccess.Write)
            ' Manifest resource names carry the assembly's root namespace as a prefix, so this
            ' name must match it exactly.
            Dim ResourceStream As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.note.jpg")
            ' nResource is the byte count returned by this single Read, and only that many bytes
            ' are written below.
            nResource = ResourceStream.Read(Buffer, 0, Buffer.Length)
            ResourceStream.Close()
            ' A zero-byte read writes nothing, which leaves the newly created file empty.
            If nResource > 0 Then oStream.Write(Buffer, 0, nResource)
            oStream.Close()
        End If

        ' Settings is created before LoadConfigSettings runs and is emptied once LoadResources has
        ' finished, so these calls must stay in this order.
        Settings = New SettingsCollection
        LoadConfigSettings()
        Highlights = New HighlightsCollection
        VerseNotes = New VerseNotesCollection
        Books = New BooksCollection
        FillBooksCollection()
        RabbitTrail = New SearchesCollection

        LoadResources()
        Settings.Clear()

        ' The user may have changed the Notes file
        m_bSkip = True
        ' While m_bSkip is True, the handlers in this file that test it return at once, so filling
        ' the box here does not trigger a reload.
        FillFilesComboBox(ComboBoxFiles)
        ' Shows only the bare name, so a note file "\Notes\Study.txt" appears as "Study".
        ComboBoxFiles.Text = Path.GetFileNameWithoutExtension(g_sNoteFilename)
        m_bSkip = False

        ' Customize toolbars
        ToolBarBible.ImageList = ImageListToolbar
        ' Sets the client area to 248 scaled units wide and the toolbar's height plus 268 scaled
        ' units tall. With scaler 2 and a 26-pixel toolbar this is 496 by 562.
        Me.ClientSize = New Size(248 * g_nResScaler, ToolBarBible.Height + 268 * g_nResScaler)
        ' Each index selects an image in ImageListToolbar by position, so reordering that list
        ' means updating these numbers.
        ToolBarButtonPrevious.ImageIndex = 0
        ToolBarButtonNext.ImageIndex = 1
        ToolBarButtonSearch.ImageIndex = 2
        ToolBarButtonSearchPrevious.ImageIndex = 3
        ToolBarButtonSearchNext.ImageIndex = 4
        ToolBarButtonBookmarks.ImageIndex = 5
        ToolBarButtonHighlight.ImageIndex = 6
        ToolBarButtonVerseNote.ImageIndex = 7

        ' Set base font
        If g_bVGA Then
            g_sBaseFont = "<basefont face=" & Chr(34) & g_sDefaultFont & Chr(34) & " size=" & Chr(34) & "1" & Chr(34) & ">"
        Else
            g_sBaseFont = "<basefont face=" & Chr(34) & g_sDefaultFont & Chr(34) & " size=" & Chr(34) & "4" & Chr(34) & ">"
        End If
        HtmlViewerBible.ClearType = g_bClearType
        HtmlViewerCommentary.ClearType = g_bClearType
        HtmlViewerDictionary.ClearType = g_bClearType
        ' Replays the matching menu click handler, so the viewers and the menu checks both reflect
        ' the stored size. Value 2 only checks Medium, and values outside 0 to 4 change nothing.
        Select Case g_nHtmlTextSize
            Case 4
                MenuItemTextLargest_Click(Nothing, Nothing)
            Case 3
                MenuItemTextLarger_Click(Nothing, Nothing)
            Case 2
                MenuItemTextMedium.Checked = True
            Case 1
                MenuItemTextSmaller_Click(Nothing, Nothing)
            Case 0
                MenuItemTextSmallest_Click(Nothing, Nothing)
        End Select

        ' Bookmarks
        g_sBookmarkFilename = g_sAppPath & "\bookmark.lst"
        ' A missing bookmark file is created, and a "Default" collection is added only if creation
        ' actually produced the file.
        If Not File.Exists(g_sBookmarkFilename) Then
            CreateBookmarksDatabase(g_sBookmarkFilename)
            If File.Exists(g_sBookmarkFilename) Then
                AddBookmarkCollection("Default")
            End If
        End If
        ' The toolbar button reflects whether the file exists after that attempt, not whether the
        ' attempt succeeded.
        If File.Exists(g_sBookmarkFilename) Then
            ToolBarButtonBookmarks.Enabled = True
        Else
            ToolBarButtonBookmarks.Enabled = False
        End If

        ' Highlights
        If Environment.OSVersion.Version.Major > 3 Then
            g_sHighlightFilename = g_sAppPath & "\highlight.ovl"
            If Not File.Exists(g_sHighlightFilename) Then
                CreateHighlightsDatabase(g_sHighlightFilename)
            End If
            If File.Exists(g_sHighlightFilename) Then
                ToolBarButtonHighlight.Enabled = True
            Else
                ToolBarButtonHighlight.Enabled = False
            End If
        Else
            ToolBarButtonHighlight.Enabled = False
            ToolBarButtonHighlight.Visible = False
        End If

        ' Verse notes
        g_sVerseNoteFilename = g_sAppPath & "\versenotes.sdf"
        ' Verse notes, prayer requests and scripture memory below follow the same pattern: create
        ' the file if it is missing, then enable the control only if the file now exists.
        If Not File.Exists(g_sVerseNoteFilename) Then CreateVerseNotesDatabase(g_sVerseNoteFilename)
        If File.Exists(g_sVerseNoteFilename) Then
            ToolBarButtonVerseNote.Enabled = True
        Else
            ToolBarButtonVerseNote.Enabled = False
        End If

        ' Prayer Requests
        g_sPrayerFilename = g_sAppPath & "\prayer.prl"
        If Not File.Exists(g_sPrayerFilename) Then CreatePrayerRequestsDatabase(g_sPrayerFilename)
        If File.Exists(g_sPrayerFilename) Then
            MenuItemPrayerRequests.Enabled = True
        Else
            MenuItemPrayerRequests.Enabled = False
        End If

        ' Scripture Memory
        g_sMemoryFilename = g_sAppPath & "\memory.mem"
        If Not File.Exists(g_sMemoryFilename) Then CreateMemoryVersesDatabase(g_sMemoryFilename)
        If File.Exists(g_sMemoryFilename) Then
            ' The memory collection is created only when its file exists.
            Memorize = New MemoryCollection
            MenuItemScriptureMemory.Enabled = True
        Else
            MenuItemScriptureMemory.Enabled = False
        End If

        ' When resources were not found, this opens the resource path handler instead of
        ' navigating; navigation also needs at least one Bible loaded.
        If Not m_bResources Then
            MenuItemResourcePath_Click(Nothing, Nothing)
        Else
            If Bibles.Count > 0 Then MoveToReference(g_sCurrentReference, False)
        End If

        FormSplash.Close()
        ' Taking mouse capture makes this form's window the capture window, so GetCapture returns
        ' its handle. That handle is stored in hMainWnd for SetForegroundWindow after dialogs
        ' close, and capture is then released.
        Me.Capture = True
        hMainWnd = GetCapture()
        Me.Capture = False
    End Sub

    ' **********************************************************************************
    '   Sub:  MainForm_Resize
    '   Date: 1/25/2009
    ' **********************************************************************************
    Private Sub MainForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The tab control fills the client area below the toolbar.
        TabControlResources.Bounds = New Rectangle(0, ToolBarBible.Height, Me.ClientSize.Width, Me.ClientSize.Height - ToolBarBible.Height)
        PanelBible.Width = TabControlResources.ClientSize.Width
        ' Each viewer is 2 scaled units wider and 24 scaled units shorter than its tab page. A
        ' 240x300 page with scaler 1 gives a 242x276 viewer; the editor and the other two viewers
        ' follow the same rule.
        HtmlViewerBible.Size = New Size(TabPageBible.ClientSize.Width + 2 * g_nResScaler, TabPageBible.ClientSize.Height - 24 * g_nResScaler)
        PanelCommentary.Width = TabControlResources.ClientSize.Width
        HtmlViewerCommentary.Size = New Size(TabPageCommentary.ClientSize.Width + 2 * g_nResScaler, TabPageCommentary.ClientSize.Height - 24 * g_nResScaler)
        PanelDictionary.Width = TabControlResources.ClientSize.Width
        HtmlViewerDictionary.Size = New Size(TabPageDictionary.ClientSize.Width + 2 * g_nResScaler, TabPageDictionary.ClientSize.Height - 24 * g_nResScaler)
        PanelEditor.Width = TabControlResources.ClientSize.Width
        RichInkEditor.Size = New Size(TabPageEditor.ClientSize.Width + 2 * g_nResScaler, TabPageEditor.ClientSize.Height - 24 * g_nResScaler)
    End Sub

#End Region

#Region "Form Event Handlers for Toolbar Buttons"

    ' **********************************************************************************
    '   Sub:  ButtonReference_Click
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub ButtonReference_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonReference.Click
        On Error Resume Next
        ' The lookup dialog is created on first use and reused afterwards; MainForm_Closing
        ' disposes it.
        If FormLookup Is Nothing Then FormLookup = New LookupForm
        With FormLookup
            ' The book list is filled only when empty. ComboBoxBibles_SelectedIndexChanged empties
            ' it when the translation changes, so it is refilled for the new Bible here.
            If .ListBoxBook.Items.Count = 0 Then FillBooksListBox(.ListBoxBook)
            .ListBoxBook.Text = GetBookTitle(g_nBookID)
            ' If the current book's title matched an entry, the current chapter and verse are
            ' preselected; otherwise the chapter and verse lists are cleared.
            If .ListBoxBook.SelectedIndex > -1 Then
                .ListBoxChapter.Text = g_nChapter
                .ListBoxVerse.Text = g_nVerse
            Else
                .ListBoxChapter.Items.Clear()
                .ListBoxVerse.Items.Clear()
            End If
        End With
        FormMain.Text = ""
        FormLookup.Text = "Pocket e-Sword"
        Dim nResult As Integer
        With FormLookup
            nResult = .ShowDialog
        End With
        ' Brings the main window back to the front using the handle captured in MainForm_Load.
        SetForegroundWindow(hMainWnd)
        If nResult = DialogResult.OK Then
            Dim sReference As String
            Dim theBook As BookClass

            With FormLookup
                ' A failed or empty selection leaves theBook as Nothing, and then no navigation
                ' takes place.
                theBook = CType(.ListBoxBook.SelectedItem, BookClass)
                If Not theBook Is Nothing Then
                    sReference = theBook.Abbreviation
                    ' Chapter and verse are added only when they are selected. For example,
                    ' abbreviation "Jn", chapter "3" and verse "16" give "Jn 3:16". A book with no
                    ' chapter gives just the abbreviation.
                    If .ListBoxChapter.SelectedIndex > -1 Then sReference = sReference & " " & .ListBoxChapter.Text
                    If FormLookup.ListBoxVerse.SelectedIndex > -1 Then sReference = sReference & ":" & .ListBoxVerse.Text
                    sReference = FixReference(sReference)
                    MoveToReference(sReference, False)
                End If
            End With
        End If
    End Sub

#End Region

#Region "Form Event Handlers for ComboBoxes"

    ' **********************************************************************************
    '   Sub:  ComboBoxBibles_SelectedIndexChanged
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub ComboBoxBibles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBibles.SelectedIndexChanged
        ' Both early exits run before error trapping, so a programmatic fill or re-picking the
        ' same entry does no work at all.
        If m_bSkip Then Exit Sub
        If g_sBibleKey = ComboBoxBibles.Text Then Exit Sub
        On Error Resume Next
        ' The key is stored before the page is rebuilt below.
        g_sBibleKey = ComboBoxBibles.Text
        Cursor.Current = Cursors.WaitCursor
        ' Lets the wait cursor show before the text is built.
        Application.DoEvents()
        HtmlViewerBible.Clear()

        ' "Compare" and "Parallel" are list entries handled here rather than Bibles looked up by
        ' key. For both, search, highlight and verse notes are disabled, and g_sTranslation is
        ' left unchanged.
        If g_sBibleKey = "Compare" Then
            Dim sReference As String
            sReference = g_sBookKey & " " & g_nChapter & ":" & g_nVerse
            ' The same inline style sheet and link colours wrap the body in all three branches and
            ' in the commentary viewer, so a style change must be made in each copy.
            HtmlViewerBible.SetText("<html><head><style type=" & Chr(34) & "text/css" & Chr(34) & "><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=" & Chr(34) & "#009900" & Chr(34) & " vlink=" & Chr(34) & "#009900" & Chr(34) & ">" & g_sBaseFont & GetCompareText() & "</body></html>")
            ToolBarButtonSearch.Enabled = False
            ToolBarButtonHighlight.Enabled = False
            ToolBarButtonVerseNote.Enabled = False
        ElseIf g_sBibleKey = "Parallel" Then
            ' An empty first parallel column defaults to the current translation.
            If g_sParallel1 = "" Then g_sParallel1 = g_sTranslation
            Dim sReference As String
            sReference = g_sBookKey & " " & g_nChapter & ":" & g_nVerse
            HtmlViewerBible.SetText("<html><head><style type=" & Chr(34) & "text/css" & Chr(34) & "><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=" & Chr(34) & "#009900" & Chr(34) & " vlink=" & Chr(34) & "#009900" & Chr(34) & ">" & g_sBaseFont & GetParallelText() & "</body></html>")
            ' Anchors are named book key, underscore, chapter, colon, verse; book key "Gen",
            ' chapter 1 and verse 3 give "Gen_1:3".
            HtmlViewerBible.JumpToAnchor(g_sBookKey & "_" & g_nChapter & ":" & g_nVerse)
            ToolBarButtonSearch.Enabled = False
            ToolBarButtonHighlight.Enabled = False
            ToolBarButtonVerseNote.Enabled = False
        Else
            ' A key with no matching Bible makes this lookup fail; the error is skipped and the
            ' remaining steps still run.
            Dim rBible As VolumeClass = Bibles(g_sBibleKey)
            HtmlViewerBible.SetText("<html><head><style type=" & Chr(34) & "text/css" & Chr(34) & "><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=" & Chr(34) & "#009900" & Chr(34) & " vlink=" & Chr(34) & "#009900" & Chr(34) & ">" & g_sBaseFont & GetBibleText() & "</body></html>")
            HtmlViewerBible.JumpToAnchor(g_sBookKey & "_" & g_nChapter & ":" & g_nVerse)
            ToolBarButtonSearch.Enabled = True
            ToolBarButtonHighlight.Enabled = True
            ToolBarButtonVerseNote.Enabled = True
            ' The search form is reset only when the translation really changes and the form has
            ' already been created, since old results belong to the previous Bible.
            If g_sBibleKey <> g_sTranslation Then
                If Not FormSearch Is Nothing Then
                    With FormSearch
                        ' Initialize search form
                        .TextBoxSearch.Text = ""
                        .RadioButtonAll.Checked = True
                        .CheckBoxPartial.Checked = False
                        .TextBoxExclude.Text = ""
                        .LabelFound.Text = "0 verses found"
                        .HtmlViewerSearch.Clear()
                        .RadioButtonBible.Checked = False
                        .RadioButtonOld.Checked = False
                        .RadioButtonNew.Checked = False
                        ' Scope options follow the Bible's content: Old and New are enabled by
                        ' their own flags, and Whole Bible needs both.
                        .RadioButtonOld.Enabled = rBible.OT
                        .RadioButtonNew.Enabled = rBible.NT
                        .RadioButtonBible.Enabled = rBible.OT And rBible.NT
                        .ComboBoxStart.Items.Clear()
                        .ComboBoxEnd.Items.Clear()
                        ' Phrase search is disabled for Bibles with the Strongs flag; if Phrase
                        ' was selected, All is selected first so no disabled option stays checked.
                        If rBible.Strongs Then
                            If .RadioButtonPhrase.Checked Then .RadioButtonAll.Checked = True
                            .RadioButtonPhrase.Enabled = False
                        Else
                            .RadioButtonPhrase.Enabled = True
                        End If
                        With .ListBoxSearch
                            .Items.Clear()
                            .DisplayMember = "Reference"
                        End With
                        SearchList.Clear()
                        ' With SearchList emptied, the previous/next search buttons have nothing
                        ' to step through, so they are disabled.
                        ToolBarButtonSearchPrevious.Enabled = False
                        ToolBarButtonSearchNext.Enabled = False
                    End With
                End If
            End If
            ' Both book lists are cleared so they are refilled from the new translation on next
            ' use.
            If Not FormLookup Is Nothing Then FormLookup.ListBoxBook.Items.Clear()
            ComboBoxBook.Items.Clear()
            ' Updated last, so the comparison above sees the translation that was active before
            ' this change.
            g_sTranslation = g_sBibleKey
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ' **********************************************************************************
    '   Sub:  ComboBoxBook_SelectedIndexChanged
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub ComboBoxBook_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxBook.SelectedIndexChanged
        If m_bSkip Then Exit Sub
        On Error Resume Next
        ' With no selected book, the ID access fails and filling the chapters is skipped, but the
        ' verse list is still cleared.
        Dim theBook As BookClass = CType(ComboBoxBook.SelectedItem, BookClass)
        FillChaptersComboBox(ComboBoxChapter, theBook.ID)
        ' A new book invalidates any listed verses until a chapter is chosen.
        ComboBoxVerse.Items.Clear()
    End Sub

    ' **********************************************************************************
    '   Sub:  ComboBoxChapter_SelectedIndexChanged
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub ComboBoxChapter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxChapter.SelectedIndexChanged
        ' This handler does not test m_bSkip, so it also runs when code changes the chapter box.
        On Error Resume Next
        Dim theBook As BookClass = CType(ComboBoxBook.SelectedItem, BookClass)
        ComboBoxVerse.Items.Clear()
        ' Empty or non-numeric chapter text makes CInt fail, and the verse list is then left
        ' empty.
        FillVersesComboBox(ComboBoxVerse, theBook.ID, CInt(ComboBoxChapter.Text))
    End Sub

    ' **********************************************************************************
    '   Sub:  ComboBoxCommentaries_SelectedIndexChanged
    '   Date: 3/3/2007
    ' **********************************************************************************
    Private Sub ComboBoxCommentaries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxCommentaries.SelectedIndexChanged
        ' Same early exits as the Bible handler: nothing happens during programmatic fills or when
        ' the commentary is unchanged.
        If m_bSkip Then Exit Sub
        If g_sCommentaryKey = ComboBoxCommentaries.Text Then Exit Sub
        On Error Resume Next
        g_sCommentaryKey = ComboBoxCommentaries.Text
        Application.DoEvents()
        HtmlViewerCommentary.Clear()
        ' The book is looked up by its displayed text and the chapter and verse by their box
        ' texts. If any of these fails, the whole statement is skipped and the viewer stays
        ' cleared.
        HtmlViewerCommentary.SetText("<html><head><style type=" & Chr(34) & "text/css" & Chr(34) & "><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=" & Chr(34) & "#009900" & Chr(34) & " vlink=" & Chr(34) & "#009900" & Chr(34) & ">" & g_sBaseFont & GetCommentaryText(Books(ComboBoxBook.Text).ID, CInt(ComboBoxChapter.Text), CInt(ComboBoxVerse.Text)) & "</body></html>")
    End Sub

#End Region

End Class
