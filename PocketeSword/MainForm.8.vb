' Menu, toolbar and tab handlers for the main window. Each one changes shared navigation and
' display globals (book, chapter, verse, current reference, resource path, zoom level) or opens
' one of the reused modal forms. Dialogs follow one pattern: the form is created once and kept,
' its controls are filled from the globals, and the main caption is cleared while the dialog shows
' the product title. After the dialog closes, SetForegroundWindow brings the main window back, and
' the result is copied back into the globals. Almost every path ends in MoveToReference, which
' redraws the views for the chosen reference. Every handler runs under On Error Resume Next, so a
' failing step is skipped and the rest still run.
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data.SqlServerCe
Imports System.IO
Imports Lantaro.Windows.Forms

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Bible Declarations

    'Resource Reference Declarations


    'Rabbit Trail Declarations

    Private Sub MenuItemPrevious4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrevious4.Click
        ' Menu item N subtracts N minus one from the trail index before calling
        ' RabbitTrailPrevious, so item 4 subtracts 3. The index is not range-checked here.
        On Error Resume Next
        m_nRabbitTrailIndex -= 3
        RabbitTrailPrevious()
    End Sub

    ''' <summary>
    ''' Same pattern as item 4, with an offset of 4.
    ''' </summary>
    Private Sub MenuItemPrevious5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrevious5.Click
        On Error Resume Next
        m_nRabbitTrailIndex -= 4
        RabbitTrailPrevious()
    End Sub

    ''' <summary>
    ''' Same pattern, with an offset of 5.
    ''' </summary>
    Private Sub MenuItemPrevious6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrevious6.Click
        On Error Resume Next
        m_nRabbitTrailIndex -= 5
        RabbitTrailPrevious()
    End Sub

    ''' <summary>
    ''' Same pattern, with an offset of 6.
    ''' </summary>
    Private Sub MenuItemPrevious7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrevious7.Click
        On Error Resume Next
        m_nRabbitTrailIndex -= 6
        RabbitTrailPrevious()
    End Sub

    ''' <summary>
    ''' Same pattern, with an offset of 7.
    ''' </summary>
    Private Sub MenuItemPrevious8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrevious8.Click
        On Error Resume Next
        m_nRabbitTrailIndex -= 7
        RabbitTrailPrevious()
    End Sub

    ''' <summary>
    ''' Same pattern, with an offset of 8.
    ''' </summary>
    Private Sub MenuItemPrevious9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPrevious9.Click
        On Error Resume Next
        m_nRabbitTrailIndex -= 8
        RabbitTrailPrevious()
    End Sub

    ''' <summary>
    ''' Lets the user pick the resource folder from a tree of folders under the Personal folder,
    ''' then reloads resources. If nothing loads, the picker is shown again; if the user cancels
    ''' before anything has ever loaded, the application exits.
    ''' </summary>
    Private Sub MenuItemResourcePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemResourcePath.Click
        On Error Resume Next
        Dim nResult As Integer
        ' The form is created once and reused, so values such as m_nodSelected carry over between
        ' calls.
        If FormResource Is Nothing Then FormResource = New ResourceForm
        With FormResource
            .LabelResourcePath.Text = "Resource Location"
            Cursor.Current = Cursors.WaitCursor
            ' Only the direct subfolders of the Personal folder become root nodes;
            ' FillFolderTreeView adds the deeper levels under each one.
            Dim asPaths() As String = Directory.GetDirectories(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
            Dim sPath As String
            Dim oDirectoryInfo As DirectoryInfo
            Dim nodThis As TreeNode
            ' BeginUpdate stops the tree from repainting while it is cleared and rebuilt.
            ' EndUpdate below allows repainting again.
            .TreeViewExplorer.BeginUpdate()
            .TreeViewExplorer.CollapseAll()
            .TreeViewExplorer.Nodes.Clear()
            If asPaths.Length > 0 Then
                For Each sPath In asPaths
                    oDirectoryInfo = New DirectoryInfo(sPath)
                    nodThis = New TreeNode(Path.GetFileName(sPath))
                    ' The node's Tag keeps the full path. Later steps compare it with
                    ' g_sResourcePath and copy it back into that global.
                    nodThis.Tag = sPath
                    ' Folders with the Temporary attribute get image 1; all others get image 0.
                    If (oDirectoryInfo.Attributes And FileAttributes.Temporary) = FileAttributes.Temporary Then
                        nodThis.ImageIndex = 1
                        nodThis.SelectedImageIndex = 1
                    Else
                        nodThis.ImageIndex = 0
                        nodThis.SelectedImageIndex = 0
                    End If
                    .TreeViewExplorer.Nodes.Add(nodThis)
                    ' The root node whose path equals the current resource path is selected when
                    ' the tree is shown. Only root nodes are checked here.
                    If nodThis.Tag = g_sResourcePath Then .m_nodSelected = nodThis
                    .FillFolderTreeView(nodThis, sPath)
                Next
            End If
            .TreeViewExplorer.SelectedNode = .m_nodSelected
            .TreeViewExplorer.EndUpdate()
            .TreeViewExplorer.Focus()
            Cursor.Current = Cursors.Default
        End With
        ' The main caption is blanked while the dialog carries the product title, so only one
        ' window shows the title at a time.
        FormMain.Text = ""
        FormResource.Text = "Pocket e-Sword"
        nResult = FormResource.ShowDialog
        ' Brings the main window back to the front after the modal dialog closes.
        SetForegroundWindow(hMainWnd)
        Select Case nResult
            Case Windows.Forms.DialogResult.OK
                With FormResource
                    ' The chosen folder path is stored in the global before LoadResources, which
                    ' then loads from that folder.
                    g_sResourcePath = .m_nodSelected.Tag
                    Cursor.Current = Cursors.WaitCursor
                    LoadResources()
                    Cursor.Current = Cursors.Default
                    If m_bResources = True Then
                        If Bibles.Count > 0 Then
                            ' The chapter is zeroed before MoveToReference is called again for the
                            ' current reference.
                            g_nChapter = 0
                            MoveToReference(g_sCurrentReference, False)
                        End If
                    Else
                        ' If no resources loaded, the handler calls itself and shows the picker
                        ' again. This repeats until loading succeeds or the user cancels.
                        MenuItemResourcePath_Click(Nothing, Nothing)
                    End If
                End With
            Case Else
                ' m_bResources still False means no resource set has ever loaded, so the
                ' application cannot go on and exits.
                If m_bResources = False Then
                    'Initial execution of LoadResources()
                    Application.Exit()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Opens the memory-verse dialog for today's date. The review and edit buttons are enabled only
    ''' when that date has verses.
    ''' </summary>
    Private Sub MenuItemScriptureMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemScriptureMemory.Click
        On Error Resume Next
        Dim bEnable As Boolean
        Dim nResult As Integer
        If FormMemorize Is Nothing Then FormMemorize = New MemorizeForm
        With FormMemorize
            .DateTimePickerMemorize.Value = Today
            ' Seeds the Visual Basic random generator from the system timer before the form fills
            ' its list.
            Randomize()
            .DateTimePickerMemorize.Value = Today
            .FillMemoryVersesListView(.DateTimePickerMemorize.Value)
            ' Example: with zero list items all six buttons are disabled; with one or more they
            ' are all enabled.
            bEnable = IIf(.ListViewMemorize.Items.Count >= 1, True, False)
            .ButtonEdit.Enabled = bEnable
            .ButtonBlanks.Enabled = bEnable
            .ButtonLetter.Enabled = bEnable
            .ButtonPosition.Enabled = bEnable
            .ButtonReference.Enabled = bEnable
            .ButtonReview.Enabled = bEnable
        End With
        FormMain.Text = ""
        FormMemorize.Text = "Pocket e-Sword"
        nResult = FormMemorize.ShowDialog
        SetForegroundWindow(hMainWnd)
    End Sub

    ''' <summary>
    ''' Each text-size handler stores its zoom level in g_nHtmlTextSize, applies it to the Bible,
    ''' commentary and dictionary viewers, and checks only its own menu item.
    ''' </summary>
    Private Sub MenuItemTextLarger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemTextLarger.Click
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the viewers re-render.
        Application.DoEvents()
        g_nHtmlTextSize = ZoomLevels.Larger
        HtmlViewerBible.ZoomLevel = g_nHtmlTextSize
        HtmlViewerCommentary.ZoomLevel = g_nHtmlTextSize
        HtmlViewerDictionary.ZoomLevel = g_nHtmlTextSize
        MenuItemTextLargest.Checked = False
        MenuItemTextLarger.Checked = True
        MenuItemTextMedium.Checked = False
        MenuItemTextSmaller.Checked = False
        MenuItemTextSmallest.Checked = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as Larger, using the Largest zoom level.
    ''' </summary>
    Private Sub MenuItemTextLargest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemTextLargest.Click
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        g_nHtmlTextSize = ZoomLevels.Largest
        HtmlViewerBible.ZoomLevel = g_nHtmlTextSize
        HtmlViewerCommentary.ZoomLevel = g_nHtmlTextSize
        HtmlViewerDictionary.ZoomLevel = g_nHtmlTextSize
        MenuItemTextLargest.Checked = True
        MenuItemTextLarger.Checked = False
        MenuItemTextMedium.Checked = False
        MenuItemTextSmaller.Checked = False
        MenuItemTextSmallest.Checked = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as Larger, using the Medium zoom level.
    ''' </summary>
    Private Sub MenuItemTextMedium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemTextMedium.Click
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        g_nHtmlTextSize = ZoomLevels.Medium
        HtmlViewerBible.ZoomLevel = g_nHtmlTextSize
        HtmlViewerCommentary.ZoomLevel = g_nHtmlTextSize
        HtmlViewerDictionary.ZoomLevel = g_nHtmlTextSize
        MenuItemTextLargest.Checked = False
        MenuItemTextLarger.Checked = False
        MenuItemTextMedium.Checked = True
        MenuItemTextSmaller.Checked = False
        MenuItemTextSmallest.Checked = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as Larger, using the Smaller zoom level.
    ''' </summary>
    Private Sub MenuItemTextSmaller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemTextSmaller.Click
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        g_nHtmlTextSize = ZoomLevels.Smaller
        HtmlViewerBible.ZoomLevel = g_nHtmlTextSize
        HtmlViewerCommentary.ZoomLevel = g_nHtmlTextSize
        HtmlViewerDictionary.ZoomLevel = g_nHtmlTextSize
        MenuItemTextLargest.Checked = False
        MenuItemTextLarger.Checked = False
        MenuItemTextMedium.Checked = False
        MenuItemTextSmaller.Checked = True
        MenuItemTextSmallest.Checked = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as Larger, using the Smallest zoom level.
    ''' </summary>
    Private Sub MenuItemTextSmallest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemTextSmallest.Click
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        g_nHtmlTextSize = ZoomLevels.Smallest
        HtmlViewerBible.ZoomLevel = g_nHtmlTextSize
        HtmlViewerCommentary.ZoomLevel = g_nHtmlTextSize
        HtmlViewerDictionary.ZoomLevel = g_nHtmlTextSize
        MenuItemTextLargest.Checked = False
        MenuItemTextLarger.Checked = False
        MenuItemTextMedium.Checked = False
        MenuItemTextSmaller.Checked = False
        MenuItemTextSmallest.Checked = True
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub PictureButtonChapterPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim sReference As String
        ' In Compare mode the buttons step one verse at a time, because that view lines up a
        ' single verse across Bibles. Otherwise they step a whole chapter.
        If g_sBibleKey = "Compare" Then
            sReference = GotoPreviousVerse()
        Else
            sReference = GotoPreviousChapter()
        End If
        MoveToReference(sReference, False)
    End Sub

    Private Sub PictureButtonChapterNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim sReference As String
        If g_sBibleKey = "Compare" Then
            sReference = GotoNextVerse()
        Else
            sReference = GotoNextChapter()
        End If
        MoveToReference(sReference, False)
    End Sub

    Private Sub PictureButtonFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The dialog is declared before On Error Resume Next and disposed at the end whatever the
        ' result.
        Dim ofdOpen As New OpenFileDialog
        On Error Resume Next
        With ofdOpen
            .Filter = "Rich Text Files (*.rtf)|*.rtf"
            .FilterIndex = 1
            .InitialDirectory = g_sNotesPath
        End With
        If ofdOpen.ShowDialog = DialogResult.OK Then
            ' The chosen file's folder becomes the new notes path. The files combo is refilled
            ' from that folder and then set to the file's name without its extension.
            g_sNoteFilename = ofdOpen.FileName
            g_sNotesPath = Path.GetDirectoryName(g_sNoteFilename)
            FillFilesComboBox(ComboBoxFiles)
            ComboBoxFiles.Text = Path.GetFileNameWithoutExtension(g_sNoteFilename)
        End If
        ofdOpen.Dispose()
    End Sub

    Private Sub PictureButtonFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Nothing is saved until a note filename has been set. The editor contents are written as
        ' RTF to that file.
        If g_sNoteFilename.Length > 0 Then RichInkEditor.SaveFile(g_sNoteFilename, RichInkStreamType.Rtf)
    End Sub

    ''' <summary>
    ''' Changes the menu, toolbar buttons, on-screen keyboard (SIP) and popup context menu to suit
    ''' the tab just selected. Callers set m_bSkip to change tabs from code without running this.
    ''' </summary>
    Private Sub TabControlResources_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlResources.SelectedIndexChanged
        On Error Resume Next
        If m_bSkip Then Exit Sub
        Select Case TabControlResources.SelectedIndex
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                ' The on-screen keyboard is hidden on the reading tabs, and shown only on the
                ' editor tab.
                If g_bDisplaySIP = True Then
                    g_bDisplaySIP = False
                    DisplaySIP(g_bDisplaySIP)
                End If
                If Not Me.Menu Is MainMenuBible Then
                    Me.Menu = MainMenuBible
                End If
                DisplayToolbarButtons(True)
                ' The popup menu has four base items plus the search item. The search item is kept
                ' only on the Bible tab, so the counts 4 and 5 show whether it is present and stop
                ' it being added or removed twice.
                If ContextMenuPopupHtml.MenuItems.Count = 4 Then
                    ContextMenuPopupHtml.MenuItems.Add(MenuItemPopupHtmlSearch)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                If g_bDisplaySIP = True Then
                    g_bDisplaySIP = False
                    DisplaySIP(g_bDisplaySIP)
                End If
                DisplayToolbarButtons(False)
                If Not Me.Menu Is MainMenuBible Then
                    Me.Menu = MainMenuBible
                End If
                If ContextMenuPopupHtml.MenuItems.Count = 5 Then
                    ContextMenuPopupHtml.MenuItems.Remove(MenuItemPopupHtmlSearch)
                End If
                ' The book combo is filled only the first time it is found empty.
                If ComboBoxBook.Items.Count = 0 Then
                    Application.DoEvents()
                    FillBooksComboBox(ComboBoxBook, True)
                End If
                ' The commentary combos are set to the global book, chapter and verse. DoEvents
                ' between the assignments lets each combo's change messages run before the next
                ' combo is set.
                ComboBoxBook.Text = GetBookKey(g_nBookID)
                Application.DoEvents()
                ComboBoxChapter.Text = g_nChapter
                Application.DoEvents()
                ComboBoxVerse.Text = g_nVerse
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                If g_bDisplaySIP = True Then
                    g_bDisplaySIP = False
                    DisplaySIP(g_bDisplaySIP)
                End If
                DisplayToolbarButtons(False)
                If Not Me.Menu Is MainMenuBible Then
                    Me.Menu = MainMenuBible
                End If
                If ContextMenuPopupHtml.MenuItems.Count = 5 Then
                    ContextMenuPopupHtml.MenuItems.Remove(MenuItemPopupHtmlSearch)
                End If
            ' The editor tab hides the Bible toolbar buttons, switches to the editor menu and
            ' shows the on-screen keyboard for typing.
            Case TabControlResources.TabPages.IndexOf(TabPageEditor)
                DisplayToolbarButtons(False)
                Me.Menu = MainMenuEditor
                g_bDisplaySIP = True
                DisplaySIP(g_bDisplaySIP)
            Case Else
        End Select
    End Sub

    Private Sub ToolBarBible_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBarBible.ButtonClick
        On Error Resume Next
        ' The toolbar buttons are told apart by reference. Previous and Next walk the trail of
        ' visited references.
        If e.Button.Equals(ToolBarButtonPrevious) Then
            RabbitTrailPrevious()
        ElseIf e.Button.Equals(ToolBarButtonNext) Then
            RabbitTrailNext()
        ElseIf e.Button.Equals(ToolBarButtonSearch) Then
            Dim nResult As Integer
            If FormSearch Is Nothing Then FormSearch = New SearchForm
            With FormSearch
                .LabelSearch.Text = "Search " & g_sBibleKey
                ' The start and end book combos are filled only once for the reused search form.
                If .ComboBoxStart.Items.Count = 0 Then
                    FillBooksComboBox(.ComboBoxStart, False)
                    FillBooksComboBox(.ComboBoxEnd, False)
                End If
                ' With no previous results, both range combos are set to the current book. The
                ' form's m_bSkip is set during this so its own change handlers do not act on the
                ' assignments.
                If SearchList.Count = 0 Then
                    .m_bSkip = True
                    .ComboBoxStart.Text = GetBookTitle(g_nBookID)
                    .ComboBoxEnd.Text = GetBookTitle(g_nBookID)
                    .m_bSkip = False
                    .RadioButtonBible.Checked = False
                    .RadioButtonOld.Checked = False
                    .RadioButtonNew.Checked = False
                End If
                .HtmlViewerSearch.ClearType = g_bClearType
                .Menu = Nothing
            End With
            FormMain.Text = ""
            FormSearch.Text = "Pocket e-Sword"
            nResult = FormSearch.ShowDialog
            SetForegroundWindow(hMainWnd)
            If nResult = Windows.Forms.DialogResult.OK Then
                With FormSearch
                    If .ListBoxSearch.Items.Count > 0 Then
                        ' If nothing is selected the first result is used. SearchList is moved to
                        ' that reference so the previous and next search buttons continue from it.
                        Dim oSearch As SearchClass = .ListBoxSearch.SelectedItem
                        If oSearch Is Nothing Then
                            oSearch = .ListBoxSearch.Items(0)
                        End If
                        SearchList.SetIndex(oSearch.Reference)
                        MoveToReference(oSearch.Reference, False)
                        ' The search-step buttons are enabled only after a result has been chosen,
                        ' so SearchList is not empty when they are used.
                        ToolBarButtonSearchPrevious.Enabled = True
                        ToolBarButtonSearchNext.Enabled = True
                    End If
                End With
            Else
                With FormSearch
                    ' A cancelled dialog clears the old search only if the form set
                    ' m_bSearchReset. That also empties SearchList and disables the step buttons.
                    If .m_bSearchReset = True Then
                        .TextBoxSearch.Text = ""
                        .RadioButtonAll.Checked = True
                        .CheckBoxPartial.Checked = False
                        .TextBoxExclude.Text = ""
                        .LabelFound.Text = "0 verses found"
                        .HtmlViewerSearch.Clear()
                        .RadioButtonBible.Checked = False
                        .RadioButtonOld.Checked = False
                        .RadioButtonNew.Checked = False
                        With .ListBoxSearch
                            .Items.Clear()
                            .DisplayMember = "Reference"
                        End With
                        SearchList.Clear()
                        ToolBarButtonSearchPrevious.Enabled = False
                        ToolBarButtonSearchNext.Enabled = False
                    End If
                End With
            End If
        ElseIf e.Button.Equals(ToolBarButtonSearchPrevious) Then
            ' Steps through the stored results. These buttons are enabled only while SearchList
            ' holds results.
            Dim oSearch As SearchClass = SearchList.GetPrevious
            MoveToReference(oSearch.Reference, False)
        ElseIf e.Button.Equals(ToolBarButtonSearchNext) Then
            Dim oSearch As SearchClass = SearchList.GetNext
            MoveToReference(oSearch.Reference, False)
        ElseIf e.Button.Equals(ToolBarButtonBookmarks) Then
            If FormBookmarks Is Nothing Then FormBookmarks = New BookmarksForm
            With FormBookmarks
                ' Collections are loaded once. If the saved collection key matches no entry the
                ' text stays empty, so the first collection is selected and its key is saved.
                If .ComboBoxCollections.Items.Count = 0 Then
                    FillBookmarkCollectionsComboBox(.ComboBoxCollections)
                    .ComboBoxCollections.Text = g_sBookmarkCollectionKey
                    If .ComboBoxCollections.Text.Length = 0 Then
                        .ComboBoxCollections.SelectedIndex = 0
                        g_sBookmarkCollectionKey = .ComboBoxCollections.Text
                    End If
                End If
                .ButtonAdd.Text = "Add " & g_sCurrentReference
                .Menu = Nothing
            End With
            FormMain.Text = ""
            FormBookmarks.Text = "Pocket e-Sword"
            Dim nResult As Integer = FormBookmarks.ShowDialog
            SetForegroundWindow(hMainWnd)
            ' OK navigates to the selected bookmark, whose item text is the reference. Yes adds
            ' the current reference to the selected collection.
            If nResult = Windows.Forms.DialogResult.OK Then
                With FormBookmarks
                    If .ListViewBookmarks.SelectedIndices.Count > 0 Then
                        Dim oListViewItem As ListViewItemExt = .ListViewBookmarks.Items(.ListViewBookmarks.SelectedIndices(0))
                        MoveToReference(oListViewItem.Text, False)
                    End If
                End With
            ElseIf nResult = Windows.Forms.DialogResult.Yes Then
                With FormBookmarks
                    Dim oCollection As CollectionClass = .ComboBoxCollections.SelectedItem
                    Dim nID As Integer = AddBookmark(g_sCurrentReference, oCollection.ID)
                    ' The returned ID is greater than zero only when the bookmark was stored; the
                    ' new list item then keeps that ID.
                    If nID > 0 Then
                        .ListViewBookmarks.Items.Add(New ListViewItemExt(g_sCurrentReference, nID))
                    End If
                End With
            End If
        ElseIf e.Button.Equals(ToolBarButtonHighlight) Then
            If FormHighlight Is Nothing Then FormHighlight = New HighlightForm
            With FormHighlight
                .LabelHighlight.Text = "Highlight (" & g_sCurrentReference & ")"
                .RadioButtonDelete.Text = "Delete Highlight (" & g_sCurrentReference & ")"
            End With
            FormMain.Text = ""
            FormHighlight.Text = "Pocket e-Sword"
            Dim nResult As Integer = FormHighlight.ShowDialog
            SetForegroundWindow(hMainWnd)
            If nResult = Windows.Forms.DialogResult.OK Then
                With FormHighlight
                    ' The old highlight is always deleted first, so each verse keeps at most one
                    ' colour. If no colour button is checked, for example when Delete is chosen,
                    ' the verse ends up with no highlight.
                    DeleteHighlight(g_nBookID, g_nChapter, g_nVerse)
                    If .RadioButtonYellow.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "yellow")
                    ElseIf .RadioButtonOlive.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "olive")
                    ElseIf .RadioButtonGreen.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "green")
                    ElseIf .RadioButtonAqua.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "aqua")
                    ElseIf .RadioButtonBlue.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "blue")
                    ElseIf .RadioButtonViolet.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "violet")
                    ElseIf .RadioButtonPlum.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "plum")
                    ElseIf .RadioButtonPink.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "pink")
                    ElseIf .RadioButtonOrange.Checked = True Then
                        AddHighlight(g_nBookID, g_nChapter, g_nVerse, "orange")
                    End If
                    ' Passing True redraws the same reference so the new highlight shows.
                    MoveToReference(g_sCurrentReference, True)
                End With
            End If
        ElseIf e.Button.Equals(ToolBarButtonVerseNote) Then
            If FormVerseNote Is Nothing Then FormVerseNote = New VerseNoteForm
            With FormVerseNote
                .LabelVerseNote.Text = "Verse Note (" & g_sCurrentReference & ")"
                ' VerseNotes is looked up with the verse number as a string, so it holds the notes
                ' for the chapter on screen.
                Dim oVerseNote As VerseNoteClass = VerseNotes.Item(CStr(g_nVerse))
                If oVerseNote Is Nothing = False Then
                    .TextBoxVerseNote.Text = oVerseNote.Note
                Else
                    .TextBoxVerseNote.Text = ""
                    .TextBoxVerseNote.Focus()
                End If
            End With
            FormMain.Text = ""
            FormVerseNote.Text = "Pocket e-Sword"
            Dim nResult As Integer = FormVerseNote.ShowDialog
            SetForegroundWindow(hMainWnd)
            If nResult = Windows.Forms.DialogResult.OK Then
                With FormVerseNote
                    ' Saving deletes the old note and stores the text only if it is not empty.
                    ' Clearing the box and pressing OK therefore removes the note.
                    DeleteVerseNote(g_nBookID, g_nChapter, g_nVerse)
                    Dim sNote As String = .TextBoxVerseNote.Text
                    If sNote.Length > 0 Then
                        AddVerseNote(g_nBookID, g_nChapter, g_nVerse, sNote)
                    End If
                    MoveToReference(g_sCurrentReference, True)
                End With
            End If
        End If
    End Sub

End Class
