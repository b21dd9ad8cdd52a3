' Handles resource setup and navigation for the main form. It loads the Bible, commentary,
' dictionary and devotional collections into tabs and combo boxes, moves the Bible view to a
' reference, and walks a history trail of visited references. MoveToReference is the central path:
' the key handlers and trail methods produce a reference string, and MoveToReference parses it
' into the shared book, chapter and verse globals, re-renders or scrolls the Bible viewer, records
' it in RabbitTrail and rebuilds the browse menus. m_nRabbitTrailIndex and m_bRabbitTrailSkip are
' shared by MoveToReference and the trail methods, which set the skip flag around their call so a
' replayed entry is not appended again. Every method uses On Error Resume Next, so a failing
' statement is skipped and execution continues with the next one.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports Lantaro.Windows.Forms

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the Previous and Next drop-down menus from the trail around m_nRabbitTrailIndex.
    ''' Each menu reuses ten fixed menu items whose Text is rewritten, so at most ten entries are
    ''' shown on each side.
    ''' </summary>
    Private Sub BuildBrowseMenus()

        On Error Resume Next

        Dim miPrevious As Menu.MenuItemCollection
        Dim miNext As Menu.MenuItemCollection
        Dim i, j, nCount As Integer

        ' The collection is cleared first because the same MenuItem objects are re-added below,
        ' and entries from the last build must not stay in the menu.
        miPrevious = ContextMenuPrevious.MenuItems
        miPrevious.Clear()
        j = 0
        ' Walks backwards so the nearest earlier entry comes first. With the index at 3, the items
        ' show RabbitTrail(2), then (1), then (0). With the index at 0 the loop does not run and
        ' the menu stays empty.
        For i = m_nRabbitTrailIndex To 1 Step -1
            j += 1
            Select Case j
                Case 1
                    MenuItemPrevious1.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious1)
                Case 2
                    MenuItemPrevious2.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious2)
                Case 3
                    MenuItemPrevious3.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious3)
                Case 4
                    MenuItemPrevious4.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious4)
                Case 5
                    MenuItemPrevious5.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious5)
                Case 6
                    MenuItemPrevious6.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious6)
                Case 7
                    MenuItemPrevious7.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious7)
                Case 8
                    MenuItemPrevious8.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious8)
                Case 9
                    MenuItemPrevious9.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious9)
                Case 10
                    MenuItemPrevious10.Text = RabbitTrail(i - 1).Reference
                    miPrevious.Add(MenuItemPrevious10)
            End Select
            ' Stops after the tenth item because only ten menu items exist.
            If j = 10 Then
                Exit For
            End If
        Next
        miPrevious = Nothing

        miNext = ContextMenuNext.MenuItems
        miNext.Clear()
        j = 0
        nCount = RabbitTrail.Count
        ' The loop starts at index + 2 because the body reads i - 1, so it lists entries index+1
        ' through Count-1. For example, index 2 of 5 entries lists RabbitTrail(3) and (4). When
        ' the index is the last entry, the loop does not run.
        For i = m_nRabbitTrailIndex + 2 To nCount Step 1
            j += 1
            Select Case j
                Case 1
                    MenuItemNext1.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext1)
                Case 2
                    MenuItemNext2.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext2)
                Case 3
                    MenuItemNext3.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext3)
                Case 4
                    MenuItemNext4.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext4)
                Case 5
                    MenuItemNext5.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext5)
                Case 6
                    MenuItemNext6.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext6)
                Case 7
                    MenuItemNext7.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext7)
                Case 8
                    MenuItemNext8.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext8)
                Case 9
                    MenuItemNext9.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext9)
                Case 10
                    MenuItemNext10.Text = RabbitTrail(i - 1).Reference
                    miNext.Add(MenuItemNext10)
            End Select
            If j = 10 Then
                Exit For
            End If
        Next
        miNext = Nothing

    End Sub

    ''' <summary>
    ''' Shows or hides the toolbar's navigation, search, bookmark, highlight and verse-note buttons
    ''' together, all following bShow.
    ''' </summary>
    Private Sub DisplayToolbarButtons(ByVal bShow As Boolean)

        On Error Resume Next

        ToolBarButtonPrevious.Visible = bShow
        ToolBarButtonNext.Visible = bShow
        ToolBarButtonSep1.Visible = bShow
        ToolBarButtonSearch.Visible = bShow
        ToolBarButtonSearchPrevious.Visible = bShow
        ToolBarButtonSearchNext.Visible = bShow
        ToolBarButtonSep2.Visible = bShow
        ToolBarButtonBookmarks.Visible = bShow
        ' The highlight button changes only when the OS major version is above 3. On older
        ' versions its visibility is left as it was.
        If Environment.OSVersion.Version.Major > 3 Then
            ToolBarButtonHighlight.Visible = bShow
        End If
        ToolBarButtonVerseNote.Visible = bShow

    End Sub

    ''' <summary>
    ''' Pages the selected tab's content down. The HTML viewers use PageDown, and the ink editor
    ''' gets a scroll message sent to an inner window.
    ''' </summary>
    Private Sub DownKeyPress(ByVal sender As Object, ByVal e As EventArgs)

        On Error Resume Next

        Dim hWndCapture, hWndContent As IntPtr

        ' Tab positions are looked up with IndexOf at run time because LoadResources removes and
        ' re-adds pages, so a page's index depends on which resources were found.
        Select Case TabControlResources.SelectedIndex
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                HtmlViewerBible.PageDown()
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                HtmlViewerCommentary.PageDown()
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                HtmlViewerDictionary.PageDown()
            Case TabControlResources.TabPages.IndexOf(TabPageEditor)
                ' Briefly capturing the mouse makes the editor the capture window, so GetCapture
                ' returns its handle. Capture is released right after.
                RichInkEditor.Capture = True
                hWndCapture = GetCapture()
                RichInkEditor.Capture = False
                ' Follows the first-child chain three levels down from the editor's handle to
                ' reach the window that receives WM_VSCROLL.
                hWndContent = GetWindow(hWndCapture, GW_CHILD)
                hWndContent = GetWindow(hWndContent, GW_CHILD)
                hWndContent = GetWindow(hWndContent, GW_CHILD)
                ' UpKeyPress sends the same message and differs only in this third argument
                ' (SB_PAGEDOWN here, SB_PAGEUP there).
                SendMessage(hWndContent, WM_VSCROLL, SB_PAGEDOWN, 0)
        End Select

    End Sub

    ''' <summary>
    ''' Works on the Bible tab only. It steps back one verse in Compare mode or one chapter
    ''' otherwise, then goes through MoveToReference so the trail and menus are updated as well.
    ''' </summary>
    Private Sub LeftKeyPress(ByVal sender As Object, ByVal e As EventArgs)

        On Error Resume Next

        Dim sReference As String

        If TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageBible) Then
            If g_sBibleKey = "Compare" Then
                sReference = GotoPreviousVerse()
            Else
                sReference = GotoPreviousChapter()
            End If
            MoveToReference(sReference)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors LeftKeyPress but steps forward, by one verse in Compare mode and by one chapter
    ''' otherwise.
    ''' </summary>
    Private Sub RightKeyPress(ByVal sender As Object, ByVal e As EventArgs)

        On Error Resume Next

        Dim sReference As String

        If TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageBible) Then
            If g_sBibleKey = "Compare" Then
                sReference = GotoNextVerse()
            Else
                sReference = GotoNextChapter()
            End If
            MoveToReference(sReference)
        End If

    End Sub

    ''' <summary>
    ''' Same as DownKeyPress but pages up, with SB_PAGEUP sent to the editor's inner window.
    ''' </summary>
    Private Sub UpKeyPress(ByVal sender As Object, ByVal e As EventArgs)

        On Error Resume Next

        Dim hWndCapture, hWndContent As IntPtr

        Select Case TabControlResources.SelectedIndex
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                HtmlViewerBible.PageUp()
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                HtmlViewerCommentary.PageUp()
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                HtmlViewerDictionary.PageUp()
            Case TabControlResources.TabPages.IndexOf(TabPageEditor)
                RichInkEditor.Capture = True
                hWndCapture = GetCapture()
                RichInkEditor.Capture = False
                hWndContent = GetWindow(hWndCapture, GW_CHILD)
                hWndContent = GetWindow(hWndContent, GW_CHILD)
                hWndContent = GetWindow(hWndContent, GW_CHILD)
                SendMessage(hWndContent, WM_VSCROLL, SB_PAGEUP, 0)
        End Select

    End Sub

    ''' <summary>
    ''' Loads every resource collection from g_sResourcePath and rebuilds the tab set to match what
    ''' was found. A resource tab is removed when its collection is empty.
    ''' </summary>
    Private Sub LoadResources()

        On Error Resume Next

        ' When the path is invalid, nothing is loaded, m_bResources becomes False and the tabs are
        ' left untouched.
        If Not ValidateResourcePath() Then
            MessageBox.Show("Error opening Resource Location '" & g_sResourcePath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            m_bResources = False
            Exit Sub
        End If

        ' The editor tab is taken out first so it can be appended after the resource tabs at the
        ' end, keeping it last.
        TabControlResources.TabPages.RemoveAt(TabControlResources.TabPages.IndexOf(TabPageEditor))

        ' m_bSkip stays True while the combo boxes below are filled and their Text set. It is
        ' cleared only after the dictionaries are done.
        m_bSkip = True

        Bibles = New BiblesCollection
        FillBiblesCollection()
        If Bibles.Count > 0 Then
            FillBiblesComboBox(ComboBoxBibles, True, False)
            g_sTranslation = g_sBibleKey
            ComboBoxBibles.Text = g_sBibleKey
            ' Empty Text after the assignment means the saved key matched no entry. The first
            ' Bible is then chosen, saved as the key and translation, and the search form is reset
            ' to suit it.
            If ComboBoxBibles.Text.Length = 0 Then
                ComboBoxBibles.SelectedIndex = 0
                g_sBibleKey = ComboBoxBibles.Text
                g_sTranslation = g_sBibleKey
                Dim vc As VolumeClass = Bibles(g_sBibleKey)
                If Not FormSearch Is Nothing Then
                    With FormSearch
                        .TextBoxSearch.Text = ""
                        .RadioButtonAll.Checked = True
                        .CheckBoxPartial.Checked = False
                        .TextBoxExclude.Text = ""
                        .LabelFound.Text = "0 verses found"
                        .HtmlViewerSearch.Clear()
                        .RadioButtonBible.Checked = False
                        .RadioButtonOld.Checked = False
                        .RadioButtonNew.Checked = False
                        ' The testament options follow the chosen volume. Whole-Bible search is
                        ' enabled only when the volume has both testaments.
                        .RadioButtonOld.Enabled = vc.OT
                        .RadioButtonNew.Enabled = vc.NT
                        .RadioButtonBible.Enabled = vc.OT And vc.NT
                        .ComboBoxStart.Items.Clear()
                        .ComboBoxEnd.Items.Clear()
                        ' For a volume with Strong's data, phrase search is disabled, and a
                        ' selected phrase option falls back to All.
                        If vc.Strongs Then
                            If .RadioButtonPhrase.Checked Then
                                .RadioButtonAll.Checked = True
                            End If
                            .RadioButtonPhrase.Enabled = False
                        Else
                            .RadioButtonPhrase.Enabled = True
                        End If
                        With .ListBoxSearch
                            .Items.Clear()
                            .DisplayMember = "Reference"
                        End With
                        SearchList.Clear()
                        ToolBarButtonSearchPrevious.Enabled = False
                        ToolBarButtonSearchNext.Enabled = False
                    End With
                End If
            End If
            TabPageBible.Text = "Bible"
            ' The Bible tab is added only when it is missing, whereas the commentary and
            ' dictionary tabs below are added without that check.
            If Not TabControlResources.TabPages.Contains(TabPageBible) Then TabControlResources.TabPages.Add(TabPageBible)
        Else
            TabControlResources.TabPages.RemoveAt(TabControlResources.TabPages.IndexOf(TabPageBible))
        End If

        m_bSkip = True

        Commentaries = New CommentariesCollection
        FillCommentariesCollection()
        If Commentaries.Count > 0 Then
            FillCommentariesComboBox(ComboBoxCommentaries)
            ComboBoxCommentaries.Text = g_sCommentaryKey
            ' Same fallback as for Bibles: an unmatched saved key selects the first commentary and
            ' stores its name in g_sCommentaryKey.
            If ComboBoxCommentaries.Text.Length = 0 Then
                ComboBoxCommentaries.SelectedIndex = 0
                g_sCommentaryKey = ComboBoxCommentaries.Text
            End If
            TabPageCommentary.Text = "Commentary"
            TabControlResources.TabPages.Add(TabPageCommentary)
        Else
            TabControlResources.TabPages.RemoveAt(TabControlResources.TabPages.IndexOf(TabPageCommentary))
        End If

        m_bSkip = True

        Dim i As Integer
        Dim rctPos As Rectangle

        Dictionaries = New DictionariesCollection
        FillDictionariesCollection()
        If Dictionaries.Count > 0 Then
            FillDictionariesComboBox(ComboBoxDictionaries, False)
            ComboBoxDictionaries.Text = g_sDictionaryKey
            If ComboBoxDictionaries.Text.Length = 0 Then
                ComboBoxDictionaries.SelectedIndex = 0
                g_sDictionaryKey = ComboBoxDictionaries.Text
            End If
            ' The layout and filter items depend on whether the selected dictionary has Strong's
            ' data. Both layouts start the filter at 98 and end the topics box at 236 scaled
            ' units: 169 + 67 here, 136 + 100 below.
            If Dictionaries(g_sDictionaryKey).Strongs Then
                With ComboBoxFilter
                    ' With g_nResScaler at 2, this rectangle becomes (196, 4, 134, 44).
                    rctPos = CType(New Rectangle(98 * g_nResScaler, 2 * g_nResScaler, 67 * g_nResScaler, 22 * g_nResScaler), Rectangle)
                    .Bounds = rctPos
                End With
                With ComboBoxTopics
                    rctPos = CType(New Rectangle(169 * g_nResScaler, 2 * g_nResScaler, 67 * g_nResScaler, 22 * g_nResScaler), Rectangle)
                    .Bounds = rctPos
                End With
                ComboBoxFilter.Items.Clear()
                With ComboBoxFilter.Items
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
            Else
                With ComboBoxFilter
                    rctPos = CType(New Rectangle(98 * g_nResScaler, 2 * g_nResScaler, 34 * g_nResScaler, 22 * g_nResScaler), Rectangle)
                    .Bounds = rctPos
                End With
                With ComboBoxTopics
                    rctPos = CType(New Rectangle(136 * g_nResScaler, 2 * g_nResScaler, 100 * g_nResScaler, 22 * g_nResScaler), Rectangle)
                    .Bounds = rctPos
                End With
                ComboBoxFilter.Items.Clear()
                ' Codes 65 through 90 add the letters A to Z as filter entries.
                For i = 65 To 90
                    ComboBoxFilter.Items.Add(Chr(i))
                Next
            End If
            TabPageDictionary.Text = "Dictionary"
            TabControlResources.TabPages.Add(TabPageDictionary)
        Else
            TabControlResources.TabPages.RemoveAt(TabControlResources.TabPages.IndexOf(TabPageDictionary))
        End If

        ' Devotionals get no tab. Whether any were found only enables or disables the daily
        ' devotional menu item.
        Devotionals = New DevotionalsCollection
        FillDevotionalsCollection()
        If Devotionals.Count > 0 Then
            MenuItemDailyDevotional.Enabled = True
        Else
            MenuItemDailyDevotional.Enabled = False
        End If

        m_bSkip = False

        ' Resources count as loaded only when at least one Bible was found. Commentaries or
        ' dictionaries alone are not enough.
        If Bibles.Count > 0 Then
            m_bResources = True
        Else
            MessageBox.Show("No Pocket e-Sword Bibles located in '" & g_sResourcePath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            m_bResources = False
        End If

        ' The editor tab is re-added only when resources are loaded, and the first tab is then
        ' selected.
        If m_bResources Then
            TabPageEditor.Text = "Editor"
            TabControlResources.TabPages.Add(TabPageEditor)
            TabControlResources.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Navigates to a reference made of a three-character book, a space, the chapter, a colon and
    ''' the verse. It sets the book, chapter and verse globals, renders or scrolls the Bible viewer,
    ''' records the trail and rebuilds the browse menus.
    ''' </summary>
    Private Sub MoveToReference(ByVal sReference As String, Optional ByVal bReload As Boolean = False)

        On Error Resume Next

        Cursor.Current = Cursors.WaitCursor

        ' Processes pending messages after the wait cursor is set and before the rendering work
        ' begins.
        Application.DoEvents()

        Dim nPos As Integer
        Static sBook As String
        Static nChapter As Integer
        Dim bSkipReload As Boolean

        ' For example, with "Gen 3:15" the book is "Gen". InStr from position 5 finds the colon at
        ' 6, so the chapter is Mid(s, 5, 1) = "3" and the verse is Mid(s, 7, 2) = "15".
        sBook = Mid(sReference, 1, 3)
        nPos = InStr(5, sReference, ":")
        nChapter = CType(Mid(sReference, 5, nPos - 5), Integer)
        g_nVerse = CType(Mid(sReference, nPos + 1, sReference.Length - nPos), Integer)
        ' A new book or chapter updates the globals through GetBookID and GetBookKey. In the same
        ' chapter, the HTML reload is skipped unless bReload is True, and only the verse anchor is
        ' jumped to.
        If Not (sBook = g_sBookKey) Or Not nChapter = g_nChapter Then
            g_nBookID = GetBookID(sBook)
            g_sBookKey = GetBookKey(g_nBookID)
            g_nChapter = nChapter
        Else
            bSkipReload = Not bReload
        End If

        ' Built from the globals set above, so it can differ in form from sReference.
        g_sCurrentReference = g_sBookKey & " " & g_nChapter & ":" & g_nVerse

        ButtonReference.Text = g_sCurrentReference

        ' Compare mode rebuilds the page on every call and ignores bSkipReload.
        If g_sBibleKey = "Compare" Then
            HtmlViewerBible.Clear()
            HtmlViewerBible.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetCompareText() & "</body></html>")
        Else
            If g_sBibleKey = "Parallel" Then
                If Not bSkipReload Then
                    HtmlViewerBible.Clear()
                    HtmlViewerBible.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetParallelText() & "</body></html>")
                End If
                ' Anchor names take the form Book_Chapter:Verse, for example "Gen_3:15".
                HtmlViewerBible.JumpToAnchor(g_sBookKey & "_" & g_nChapter & ":" & g_nVerse)
            Else
                If Not bSkipReload Then
                    HtmlViewerBible.Clear()
                    HtmlViewerBible.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetBibleText() & "</body></html>")
                End If
                HtmlViewerBible.JumpToAnchor(g_sBookKey & "_" & g_nChapter & ":" & g_nVerse)
            End If
        End If

        ' m_bRabbitTrailSkip is True while RabbitTrailNext or RabbitTrailPrevious replays an
        ' entry, so a replayed entry is not appended again.
        If Not m_bRabbitTrailSkip Then
            ' A reference equal to the last entry is not repeated. A new one is appended at the
            ' end even when the index had been moved back, so the later entries remain and the
            ' index jumps to the new end.
            If Not g_sCurrentReference = RabbitTrail(RabbitTrail.Count - 1).Reference Then
                ' The check above compares against g_sCurrentReference, but the stored Reference
                ' is sReference exactly as passed in.
                RabbitTrail.Add(sReference, "", sReference)
                m_nRabbitTrailIndex = RabbitTrail.Count - 1
                ToolBarButtonNext.Enabled = False
                If m_nRabbitTrailIndex > 0 Then
                    ToolBarButtonPrevious.Enabled = True
                End If
            End If
        End If

        ' The menus are rebuilt after every move, including replays, using the index as it now
        ' stands.
        BuildBrowseMenus()
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Moves forward one trail entry. The index is incremented before MoveToReference runs, so
    ''' BuildBrowseMenus already sees the new position.
    ''' </summary>
    Private Sub RabbitTrailNext()

        On Error Resume Next

        Dim st As SearchClass

        m_nRabbitTrailIndex += 1
        st = RabbitTrail(m_nRabbitTrailIndex)
        If Not st Is Nothing Then
            ' The flag must be set before the call and cleared after it. Otherwise MoveToReference
            ' would treat the replay as a new visit.
            m_bRabbitTrailSkip = True
            MoveToReference(st.Reference)
            m_bRabbitTrailSkip = False
            ToolBarButtonPrevious.Enabled = True
            ' Next stays enabled only while entries remain beyond the index. With 5 entries, index
            ' 3 leaves it enabled and index 4 disables it.
            ToolBarButtonNext.Enabled = m_nRabbitTrailIndex < RabbitTrail.Count - 1
        End If

    End Sub

    ''' <summary>
    ''' Moves back one trail entry in the same way, decrementing the index before MoveToReference
    ''' runs.
    ''' </summary>
    Private Sub RabbitTrailPrevious()

        On Error Resume Next

        Dim st As SearchClass

        m_nRabbitTrailIndex -= 1
        st = RabbitTrail(m_nRabbitTrailIndex)
        If Not st Is Nothing Then
            m_bRabbitTrailSkip = True
            MoveToReference(st.Reference)
            m_bRabbitTrailSkip = False
            ToolBarButtonNext.Enabled = True
            ' Previous is disabled once the first entry, at index 0, is reached.
            ToolBarButtonPrevious.Enabled = m_nRabbitTrailIndex > 0
        End If

    End Sub

End Class
