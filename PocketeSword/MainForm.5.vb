' Event handlers for the main form's dictionary, filter, topic, notes-file and verse combo boxes,
' the HTML context menu, and links clicked in the Bible and commentary viewers. Each viewer render
' wraps text from GetDictionaryText, GetCommentaryText, a verse note, GetPopupStrong or
' GetPopupReference in the same inline stylesheet and g_sBaseFont, then passes the page to
' SetText. The handlers share the m_bSkip guard and the globals g_sDictionaryKey, g_sTopicsFilter
' and g_sCurrentWord. Changing the dictionary rebuilds the filter list, then the topic list, then
' re-renders the current word. FormPopup is created once, reused and shown modally.
Imports Lantaro.Windows.Forms

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Fields "
#End Region

#Region " Windows Form Event Handlers "
#End Region

    ''' <summary>
    ''' Handles a new dictionary choice. The filter combo has two modes: 26 letter entries for
    ''' ordinary dictionaries, or 15 fixed pattern entries when the dictionary's Strongs flag is
    ''' set. The current item count tells which mode is showing. Example: going from a letter
    ''' dictionary to a Strongs one finds 26 items, so the list is rebuilt with 15. Going between
    ''' two Strongs dictionaries finds 15, so the list and the topic filter are kept and only the
    ''' topic list is refilled.
    ''' </summary>
    Private Sub ComboBoxDictionaries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxDictionaries.SelectedIndexChanged
        ' Any failing statement, such as a lookup with a key that isn't there, moves on to the
        ' next statement instead of leaving the handler, so later steps may run on partial state.
        On Error Resume Next

        ' m_bSkip is set whenever this code changes combo contents itself, so selection changes
        ' raised by those edits don't run this handler's logic again.
        If m_bSkip Then Exit Sub

        ' Nothing is done until a dictionary key has been assigned, so the first selection made
        ' during start-up doesn't trigger a rebuild.
        If g_sDictionaryKey.Length = 0 Then Exit Sub
        ' Picking the dictionary that is already active does nothing, so the lists and the viewer
        ' are not rebuilt.
        If g_sDictionaryKey = ComboBoxDictionaries.Text Then Exit Sub
        g_sDictionaryKey = ComboBoxDictionaries.Text

        Dim nLetter As Integer
        Dim oDictionary As VolumeClass = Dictionaries(g_sDictionaryKey)
        ' The Strongs flag of the looked-up VolumeClass picks the pattern-filter layout; any other
        ' dictionary uses the letter layout.
        If oDictionary.Strongs Then
            ' Exactly 26 items is taken to mean the A–Z list built in the Else branch is showing.
            ' Only then are the items replaced, so an existing pattern list and its filter survive
            ' a switch between two Strongs dictionaries.
            If ComboBoxFilter.Items.Count = 26 Then
                m_bSkip = True
                ComboBoxFilter.Items.Clear()
                With ComboBoxFilter.Items
                    ' These texts are passed to FillDictionaryTopicsComboBox unchanged as the
                    ' filter, so their exact spelling has to match what that method expects.
                    .Add("H1-999")
                    .Add("H1###")
                    .Add("H2###")
                    .Add("H3###")
                    .Add("H4###")
                    .Add("H5###")
                    .Add("H6###")
                    .Add("H7###")
                    .Add("H8###")
                    .Add("G1-999")
                    .Add("G1###")
                    .Add("G2###")
                    .Add("G3###")
                    .Add("G4###")
                    .Add("G5###")
                End With
                ' The topic list is emptied and g_sTopicsFilter is reset to "" so that the next
                ' filter pick differs from the stored value and isn't dropped by the equality test
                ' in ComboBoxFilter_SelectedIndexChanged.
                ComboBoxTopics.Items.Clear()
                m_bSkip = False
                g_sTopicsFilter = ""
            End If
            ' Positions and sizes are in base units multiplied by g_nResScaler. In both layouts
            ' the topic combo's right edge is at 236 units (169+67 here, 136+100 below). With a
            ' scaler of 2, the filter combo sits at (196,4) and is 134 wide and 44 high.
            ComboBoxFilter.Bounds = New Rectangle(98 * g_nResScaler, 2 * g_nResScaler, 67 * g_nResScaler, 22 * g_nResScaler)
            ComboBoxTopics.Bounds = New Rectangle(169 * g_nResScaler, 2 * g_nResScaler, 67 * g_nResScaler, 22 * g_nResScaler)
        Else
            ' Same rule reversed: any count other than 26 means the pattern list, or nothing, is
            ' showing, so the letter list is built.
            If ComboBoxFilter.Items.Count <> 26 Then
                m_bSkip = True
                ComboBoxFilter.Items.Clear()
                ' Codes 65 to 90 give Chr values "A" through "Z", 26 entries. This is the count
                ' the checks above use to detect letter mode.
                For nLetter = 65 To 90
                    ComboBoxFilter.Items.Add(Chr((nLetter)))
                Next
                ComboBoxTopics.Items.Clear()
                m_bSkip = False
                g_sTopicsFilter = ""
            End If
            ' In letter mode the filter combo is narrowed to 34 units and the topic combo widened
            ' to 100, using the same scaling as the other layout.
            ComboBoxFilter.Bounds = New Rectangle(98 * g_nResScaler, 2 * g_nResScaler, 34 * g_nResScaler, 22 * g_nResScaler)
            ComboBoxTopics.Bounds = New Rectangle(136 * g_nResScaler, 2 * g_nResScaler, 100 * g_nResScaler, 22 * g_nResScaler)
        End If

        ' Pending window messages, such as repaints of the resized combos, are processed before
        ' the topic list is filled.
        Application.DoEvents()
        ' The topic list is filled from the filter combo's current text, whether or not the filter
        ' list was just rebuilt.
        FillDictionaryTopicsComboBox(ComboBoxTopics, ComboBoxFilter.Text)

        ' If a word was already being viewed, it stays selected and is shown from the newly chosen
        ' dictionary. m_bSkip keeps ComboBoxTopics_SelectedIndexChanged from rendering it a second
        ' time when its Text is set.
        If g_sCurrentWord.Length > 0 Then
            m_bSkip = True
            ComboBoxTopics.Text = g_sCurrentWord
            HtmlViewerDictionary.Clear()
            ' The page markup is the same stylesheet block used by every viewer render in this
            ' file, followed by g_sBaseFont and the entry text. A style change has to be repeated
            ' in all seven copies to keep the viewers consistent.
            HtmlViewerDictionary.SetText("<html>" & _
                 "<head>" & _
                 "<style type=""text/css"">" & _
                 "<!--" & _
                 " .title {text-align: center; font-weight: bold; color: #009999}" & _
                 "-->" & _
                 "<!--" & _
                 " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                 "-->" & _
                 "<!--" & _
                 " .greek {font-size: 150%; color: #0000ff}" & _
                 "-->" & _
                 "<!--" & _
                 " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                 "-->" & _
                 "<!--" & _
                 " .latin {font-size: 125%; color: #0000ff}" & _
                 "-->" & _
                 "<!--" & _
                 " .yellow {background: #ffff99}" & _
                 "-->" & _
                 "<!--" & _
                 " .olive {background: #ccff99}" & _
                 "-->" & _
                 "<!--" & _
                 " .green {background: #99ffcc}" & _
                 "-->" & _
                 "<!--" & _
                 " .aqua {background: #99ffff}" & _
                 "-->" & _
                 "<!--" & _
                 " .blue {background: #99ccff}" & _
                 "-->" & _
                 "<!--" & _
                 " .violet {background: #ccccff}" & _
                 "-->" & _
                 "<!--" & _
                 " .plum {background: #ffccff}" & _
                 "-->" & _
                 "<!--" & _
                 " .pink {background: #ffcccc}" & _
                 "-->" & _
                 "<!--" & _
                 " .orange {background: #ffcc99}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent1 {margin-left: .125in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent2 {margin-left: .25in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent3 {margin-left: .375in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent4 {margin-left: .5in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent5 {margin-left: .625in}" & _
                 "-->" & _
                 "<!--" & _
                 " body {font-size: 8pt}" & _
                 "-->" & _
                 "<!--" & _
                 " p {font-size: 8pt}" & _
                 "-->" & _
                 "<!--" & _
                 " i {font-style: italic; color: #666666}" & _
                 "-->" & _
                 "<!--" & _
                 " sup {vertical-align: super; font-size: 75%}" & _
                 "-->" & _
                 "<!--" & _
                 " table {border: thin solid #999999}" & _
                 "-->" & _
                 "<!--" & _
                 " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                 "-->" & _
                 "<!--" & _
                 " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                 "-->" & _
                 "</style>" & _
                 "</head>" & _
                 "<body link=""#009900"" vlink=""#009900"">" & _
                 g_sBaseFont & _
                 GetDictionaryText(g_sCurrentWord) & _
                 "</body>" & _
                 "</html>")
            ' The guard is released only after the render, so the topic handler stays idle for the
            ' whole update.
            m_bSkip = False
        End If
    End Sub

    ''' <summary>
    ''' Refills the topic list when the filter changes. The viewer is not re-rendered, so the word
    ''' being shown stays on screen even if it is no longer in the filtered list.
    ''' </summary>
    Private Sub ComboBoxFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFilter.SelectedIndexChanged
        On Error Resume Next

        If m_bSkip Then Exit Sub

        If g_sDictionaryKey.Length = 0 Then Exit Sub
        ' The new filter is stored before the refill. An unchanged filter, or one equal to the
        ' value kept from a previous pick, is ignored.
        If g_sTopicsFilter = ComboBoxFilter.Text Then Exit Sub
        g_sTopicsFilter = ComboBoxFilter.Text

        ' The old topics are removed before the refill, which keeps entries from the previous
        ' filter out of the list.
        ComboBoxTopics.Items.Clear()
        Application.DoEvents()
        FillDictionaryTopicsComboBox(ComboBoxTopics, ComboBoxFilter.Text)
    End Sub

    ''' <summary>
    ''' Opens the chosen notes file in the ink editor. The path is the notes folder, a backslash,
    ''' the combo text and ".rtf". For a folder "\Notes" and a choice "Ruth" it is
    ''' "\Notes\Ruth.rtf".
    ''' </summary>
    Private Sub ComboBoxFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFiles.SelectedIndexChanged
        On Error Resume Next

        ' g_sNoteFilename is updated even when the file does not exist. In that case the editor
        ' and its menu items are left as they were, yet the stored name now points at the missing
        ' file.
        g_sNoteFilename = g_sNotesPath & "\" & ComboBoxFiles.Text & ".rtf"
        If System.IO.File.Exists(g_sNoteFilename) Then
            RichInkEditor.Enabled = True
            ' The file is read as RTF, the stream type matching the ".rtf" extension used to build
            ' the path.
            RichInkEditor.LoadFile(g_sNoteFilename, RichInkStreamType.rsRTF)
            MenuItemEditorEdit.Enabled = True
            MenuItemEditorView.Enabled = True
            ' The 100% zoom menu handler is called directly with Nothing for sender and arguments,
            ' so that handler must not depend on either.
            MenuItemEditor100_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Renders the dictionary entry for the chosen topic into the dictionary viewer, using the same
    ''' page layout as the dictionary handler.
    ''' </summary>
    Private Sub ComboBoxTopics_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxTopics.SelectedIndexChanged
        On Error Resume Next

        If m_bSkip Then Exit Sub

        If g_sDictionaryKey.Length = 0 Then Exit Sub
        ' The equality test makes a repeat pick of the same topic do nothing. It also stops a
        ' second render when the dictionary handler sets this combo's Text to the current word.
        If g_sCurrentWord = ComboBoxTopics.Text Then Exit Sub
        g_sCurrentWord = ComboBoxTopics.Text

        ' Pending messages are processed so the combo finishes updating before the viewer is
        ' cleared and filled.
        Application.DoEvents()

        HtmlViewerDictionary.Clear()
        HtmlViewerDictionary.SetText("<html>" & _
                 "<head>" & _
                 "<style type=""text/css"">" & _
                 "<!--" & _
                 " .title {text-align: center; font-weight: bold; color: #009999}" & _
                 "-->" & _
                 "<!--" & _
                 " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                 "-->" & _
                 "<!--" & _
                 " .greek {font-size: 150%; color: #0000ff}" & _
                 "-->" & _
                 "<!--" & _
                 " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                 "-->" & _
                 "<!--" & _
                 " .latin {font-size: 125%; color: #0000ff}" & _
                 "-->" & _
                 "<!--" & _
                 " .yellow {background: #ffff99}" & _
                 "-->" & _
                 "<!--" & _
                 " .olive {background: #ccff99}" & _
                 "-->" & _
                 "<!--" & _
                 " .green {background: #99ffcc}" & _
                 "-->" & _
                 "<!--" & _
                 " .aqua {background: #99ffff}" & _
                 "-->" & _
                 "<!--" & _
                 " .blue {background: #99ccff}" & _
                 "-->" & _
                 "<!--" & _
                 " .violet {background: #ccccff}" & _
                 "-->" & _
                 "<!--" & _
                 " .plum {background: #ffccff}" & _
                 "-->" & _
                 "<!--" & _
                 " .pink {background: #ffcccc}" & _
                 "-->" & _
                 "<!--" & _
                 " .orange {background: #ffcc99}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent1 {margin-left: .125in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent2 {margin-left: .25in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent3 {margin-left: .375in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent4 {margin-left: .5in}" & _
                 "-->" & _
                 "<!--" & _
                 " .indent5 {margin-left: .625in}" & _
                 "-->" & _
                 "<!--" & _
                 " body {font-size: 8pt}" & _
                 "-->" & _
                 "<!--" & _
                 " p {font-size: 8pt}" & _
                 "-->" & _
                 "<!--" & _
                 " i {font-style: italic; color: #666666}" & _
                 "-->" & _
                 "<!--" & _
                 " sup {vertical-align: super; font-size: 75%}" & _
                 "-->" & _
                 "<!--" & _
                 " table {border: thin solid #999999}" & _
                 "-->" & _
                 "<!--" & _
                 " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                 "-->" & _
                 "<!--" & _
                 " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                 "-->" & _
                 "</style>" & _
                 "</head>" & _
                 "<body link=""#009900"" vlink=""#009900"">" & _
                 g_sBaseFont & _
                 GetDictionaryText(g_sCurrentWord) & _
                 "</body>" & _
                 "</html>")
    End Sub

    ''' <summary>
    ''' Renders the commentary for the book, chapter and verse chosen in the reference combos. There
    ''' is no check for an unchanged value, so each selection change renders again.
    ''' </summary>
    Private Sub ComboBoxVerse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxVerse.SelectedIndexChanged
        On Error Resume Next

        ' An empty commentary key means no commentary is selected, so nothing is rendered.
        If g_sCommentaryKey.Length = 0 Then Exit Sub

        Application.DoEvents()

        HtmlViewerCommentary.Clear()
        ' The book name is looked up in Books to get its ID, and the chapter and verse texts are
        ' converted with CInt. If any of these fails, the whole SetText statement is skipped under
        ' Resume Next, which leaves the viewer empty after the Clear above.
        HtmlViewerCommentary.SetText("<html>" & _
             "<head>" & _
             "<style type=""text/css"">" & _
             "<!--" & _
             " .title {text-align: center; font-weight: bold; color: #009999}" & _
             "-->" & _
             "<!--" & _
             " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
             "-->" & _
             "<!--" & _
             " .greek {font-size: 150%; color: #0000ff}" & _
             "-->" & _
             "<!--" & _
             " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
             "-->" & _
             "<!--" & _
             " .latin {font-size: 125%; color: #0000ff}" & _
             "-->" & _
             "<!--" & _
             " .yellow {background: #ffff99}" & _
             "-->" & _
             "<!--" & _
             " .olive {background: #ccff99}" & _
             "-->" & _
             "<!--" & _
             " .green {background: #99ffcc}" & _
             "-->" & _
             "<!--" & _
             " .aqua {background: #99ffff}" & _
             "-->" & _
             "<!--" & _
             " .blue {background: #99ccff}" & _
             "-->" & _
             "<!--" & _
             " .violet {background: #ccccff}" & _
             "-->" & _
             "<!--" & _
             " .plum {background: #ffccff}" & _
             "-->" & _
             "<!--" & _
             " .pink {background: #ffcccc}" & _
             "-->" & _
             "<!--" & _
             " .orange {background: #ffcc99}" & _
             "-->" & _
             "<!--" & _
             " .indent1 {margin-left: .125in}" & _
             "-->" & _
             "<!--" & _
             " .indent2 {margin-left: .25in}" & _
             "-->" & _
             "<!--" & _
             " .indent3 {margin-left: .375in}" & _
             "-->" & _
             "<!--" & _
             " .indent4 {margin-left: .5in}" & _
             "-->" & _
             "<!--" & _
             " .indent5 {margin-left: .625in}" & _
             "-->" & _
             "<!--" & _
             " body {font-size: 8pt}" & _
             "-->" & _
             "<!--" & _
             " p {font-size: 8pt}" & _
             "-->" & _
             "<!--" & _
             " i {font-style: italic; color: #666666}" & _
             "-->" & _
             "<!--" & _
             " sup {vertical-align: super; font-size: 75%}" & _
             "-->" & _
             "<!--" & _
             " table {border: thin solid #999999}" & _
             "-->" & _
             "<!--" & _
             " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
             "-->" & _
             "<!--" & _
             " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
             "-->" & _
             "</style>" & _
             "</head>" & _
             "<body link=""#009900"" vlink=""#009900"">" & _
             g_sBaseFont & _
             GetCommentaryText(Books(ComboBoxBook.Text).ID, CInt(ComboBoxChapter.Text), CInt(ComboBoxVerse.Text)) & _
             "</body>" & _
             "</html>")
    End Sub

    ''' <summary>
    ''' Cut and Copy are enabled only when the ink editor has a selection. The test for Nothing
    ''' comes first so that Length is never read from a null string.
    ''' </summary>
    Private Sub ContextMenuPopupEdit_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopupEdit.Popup
        On Error Resume Next

        If Not RichInkEditor.SelectedText Is Nothing Then
            If RichInkEditor.SelectedText.Length > 0 Then
                MenuItemPopupEditCopy.Enabled = True
                MenuItemPopupEditCut.Enabled = True
            Else
                MenuItemPopupEditCopy.Enabled = False
                MenuItemPopupEditCut.Enabled = False
            End If
        Else
            MenuItemPopupEditCopy.Enabled = False
            MenuItemPopupEditCut.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Decides whether the active HTML viewer has selected text before the menu appears, and
    ''' enables the menu items to match. Below OS major version 5, the selection is copied and the
    ''' clipboard is checked for Unicode text. From version 5 on, the viewer's inner window handle
    ''' is passed to IsSelected, and nothing is copied just to open the menu.
    ''' </summary>
    Private Sub ContextMenuPopupHtml_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopupHtml.Popup
        On Error Resume Next

        ' Opening this menu empties the clipboard only below OS version 5, where
        ' this makes the later check meaningful: any text found there afterwards can only have
        ' come from CopySelection, not from an earlier copy.
        If Environment.OSVersion.Version.Major < 5 Then
            ' A zero owner handle opens the clipboard for the current task. It is closed straight
            ' after emptying so CopySelection can write to it.
            OpenClipboard(IntPtr.Zero)
            EmptyClipboard()
            CloseClipboard()
        End If

        Dim hCaptureWnd As IntPtr
        Dim hHtmlWnd As IntPtr
        ' Only the Bible, Commentary and Dictionary tabs are matched. On any other tab nothing is
        ' copied and no handle is found, so the result depends only on what the checks below
        ' return for that empty state.
        Select Case TabControlResources.SelectedIndex
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                If Environment.OSVersion.Version.Major < 5 Then
                    HtmlViewerBible.CopySelection()
                Else
                    ' Setting Capture makes the viewer control take the mouse capture, so
                    ' GetCapture returns that control's window handle. The capture is released at
                    ' once, and the handle is then walked down to the child window that holds the
                    ' content.
                    HtmlViewerBible.Capture = True
                    hCaptureWnd = GetCapture()
                    HtmlViewerBible.Capture = False
                    ' Taking GetWindow's GW_CHILD twice reaches the first
                    ' child of the first child, and that grandchild handle is what IsSelected
                    ' receives. If no tab case matches, hHtmlWnd stays zero.
                    hHtmlWnd = GetWindow(hCaptureWnd, GW_CHILD)
                    hHtmlWnd = GetWindow(hHtmlWnd, GW_CHILD)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                If Environment.OSVersion.Version.Major < 5 Then
                    HtmlViewerCommentary.CopySelection()
                Else
                    HtmlViewerCommentary.Capture = True
                    hCaptureWnd = GetCapture()
                    HtmlViewerCommentary.Capture = False
                    hHtmlWnd = GetWindow(hCaptureWnd, GW_CHILD)
                    hHtmlWnd = GetWindow(hHtmlWnd, GW_CHILD)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                If Environment.OSVersion.Version.Major < 5 Then
                    HtmlViewerDictionary.CopySelection()
                Else
                    HtmlViewerDictionary.Capture = True
                    hCaptureWnd = GetCapture()
                    HtmlViewerDictionary.Capture = False
                    hHtmlWnd = GetWindow(hCaptureWnd, GW_CHILD)
                    hHtmlWnd = GetWindow(hHtmlWnd, GW_CHILD)
                End If
        End Select

        ' Below version 5, only the final assignment counts: it is true when the clipboard held a
        ' Unicode text handle, which after the emptying above can only come from CopySelection.
        ' The Boolean results of opening and closing the clipboard are overwritten.
        Dim bClipboardData As Boolean
        If Environment.OSVersion.Version.Major < 5 Then
            bClipboardData = OpenClipboard(IntPtr.Zero)
            ' The handle is read while the clipboard is open and is only compared with zero after
            ' closing. Its contents are never read.
            Dim hClipboardData As IntPtr = GetClipboardData(CF_UNICODETEXT)
            bClipboardData = CloseClipboard()
            bClipboardData = IIf(hClipboardData.ToInt32 <> 0, True, False)
        Else
            bClipboardData = IsSelected(hHtmlWnd)
        End If
        ' With no selection, Copy, Definition and Search are all disabled, whatever the loaded
        ' resources are.
        If bClipboardData = False Then
            MenuItemPopupHtmlCopy.Enabled = False
            MenuItemPopupHtmlDefinition.Enabled = False
            MenuItemPopupHtmlSearch.Enabled = False
        Else
            MenuItemPopupHtmlCopy.Enabled = True
            ' Definition needs at least one dictionary to look the selected text up in.
            If Dictionaries.Count > 0 Then
                MenuItemPopupHtmlDefinition.Enabled = True
            Else
                MenuItemPopupHtmlDefinition.Enabled = False
            End If
            ' Search stays disabled while the Bible view uses the "Compare" or "Parallel" key,
            ' even when text is selected.
            If g_sBibleKey = "Compare" Or g_sBibleKey = "Parallel" Then
                MenuItemPopupHtmlSearch.Enabled = False
            Else
                MenuItemPopupHtmlSearch.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a link clicked in the Bible viewer. A target with a colon at position 5 or later is
    ''' either a verse-note link, when it contains "NOTE~", or a verse link. A target without such a
    ''' colon opens the popup with a dictionary chooser, and confirming it shows that entry in the
    ''' dictionary tab.
    ''' </summary>
    Private Sub HtmlViewerBible_HotSpotClick(ByRef Data As Lantaro.Windows.Forms.HTMLData) Handles HtmlViewerBible.HotSpotClick
        On Error Resume Next

        Dim sTarget As String = Data.szTarget
        ' InStr starts at character 5, so a colon in positions 1 to 4 is not found. A target like
        ' "G:12" gives 0 and goes to the popup branch. For "Xy 3:16" the colon is at 5, and the
        ' verse branch reads "16".
        Dim nColon As Integer = InStr(5, sTarget, ":")
        If nColon > 0 Then
            ' InStr returns the position of "NOTE~", and any non-zero position counts as True. The
            ' marker is therefore found anywhere in the target, not only at its start.
            If InStr(sTarget, "NOTE~") Then
                Dim oVerseNote As VerseNoteClass
                ' The first five characters are dropped, leaving the length minus 5. For
                ' "NOTE~ab_c:12" this leaves "ab_c:12". The colon is searched again from position
                ' 5 and found at 5, and the VerseNotes key is the text after it, "12".
                sTarget = Mid(sTarget, 6, sTarget.Length - 5)
                nColon = InStr(5, sTarget, ":")
                Dim sVerseNote As String = Mid(sTarget, nColon + 1, sTarget.Length - nColon)
                oVerseNote = VerseNotes(sVerseNote)
                ' FormPopup is created only once and reused. Every field this branch depends on,
                ' including the visibility of the Go button and resource combo, is set again each
                ' time, because the last use may have changed it.
                If FormPopup Is Nothing Then FormPopup = New PopupForm()
                With FormPopup
                    .PictureButtonGo.Visible = False
                    .ComboBoxResources.Visible = False
                    ' Underscores in the remaining target are shown as spaces in the title. The
                    ' lookup key taken above is not changed.
                    .LabelPopup.Text = "Verse Note (" & sTarget.Replace("_", " ") & ")"
                    .HtmlViewerPopup.ClearType = g_bClearType
                    .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, ZoomLevels)
                    .HtmlViewerPopup.Clear()
                    .HtmlViewerPopup.SetText("<html>" & _
                           "<head>" & _
                           "<style type=""text/css"">" & _
                           "<!--" & _
                           " .title {text-align: center; font-weight: bold; color: #009999}" & _
                           "-->" & _
                           "<!--" & _
                           " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                           "-->" & _
                           "<!--" & _
                           " .greek {font-size: 150%; color: #0000ff}" & _
                           "-->" & _
                           "<!--" & _
                           " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                           "-->" & _
                           "<!--" & _
                           " .latin {font-size: 125%; color: #0000ff}" & _
                           "-->" & _
                           "<!--" & _
                           " .yellow {background: #ffff99}" & _
                           "-->" & _
                           "<!--" & _
                           " .olive {background: #ccff99}" & _
                           "-->" & _
                           "<!--" & _
                           " .green {background: #99ffcc}" & _
                           "-->" & _
                           "<!--" & _
                           " .aqua {background: #99ffff}" & _
                           "-->" & _
                           "<!--" & _
                           " .blue {background: #99ccff}" & _
                           "-->" & _
                           "<!--" & _
                           " .violet {background: #ccccff}" & _
                           "-->" & _
                           "<!--" & _
                           " .plum {background: #ffccff}" & _
                           "-->" & _
                           "<!--" & _
                           " .pink {background: #ffcccc}" & _
                           "-->" & _
                           "<!--" & _
                           " .orange {background: #ffcc99}" & _
                           "-->" & _
                           "<!--" & _
                           " .indent1 {margin-left: .125in}" & _
                           "-->" & _
                           "<!--" & _
                           " .indent2 {margin-left: .25in}" & _
                           "-->" & _
                           "<!--" & _
                           " .indent3 {margin-left: .375in}" & _
                           "-->" & _
                           "<!--" & _
                           " .indent4 {margin-left: .5in}" & _
                           "-->" & _
                           "<!--" & _
                           " .indent5 {margin-left: .625in}" & _
                           "-->" & _
                           "<!--" & _
                           " body {font-size: 8pt}" & _
                           "-->" & _
                           "<!--" & _
                           " p {font-size: 8pt}" & _
                           "-->" & _
                           "<!--" & _
                           " i {font-style: italic; color: #666666}" & _
                           "-->" & _
                           "<!--" & _
                           " sup {vertical-align: super; font-size: 75%}" & _
                           "-->" & _
                           "<!--" & _
                           " table {border: thin solid #999999}" & _
                           "-->" & _
                           "<!--" & _
                           " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                           "-->" & _
                           "<!--" & _
                           " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                           "-->" & _
                           "</style>" & _
                           "</head>" & _
                           "<body link=""#009900"" vlink=""#009900"">" & _
                             g_sBaseFont & _
                             oVerseNote.Note & _
                           "</body>" & _
                           "</html>")
                End With
                ' The popup type and parent are recorded before the modal ShowDialog, so they hold
                ' the values for this popup while it is open.
                g_PopupType = PopupTypes.ptNote
                g_PopupParent = PopupParents.ppMain
                FormMain.Text = ""
                FormPopup.Text = "Pocket e-Sword"
                FormPopup.ShowDialog()
                ' After the modal popup closes, the main window is brought back to the foreground
                ' using the stored hMainWnd.
                SetForegroundWindow(hMainWnd)
            Else
                ' Text after the colon becomes the verse number. The reference is built as book
                ' key, space, chapter, colon, verse. With book key "Ruth", chapter 2 and target
                ' "xxxx:7", it reads "Ruth 2:7".
                g_nVerse = CInt(Mid(sTarget, nColon + 1, sTarget.Length - nColon))
                g_sCurrentReference = g_sBookKey & " " & g_nChapter & ":" & g_nVerse
                ButtonReference.Text = g_sCurrentReference
            End If
        Else
            ' With no usable colon, the whole target is shown as the label and passed to
            ' GetPopupStrong.
            If FormPopup Is Nothing Then FormPopup = New PopupForm()
            With FormPopup
                .PictureButtonGo.Visible = True
                .ComboBoxResources.Visible = True
                .LabelPopup.Text = sTarget
                ' The popup's own m_bSkip is set while its resource combo is filled and
                ' preselected, so that form's handlers ignore these programmatic changes.
                .m_bSkip = True
                FillDictionariesComboBox(.ComboBoxResources, True)
                ' The last dictionary chosen in a popup is restored. If the combo is left with
                ' empty text, the first entry is selected and remembered as the new default. With
                ' an empty list, that selection fails and is skipped under Resume Next.
                .ComboBoxResources.Text = g_sPopupStrongKey
                If .ComboBoxResources.Text.Length = 0 Then
                    .ComboBoxResources.SelectedIndex = 0
                    g_sPopupStrongKey = .ComboBoxResources.Text
                End If
                .m_bSkip = False
                .HtmlViewerPopup.ClearType = g_bClearType
                .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, ZoomLevels)
                .HtmlViewerPopup.Clear()
                .HtmlViewerPopup.SetText("<html>" & _
                       "<head>" & _
                       "<style type=""text/css"">" & _
                       "<!--" & _
                       " .title {text-align: center; font-weight: bold; color: #009999}" & _
                       "-->" & _
                       "<!--" & _
                       " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                       "-->" & _
                       "<!--" & _
                       " .greek {font-size: 150%; color: #0000ff}" & _
                       "-->" & _
                       "<!--" & _
                       " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                       "-->" & _
                       "<!--" & _
                       " .latin {font-size: 125%; color: #0000ff}" & _
                       "-->" & _
                       "<!--" & _
                       " .yellow {background: #ffff99}" & _
                       "-->" & _
                       "<!--" & _
                       " .olive {background: #ccff99}" & _
                       "-->" & _
                       "<!--" & _
                       " .green {background: #99ffcc}" & _
                       "-->" & _
                       "<!--" & _
                       " .aqua {background: #99ffff}" & _
                       "-->" & _
                       "<!--" & _
                       " .blue {background: #99ccff}" & _
                       "-->" & _
                       "<!--" & _
                       " .violet {background: #ccccff}" & _
                       "-->" & _
                       "<!--" & _
                       " .plum {background: #ffccff}" & _
                       "-->" & _
                       "<!--" & _
                       " .pink {background: #ffcccc}" & _
                       "-->" & _
                       "<!--" & _
                       " .orange {background: #ffcc99}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent1 {margin-left: .125in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent2 {margin-left: .25in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent3 {margin-left: .375in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent4 {margin-left: .5in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent5 {margin-left: .625in}" & _
                       "-->" & _
                       "<!--" & _
                       " body {font-size: 8pt}" & _
                       "-->" & _
                       "<!--" & _
                       " p {font-size: 8pt}" & _
                       "-->" & _
                       "<!--" & _
                       " i {font-style: italic; color: #666666}" & _
                       "-->" & _
                       "<!--" & _
                       " sup {vertical-align: super; font-size: 75%}" & _
                       "-->" & _
                       "<!--" & _
                       " table {border: thin solid #999999}" & _
                       "-->" & _
                       "<!--" & _
                       " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                       "-->" & _
                       "<!--" & _
                       " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                       "-->" & _
                       "</style>" & _
                       "</head>" & _
                       "<body link=""#009900"" vlink=""#009900"">" & _
                       g_sBaseFont & _
                       GetPopupStrong(.LabelPopup.Text, True) & _
                       "</body>" & _
                       "</html>")
            End With
            g_PopupType = PopupTypes.ptStrong
            g_PopupParent = PopupParents.ppMain
            FormMain.Text = ""
            FormPopup.Text = "Pocket e-Sword"
            ' ShowDialog returns a DialogResult, stored as an Integer and compared with
            ' MsgBoxResult.Ok. Both enums give OK the value 1.
            Dim nResult As Integer = FormPopup.ShowDialog()
            SetForegroundWindow(hMainWnd)
            If nResult = MsgBoxResult.Ok Then
                With FormPopup
                    ' The word shown is whatever the popup's label holds when it closes. It is
                    ' stored as g_sCurrentWord before any dictionary change below.
                    g_sCurrentWord = .LabelPopup.Text
                    ' The Dictionary tab is brought forward before its viewer is filled, so the
                    ' user sees the result.
                    TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageDictionary)
                    HtmlViewerDictionary.Clear()
                    HtmlViewerDictionary.SetText("<html>" & _
                       "<head>" & _
                       "<style type=""text/css"">" & _
                       "<!--" & _
                       " .title {text-align: center; font-weight: bold; color: #009999}" & _
                       "-->" & _
                       "<!--" & _
                       " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                       "-->" & _
                       "<!--" & _
                       " .greek {font-size: 150%; color: #0000ff}" & _
                       "-->" & _
                       "<!--" & _
                       " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                       "-->" & _
                       "<!--" & _
                       " .latin {font-size: 125%; color: #0000ff}" & _
                       "-->" & _
                       "<!--" & _
                       " .yellow {background: #ffff99}" & _
                       "-->" & _
                       "<!--" & _
                       " .olive {background: #ccff99}" & _
                       "-->" & _
                       "<!--" & _
                       " .green {background: #99ffcc}" & _
                       "-->" & _
                       "<!--" & _
                       " .aqua {background: #99ffff}" & _
                       "-->" & _
                       "<!--" & _
                       " .blue {background: #99ccff}" & _
                       "-->" & _
                       "<!--" & _
                       " .violet {background: #ccccff}" & _
                       "-->" & _
                       "<!--" & _
                       " .plum {background: #ffccff}" & _
                       "-->" & _
                       "<!--" & _
                       " .pink {background: #ffcccc}" & _
                       "-->" & _
                       "<!--" & _
                       " .orange {background: #ffcc99}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent1 {margin-left: .125in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent2 {margin-left: .25in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent3 {margin-left: .375in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent4 {margin-left: .5in}" & _
                       "-->" & _
                       "<!--" & _
                       " .indent5 {margin-left: .625in}" & _
                       "-->" & _
                       "<!--" & _
                       " body {font-size: 8pt}" & _
                       "-->" & _
                       "<!--" & _
                       " p {font-size: 8pt}" & _
                       "-->" & _
                       "<!--" & _
                       " i {font-style: italic; color: #666666}" & _
                       "-->" & _
                       "<!--" & _
                       " sup {vertical-align: super; font-size: 75%}" & _
                       "-->" & _
                       "<!--" & _
                       " table {border: thin solid #999999}" & _
                       "-->" & _
                       "<!--" & _
                       " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                       "-->" & _
                       "<!--" & _
                       " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                       "-->" & _
                       "</style>" & _
                       "</head>" & _
                       "<body link=""#009900"" vlink=""#009900"">" & _
                       g_sBaseFont & _
                       GetDictionaryText(g_sCurrentWord) & _
                       "</body>" & _
                       "</html>")
                    ' This is set after g_sCurrentWord so that, if it changes the selected
                    ' dictionary and ComboBoxDictionaries_SelectedIndexChanged runs, that handler
                    ' re-renders the new word from the popup's chosen dictionary.
                    ComboBoxDictionaries.Text = .ComboBoxResources.Text
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a link clicked in the commentary viewer. The target is shown as a reference popup
    ''' with a Bible chooser, and confirming it moves the Bible tab to g_sPopupReference.
    ''' </summary>
    Private Sub HtmlViewerCommentary_HotSpotClick(ByRef Data As Lantaro.Windows.Forms.HTMLData) Handles HtmlViewerCommentary.HotSpotClick
        On Error Resume Next

        Dim sTarget As String = Data.szTarget
        ' Empty targets are ignored. So is the case of no Bibles loaded, where the Bible chooser
        ' would have no entry to select.
        If sTarget.Length = 0 Then Exit Sub
        If Bibles.Count = 0 Then Exit Sub

        If FormPopup Is Nothing Then FormPopup = New PopupForm()
        With FormPopup
            .PictureButtonGo.Visible = True
            .ComboBoxResources.Visible = True
            ' Underscores become spaces only in the label. The raw target, underscores included,
            ' is what GetPopupReference receives.
            .LabelPopup.Text = sTarget.Replace("_", " ")
            .m_bSkip = True
            ' The popup's m_bSkip is set around this fill and preselection, as in the dictionary
            ' popup. The last chosen Bible is restored, or the first one is used if the combo text
            ' ends up empty.
            FillBiblesComboBox(.ComboBoxResources, False, False)
            .ComboBoxResources.Text = g_sPopupBibleKey
            If .ComboBoxResources.Text.Length = 0 Then
                .ComboBoxResources.SelectedIndex = 0
                g_sPopupBibleKey = .ComboBoxResources.Text
            End If
            .m_bSkip = False
            .HtmlViewerPopup.ClearType = g_bClearType
            .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, ZoomLevels)
            .HtmlViewerPopup.Clear()
            .HtmlViewerPopup.SetText("<html>" & _
               "<head>" & _
               "<style type=""text/css"">" & _
               "<!--" & _
               " .title {text-align: center; font-weight: bold; color: #009999}" & _
               "-->" & _
               "<!--" & _
               " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
               "-->" & _
               "<!--" & _
               " .greek {font-size: 150%; color: #0000ff}" & _
               "-->" & _
               "<!--" & _
               " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
               "-->" & _
               "<!--" & _
               " .latin {font-size: 125%; color: #0000ff}" & _
               "-->" & _
               "<!--" & _
               " .yellow {background: #ffff99}" & _
               "-->" & _
               "<!--" & _
               " .olive {background: #ccff99}" & _
               "-->" & _
               "<!--" & _
               " .green {background: #99ffcc}" & _
               "-->" & _
               "<!--" & _
               " .aqua {background: #99ffff}" & _
               "-->" & _
               "<!--" & _
               " .blue {background: #99ccff}" & _
               "-->" & _
               "<!--" & _
               " .violet {background: #ccccff}" & _
               "-->" & _
               "<!--" & _
               " .plum {background: #ffccff}" & _
               "-->" & _
               "<!--" & _
               " .pink {background: #ffcccc}" & _
               "-->" & _
               "<!--" & _
               " .orange {background: #ffcc99}" & _
               "-->" & _
               "<!--" & _
               " .indent1 {margin-left: .125in}" & _
               "-->" & _
               "<!--" & _
               " .indent2 {margin-left: .25in}" & _
               "-->" & _
               "<!--" & _
               " .indent3 {margin-left: .375in}" & _
               "-->" & _
               "<!--" & _
               " .indent4 {margin-left: .5in}" & _
               "-->" & _
               "<!--" & _
               " .indent5 {margin-left: .625in}" & _
               "-->" & _
               "<!--" & _
               " body {font-size: 8pt}" & _
               "-->" & _
               "<!--" & _
               " p {font-size: 8pt}" & _
               "-->" & _
               "<!--" & _
               " i {font-style: italic; color: #666666}" & _
               "-->" & _
               "<!--" & _
               " sup {vertical-align: super; font-size: 75%}" & _
               "-->" & _
               "<!--" & _
               " table {border: thin solid #999999}" & _
               "-->" & _
               "<!--" & _
               " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
               "-->" & _
               "<!--" & _
               " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
               "-->" & _
               "</style>" & _
               "</head>" & _
               "<body link=""#009900"" vlink=""#009900"">" & _
               g_sBaseFont & _
               GetPopupReference(sTarget, True) & _
               "</body>" & _
               "</html>")
        End With
        ' The reference popup type is recorded before showing, matching the other popups opened
        ' from the main form.
        g_PopupType = PopupTypes.ptReference
        g_PopupParent = PopupParents.ppMain
        FormMain.Text = ""
        FormPopup.Text = "Pocket e-Sword"
        Dim nResult As Integer = FormPopup.ShowDialog()
        SetForegroundWindow(hMainWnd)
        ' Only an OK result switches to the Bible tab and moves there. The target is
        ' g_sPopupReference rather than sTarget, and False is passed as MoveToReference's second
        ' argument.
        If nResult = MsgBoxResult.Ok Then
            With FormPopup
                TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageBible)
                MoveToReference(g_sPopupReference, False)
            End With
        End If
    End Sub

End Class
