Imports Lantaro.Windows.Forms

''' <summary>Search, bookmarks, highlights, verse notes and the note editor.</summary>
Public Class StudyToolTests

    ''' <summary>Starts the program on a small Bible in a new folder.</summary>
    Private Function StartOnBible(Optional ByRef sFolder As String = Nothing) As MainForm
        ' sFolder is ByRef so that callers such as OpenNotes get back the folder and can write
        ' files beside the Bible.
        sFolder = NewFolder()
        ' Verses come in groups of book, chapter, verse and text; 'world' is in Joh 3:16 and 3:17
        ' only, and 'love' as a whole word is in 1Jn 4:8 only.
        MakeBible(sFolder, "KJV", True, True,
            1, 1, 1, "In the beginning God created the heaven and the earth.",
            43, 3, 16, "For God so loved the world, that he gave his only begotten Son",
            43, 3, 17, "For God sent not his Son into the world to condemn the world",
            43, 4, 1, "When therefore the Lord knew how the Pharisees had heard",
            43, 4, 2, "(Though Jesus himself baptized not, but his disciples,)",
            62, 4, 8, "He that loveth not knoweth not God; for God is love.")
        Return Start(sFolder)
    End Function

    <Fact>
    Public Sub SearchFindsVersesPreviewsThemViewsAllAndGoesToTheChosenOne()
        Dim oMain As MainForm = StartOnBible()
        Dim sLabel As String = "", sPreview As String = "", sAll As String = ""
        ' These actions run inside the search form shown by the toolbar press below, and the
        ' results are kept in locals and checked after the form closes.
        WhenShown(Of SearchForm)(Sub(f)
                                     f.TextBoxSearch.Text = "world"
                                     f.RadioButtonBible.Checked = True
                                     f.ButtonSearch.PerformClick()
                                     ' With 'world' over the whole Bible the first result is Joh
                                     ' 3:16, so the label and the preview of that first result are
                                     ' checked together.
                                     sLabel = f.LabelFound.Text & ", " & Shown(f.HtmlViewerSearch)
                                     ' Selecting the second result, Joh 3:17, changes the preview.
                                     f.ListBoxSearch.SelectedIndex = 1
                                     sPreview = Shown(f.HtmlViewerSearch)
                                     ' The popup of all results opened by button 2 is read and
                                     ' then closed with its button 1.
                                     WhenShown(Of PopupForm)(Sub(p)
                                                                 sAll = Shown(p.HtmlViewerPopup)
                                                                 Tap(PictureButtons(p)(1))
                                                             End Sub)
                                     Tap(PictureButtons(f)(2))
                                     ' Button 1 goes to the selected result, which is why the
                                     ' current reference becomes Joh 3:17.
                                     Tap(PictureButtons(f)(1))
                                 End Sub)
        Press(oMain.ToolBarButtonSearch)
        Assert.Equal("2 verses found, Joh 3:16  For God so loved the world, that he gave his only begotten Son", sLabel)
        Assert.Contains("God sent not his Son", sPreview)
        Assert.Contains("For God so loved", sAll)
        Assert.Contains("God sent not", sAll)
        Assert.Equal("Joh 3:17", g_sCurrentReference)
        Assert.True(oMain.ToolBarButtonSearchNext.Enabled)
        ' With only two results, Next from Joh 3:17 wraps round to Joh 3:16 and Previous wraps
        ' back again.
        Press(oMain.ToolBarButtonSearchNext)
        Assert.Equal("Joh 3:16", g_sCurrentReference)
        Press(oMain.ToolBarButtonSearchPrevious)
        Assert.Equal("Joh 3:17", g_sCurrentReference)
        ' A search cancelled clears the results and the stepping through them.
        WhenShown(Of SearchForm)(Sub(f)
                                     f.ButtonSearch.PerformClick()
                                     ' Button 0 cancels right after a new search, and both the
                                     ' result list and the main form's Next button must then be
                                     ' cleared.
                                     Tap(PictureButtons(f)(0))
                                 End Sub)
        Press(oMain.ToolBarButtonSearch)
        Assert.False(oMain.ToolBarButtonSearchNext.Enabled)
        Assert.Equal(0, SearchList.Count)
        [Stop]()
    End Sub

    ''' <summary>
    ''' Each row gives the words, the match type, whether parts of words count, the words to
    ''' exclude, the range and the expected references; with parts allowed, 'love' also matches
    ''' 'loved' in Joh 3:16, the comma keeps 'loved world' from matching as a phrase, and with no
    ''' range chosen the form's own default range leaves out Gen 1:1 and 1Jn 4:8.
    ''' </summary>
    <Theory>
    <InlineData("love", "All", False, "", "Bible", "1Jn 4:8")>
    <InlineData("love", "All", True, "", "Bible", "Joh 3:16, 1Jn 4:8")>
    <InlineData("God world", "All", False, "", "Bible", "Joh 3:16, Joh 3:17")>
    <InlineData("heaven love", "Any", False, "", "Bible", "Gen 1:1, 1Jn 4:8")>
    <InlineData("God is love", "Phrase", False, "", "Bible", "1Jn 4:8")>
    <InlineData("loved world", "Phrase", False, "", "Bible", "")>
    <InlineData("(Though Jesus", "Phrase", False, "", "Bible", "Joh 4:2")>
    <InlineData("disciples,)", "All", False, "", "Bible", "Joh 4:2")>
    <InlineData("world", "All", False, "condemn", "Bible", "Joh 3:16")>
    <InlineData("God", "Any", False, "condemn heaven", "Bible", "Joh 3:16, 1Jn 4:8")>
    <InlineData("God", "All", False, "", "Old", "Gen 1:1")>
    <InlineData("God", "All", False, "", "New", "Joh 3:16, Joh 3:17, 1Jn 4:8")>
    <InlineData("God", "All", False, "", "", "Joh 3:16, Joh 3:17")>
    Public Sub SearchMatchesWholeWordsPhrasesPartsExclusionsAndBookRanges(ByVal sWords As String, ByVal sType As String, ByVal bPartial As Boolean, ByVal sExclude As String, ByVal sRange As String, ByVal sExpected As String)
        Dim oMain As MainForm = StartOnBible()
        Dim sFound As String = Nothing
        WhenShown(Of SearchForm)(Sub(f)
                                     f.TextBoxSearch.Text = sWords
                                     ' Any type other than Any or Phrase checks All.
                                     CType(If(sType = "Any", f.RadioButtonAny, If(sType = "Phrase", f.RadioButtonPhrase, f.RadioButtonAll)), RadioButton).Checked = True
                                     f.CheckBoxPartial.Checked = bPartial
                                     f.TextBoxExclude.Text = sExclude
                                     If sRange.Length > 0 Then CType(If(sRange = "Old", f.RadioButtonOld, If(sRange = "New", f.RadioButtonNew, f.RadioButtonBible)), RadioButton).Checked = True
                                     f.ButtonSearch.PerformClick()
                                     ' The references of the listed results are joined with ', ',
                                     ' so no results give the empty string.
                                     sFound = String.Join(", ", f.ListBoxSearch.Items.Cast(Of SearchClass).Select(Function(o) o.Reference))
                                     ' Button 0 closes the form without going to a verse.
                                     Tap(PictureButtons(f)(0))
                                 End Sub)
        Press(oMain.ToolBarButtonSearch)
        Assert.Equal(sExpected, sFound)
        [Stop]()
    End Sub

    <Fact>
    Public Sub BookmarksAddCollectionsAndReferencesGoResetAndDeleteCollections()
        Dim oMain As MainForm = StartOnBible()
        ' Adding from the bookmarks form bookmarks the current verse, which later shows as Joh
        ' 3:16.
        WhenShown(Of BookmarksForm)(Sub(f) TapWhereShown(f.ButtonAdd))
        Press(oMain.ToolBarButtonBookmarks)
        ' Panel button 1 moves on to Joh 4:1, so going back to the bookmark can be seen.
        Tap(PictureButtons(oMain.PanelBible)(1))
        Assert.Equal("Joh 4:1", g_sCurrentReference)
        Dim asSeen As New List(Of String)
        WhenShown(Of BookmarksForm)(Sub(f)
                                        Dim aButtons As List(Of PictureButton) = PictureButtons(f)
                                        ' Buttons 3 and 5, with the name typed between them, make
                                        ' the collection Study; it holds nothing yet, so the first
                                        ' value seen is Study0.
                                        Tap(aButtons(3))
                                        f.TextBoxCollection.Text = "Study"
                                        Tap(aButtons(5))
                                        asSeen.Add(f.ComboBoxCollections.Text & f.ListViewBookmarks.Items.Count)
                                        ' Index 0 is the Default collection, which holds the
                                        ' bookmark added first.
                                        f.ComboBoxCollections.SelectedIndex = 0
                                        asSeen.Add(f.ListViewBookmarks.Items(0).Text)
                                        f.ListViewBookmarks.Items(0).Selected = True
                                        ' Button 1 goes to the selected bookmark, taking the
                                        ' reader from Joh 4:1 back to Joh 3:16.
                                        TapWhereShown(aButtons(1))
                                    End Sub)
        Press(oMain.ToolBarButtonBookmarks)
        Assert.Equal("Joh 3:16", g_sCurrentReference)
        WhenShown(Of BookmarksForm)(Sub(f)
                                        f.ComboBoxCollections.SelectedIndex = 1
                                        ' Each confirmation is answered Yes before the tap that
                                        ' raises it: deleting Study leaves the one collection
                                        ' Default with one bookmark, and Reset then empties it.
                                        AnswerMessageBox("Yes")
                                        Tap(PictureButtons(f)(2))
                                        asSeen.Add(f.ComboBoxCollections.Items.Count & f.ComboBoxCollections.Text & f.ListViewBookmarks.Items.Count)
                                        AnswerMessageBox("Yes")
                                        TapWhereShown(f.ButtonReset)
                                        asSeen.Add(f.ListViewBookmarks.Items.Count)
                                        TapWhereShown(PictureButtons(f)(0))
                                    End Sub)
        Press(oMain.ToolBarButtonBookmarks)
        Assert.Equal({"Study0", "Joh 3:16", "1Default1", "0"}, asSeen)
        [Stop]()
    End Sub

    <Fact>
    Public Sub DeletingABookmarkJustAddedDeletesThatOne()
        Dim sFolder As String = Nothing
        Dim oMain As MainForm = StartOnBible(sFolder)
        Dim asMessages As New List(Of String)
        ' The returned timer is kept until the steps are done and is then disposed; the list must
        ' stay empty, so no message box may appear.
        Dim oAnswer As Timer = AnswerMessageBox("OK", asMessages, True)
        WhenShown(Of BookmarksForm)(Sub(f) TapWhereShown(f.ButtonAdd))
        Press(oMain.ToolBarButtonBookmarks)
        Tap(PictureButtons(oMain.PanelBible)(1))
        WhenShown(Of BookmarksForm)(Sub(f) TapWhereShown(f.ButtonAdd))
        Press(oMain.ToolBarButtonBookmarks)
        WhenShown(Of BookmarksForm)(Sub(f)
                                        ' Item 1 is the bookmark added second, Joh 4:1; deleting
                                        ' it must leave only Joh 3:16, as the restart below reads
                                        ' back from disk.
                                        f.ListViewBookmarks.Items(1).Selected = True
                                        TapWhereShown(f.ButtonDelete)
                                        TapWhereShown(PictureButtons(f)(0))
                                    End Sub)
        Press(oMain.ToolBarButtonBookmarks)
        oAnswer.Dispose()
        Assert.Empty(asMessages)
        [Stop]()
        ' Restarting on the same folder reads the bookmarks back from their store.
        oMain = Start(sFolder)
        Dim asItems As String() = Nothing
        WhenShown(Of BookmarksForm)(Sub(f)
                                        asItems = f.ListViewBookmarks.Items.Cast(Of ListViewItem).Select(Function(o) o.Text).ToArray()
                                        TapWhereShown(PictureButtons(f)(0))
                                    End Sub)
        Press(oMain.ToolBarButtonBookmarks)
        Assert.Equal({"Joh 3:16"}, asItems)
        [Stop]()
    End Sub

    <Fact>
    Public Sub HighlightColoursTheVerseInTheChapterAndRemovesIt()
        Dim oMain As MainForm = StartOnBible()
        ' Clicking the link for verse 17 makes it the verse to highlight; Highlights is keyed by
        ' the verse number as a string.
        ClickLink(oMain.HtmlViewerBible, "Joh_3:17")
        ' Each pass replaces the colour before it, so the count stays 1, and Delete removes both
        ' the entry and every span.
        For Each sColour As String In {"Yellow", "Green", "Delete"}
            WhenShown(Of HighlightForm)(Sub(f)
                                            CType(If(sColour = "Yellow", f.RadioButtonYellow, If(sColour = "Green", f.RadioButtonGreen, f.RadioButtonDelete)), RadioButton).Checked = True
                                            Tap(PictureButtons(f)(1))
                                        End Sub)
            Press(oMain.ToolBarButtonHighlight)
            If sColour = "Delete" Then
                Assert.Null(Highlights("17"))
                Assert.DoesNotContain("<span", GetBibleText())
            Else
                Assert.Equal(sColour.ToLower, Highlights("17").Color)
                Assert.Equal(1, Highlights.Count)
                ' The chapter text wraps the highlighted verse in a span whose class is the colour
                ' name in lower case.
                Assert.Contains("<span class=""" & sColour.ToLower & """>For God sent not", GetBibleText())
            End If
        Next
        [Stop]()
    End Sub

    <Fact>
    Public Sub VerseNoteIsWrittenPreviewedEditedAndDeleted()
        Dim oMain As MainForm = StartOnBible()
        Dim asSeen As New List(Of String)
        ' The three passes write a note, replace it and then clear it; saving the empty note
        ' removes the entry for verse 16.
        For Each sNote As String In {"First <b>note</b>", "Second note", ""}
            WhenShown(Of VerseNoteForm)(Sub(f)
                                            ' The box's text on opening and then the preview's
                                            ' text are recorded, so the expected list shows tags
                                            ' rendered in the preview and kept as markup when the
                                            ' form is opened again.
                                            asSeen.Add(f.TextBoxVerseNote.Text)
                                            f.TextBoxVerseNote.Text = sNote
                                            WhenShown(Of PopupForm)(Sub(p)
                                                                        asSeen.Add(Shown(p.HtmlViewerPopup))
                                                                        Tap(PictureButtons(p)(1))
                                                                    End Sub)
                                            Press(f.ToolBarButtonPreview)
                                            ' Button 1 saves the note and closes the form.
                                            TapWhereShown(PictureButtons(f)(1))
                                        End Sub)
            Press(oMain.ToolBarButtonVerseNote)
            If sNote.Length > 0 Then
                Assert.Equal(sNote, VerseNotes("16").Note)
                ' Verse 16 is shown with a [Note] marker between its number and its text.
                Assert.Contains("16  [Note]  For God so loved", Shown(oMain.HtmlViewerBible))
            Else
                Assert.Null(VerseNotes("16"))
                Assert.DoesNotContain("[Note]", Shown(oMain.HtmlViewerBible))
            End If
        Next
        Assert.Equal({"", "First note", "First <b>note</b>", "Second note", "Second note", ""}, asSeen)
        ' Button 0 cancels, so the typed text is dropped and the note removed above stays absent.
        WhenShown(Of VerseNoteForm)(Sub(f)
                                        f.TextBoxVerseNote.Text = "Dropped"
                                        TapWhereShown(PictureButtons(f)(0))
                                    End Sub)
        Press(oMain.ToolBarButtonVerseNote)
        Assert.Null(VerseNotes("16"))
        [Stop]()
    End Sub

    ''' <summary>Answers the next file dialog with the file sFile and its Save or Open button.</summary>
    Private Sub AnswerFileDialog(ByVal sFile As String)
        ' A timer set up before the dialog opens checks the open forms every 20 ms until a visible
        ' DialogForm appears.
        Dim oTimer As New Timer With {.Interval = 20}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        If oForm.GetType().Name = "DialogForm" AndAlso oForm.Visible Then
                                            ' The timer is disposed first, so a later tick cannot
                                            ' answer some other dialog.
                                            oTimer.Dispose()
                                            ' The name goes into the combo box that is exactly a
                                            ' ComboBox with DropDown style; the exact type check
                                            ' skips controls derived from ComboBox.
                                            oForm.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
                                            ' Whichever of Save or Open the dialog shows is
                                            ' clicked, so one helper serves both New and Open.
                                            oForm.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>Opens the notes sNotes (name, RTF pairs) written in a new folder in the Editor tab, the first shown.</summary>
    Private Function OpenNotes(ByVal ParamArray asNotes() As String) As MainForm
        Dim sFolder As String = Nothing
        Dim oMain As MainForm = StartOnBible(sFolder)
        ' Arguments come as name and RTF pairs, so n steps by 2 and the count must be even.
        For n As Integer = 0 To asNotes.Length - 1 Step 2
            File.WriteAllText(Path.Combine(sFolder, asNotes(n) & ".rtf"), asNotes(n + 1))
        Next
        oMain.TabControlResources.SelectedTab = oMain.TabPageEditor
        ' The dialog answer is set up before editor button 0 opens the dialog, and it picks the
        ' first note.
        AnswerFileDialog(Path.Combine(sFolder, asNotes(0) & ".rtf"))
        Tap(PictureButtons(oMain.PanelEditor)(0))
        Return oMain
    End Function

    <Fact>
    Public Sub EditorUndoAndRedoStepThroughTheEditsOfTheNoteShown()
        ' In the combo box, index 0 is note One and index 1 is note Two.
        Dim oMain As MainForm = OpenNotes("One", "{\rtf1\ansi First\par}", "Two", "{\rtf1\ansi Second\par}")
        Dim oBox As RichTextBox = oMain.RichInkEditor.Controls(0)
        oBox.Select(oBox.TextLength, 0)
        ' Each character is typed on its own through SelectedText; the asserted texts show these
        ' edits undo in two steps split at the line feed, and that undoing past them leaves
        ' 'First' as it is.
        For Each c As Char In " one two" & vbLf & "three"
            oBox.SelectedText = c
        Next
        Dim asSeen As New List(Of String)
        For Each oItem As MenuItem In {oMain.MenuItemEditorUndo, oMain.MenuItemEditorUndo, oMain.MenuItemEditorUndo, oMain.MenuItemEditorRedo, oMain.MenuItemEditorRedo, oMain.MenuItemEditorUndo}
            oItem.PerformClick()
            asSeen.Add(oBox.Text)
        Next
        Assert.Equal({"First one two", "First", "First", "First one two", "First one two" & vbLf & "three", "First one two"}, asSeen)
        ' Switching to Two starts a separate history, so undo and redo there leave 'Second' as it
        ' was loaded.
        oMain.ComboBoxFiles.SelectedIndex = 1
        oMain.MenuItemEditorUndo.PerformClick()
        oMain.MenuItemEditorRedo.PerformClick()
        Assert.Equal("Second", oBox.Text)
        ' Panel button 1 saves, and leaving the note and coming back must reload 'Second'
        ' unchanged.
        Tap(PictureButtons(oMain.PanelEditor)(1))
        oMain.ComboBoxFiles.SelectedIndex = 0
        oMain.ComboBoxFiles.SelectedIndex = 1
        Assert.Equal("Second", oBox.Text)
        [Stop]()
    End Sub

    <Fact>
    Public Sub EditorZoomChangesOnlyWhatIsShown()
        ' \fs counts half points, so the four runs are 9, 10, 11 and 14 points.
        Dim oMain As MainForm = OpenNotes("Sizes", "{\rtf1\ansi\fs18 Nine \fs20 Ten \fs22 Eleven \fs28 Fourteen\par}")
        Dim oBox As RichTextBox = oMain.RichInkEditor.Controls(0)
        ' At 150% the inner box shows larger type, while RichInkEditor's SelectionFont still
        ' reports the stored 9 points.
        oMain.MenuItemEditor150.PerformClick()
        oMain.RichInkEditor.SelectAll()
        oBox.Select(0, 1)
        Assert.True(oBox.SelectionFont.Size > 9)
        Assert.Equal(9, oMain.RichInkEditor.SelectionFont.Size)
        ' After saving, zooming out and returning to 100%, the file and the box must both keep the
        ' original \fs sizes, so zoom is not written into the note.
        Tap(PictureButtons(oMain.PanelEditor)(1))
        oMain.MenuItemEditor75.PerformClick()
        oMain.MenuItemEditor100.PerformClick()
        Dim sSaved As String = File.ReadAllText(g_sNoteFilename)
        For Each sSize As String In {"\fs18 Nine", "\fs20 Ten", "\fs22 Eleven", "\fs28 Fourteen"}
            Assert.Contains(sSize, sSaved)
            Assert.Contains(sSize, oBox.Rtf)
        Next
        [Stop]()
    End Sub

    <Fact>
    Public Sub EditorMakesOpensFormatsZoomsEditsAndSavesNotes()
        Dim sFolder As String = Nothing
        Dim oMain As MainForm = StartOnBible(sFolder)
        File.WriteAllText(Path.Combine(sFolder, "Other.rtf"), "{\rtf1\ansi Other note\par}")
        oMain.TabControlResources.SelectedTab = oMain.TabPageEditor
        ' The Editor tab brings its own main menu.
        Assert.Same(oMain.MainMenuEditor, oMain.Menu)
        ' The answer is set up before New, which asks for the file name Study.rtf.
        AnswerFileDialog(Path.Combine(sFolder, "Study.rtf"))
        oMain.MenuItemEditorNew.PerformClick()
        ' The list names the existing Other and the new Study without their extension.
        Assert.Equal({"Other", "Study"}, oMain.ComboBoxFiles.Items.Cast(Of String))
        Assert.Equal("Study", oMain.ComboBoxFiles.Text)
        Assert.True(oMain.RichInkEditor.Enabled)
        Dim oBox As RichTextBox = oMain.RichInkEditor.Controls(0)
        oBox.Text = "Grace and peace"
        oMain.MenuItemEditorSelectAll.PerformClick()
        ' The format form sets bold 12 point on the whole selection, and its button 1 applies it.
        WhenShown(Of FormatForm)(Sub(f)
                                     f.CheckBoxBold.CheckState = CheckState.Checked
                                     f.ComboBoxSize.Text = "12"
                                     Tap(PictureButtons(f)(1))
                                 End Sub)
        oMain.MenuItemEditorFormat.PerformClick()
        Assert.True(oMain.RichInkEditor.SelectionFont.Bold)
        Assert.Equal(12, oMain.RichInkEditor.SelectionFont.Size)
        oMain.MenuItemEditor150.PerformClick()
        Assert.Equal(RichInkZoomLevel.Large, oMain.RichInkEditor.ZoomLevel)
        ' Cut and Undo restore the text, and Cut and Paste put it back; a trailing line end is
        ' trimmed before comparing.
        oMain.MenuItemEditorSelectAll.PerformClick()
        oMain.MenuItemEditorCut.PerformClick()
        Assert.Equal("", oBox.Text)
        oMain.MenuItemEditorUndo.PerformClick()
        Assert.Equal("Grace and peace", oBox.Text)
        oMain.MenuItemEditorSelectAll.PerformClick()
        oMain.MenuItemEditorCut.PerformClick()
        oMain.MenuItemEditorPaste.PerformClick()
        Assert.Equal("Grace and peace", oBox.Text.TrimEnd())
        ' Saving before switching means the return to Study reloads the formatted text, so the
        ' bold survives.
        Tap(PictureButtons(oMain.PanelEditor)(1))
        oMain.ComboBoxFiles.SelectedIndex = 0
        Assert.Equal("Other note", oBox.Text)
        oMain.ComboBoxFiles.SelectedIndex = 1
        Assert.Equal("Grace and peace", oBox.Text)
        oMain.RichInkEditor.SelectAll()
        Assert.True(oMain.RichInkEditor.SelectionFont.Bold)
        [Stop]()
        ' After the restart, the notes folder, the chosen note and its text all come back from
        ' what was saved.
        oMain = Start(sFolder)
        Assert.Equal(sFolder, g_sNotesPath)
        Assert.Equal("Study", oMain.ComboBoxFiles.Text)
        Assert.Equal("Grace and peace", oMain.RichInkEditor.Controls(0).Text)
        Dim sMore As String = Directory.CreateDirectory(Path.Combine(sFolder, "More")).FullName
        File.WriteAllText(Path.Combine(sMore, "Third.rtf"), "{\rtf1\ansi Third note\par}")
        ' Opening a note in another folder moves g_sNotesPath there and lists only that folder's
        ' notes.
        AnswerFileDialog(Path.Combine(sMore, "Third.rtf"))
        Tap(PictureButtons(oMain.PanelEditor)(0))
        Assert.Equal(sMore, g_sNotesPath)
        Assert.Equal({"Third"}, oMain.ComboBoxFiles.Items.Cast(Of String))
        Assert.Equal("Third note", oMain.RichInkEditor.Controls(0).Text)
        [Stop]()
    End Sub

End Class
