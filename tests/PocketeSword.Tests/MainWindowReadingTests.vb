Imports System.Reflection
Imports Lantaro.Windows.Forms

''' <summary>
''' The main window's reading: start and first run, Resource Location, reading a chapter, going to a
''' reference, previous/next chapter, Compare/Parallel and Bible Options, clicks in the Bible view.
''' </summary>
Public Class MainWindowReadingTests

    ''' <summary>Two Bibles (KJV with Strong's numbers) and a Strong's dictionary in sFolder.</summary>
    Private Shared Sub MakeModules(ByVal sFolder As String)
        ' Verses come in groups of four: book number, chapter, verse and text, with book 43 being
        ' John, as the Joh_3:16 links asserted below show. A <link> number becomes a Strong's link
        ' with a testament letter: 7225 in Genesis turns into H7225 and 25 in John into G25. Those
        ' are the two keys the dictionary below holds.
        MakeBible(sFolder, "KJV", True, True, 1, 1, 1, "In the beginning <link>7225</link> God", 1, 1, 2, "And the earth", _
            43, 3, 16, "For God so loved <link>25</link> the world", 43, 3, 17, "For God sent not", 43, 4, 1, "When therefore the Lord")
        ' ASV has no Strong's links, no Genesis 1:2 and no John 4. Views that pair it with KJV
        ' therefore show gaps, such as the empty parallel cell checked in the last test.
        MakeBible(sFolder, "ASV", True, True, 1, 1, 1, "In the beginning ASV", 43, 3, 16, "ASV loved", 43, 3, 17, "ASV sent")
        ' The topic keys carry the same H and G prefixes as the Bible's links, so a click on a
        ' Strong's number finds its entry.
        MakeDictionary(sFolder, "STR", True, "H7225", "reshiyth: beginning", "G25", "agapao: to love")
    End Sub

    ''' <summary>Starts on the modules with KJV chosen.</summary>
    Private Shared Function StartOnKJV() As MainForm
        ' Each call makes a fresh folder, so tests that start here share no modules or files.
        Dim sFolder As String = NewFolder()
        MakeModules(sFolder)
        Dim oMain As MainForm = Start(sFolder)
        ' Setting the combo's text selects the Bible. The window opens at John 3, and the later
        ' tests count from there: the next chapter is John 4.
        oMain.ComboBoxBibles.Text = "KJV"
        Return oMain
    End Function

    ''' <summary>A new folder in the home folder, which stands for the device's root in Resource Location.</summary>
    Private Shared Function NewHomeFolder() As String
        ' Format "N" gives the GUID's 32 hex digits without hyphens, so each test gets its own
        ' folder. The folder lies outside the test folders, so the tests that use it delete it
        ' themselves.
        Dim sFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "pes-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>Picks sFolder in the Resource Location tree once it shows and presses OK.</summary>
    Private Shared Sub ChooseInResourceLocation(ByVal sFolder As String)
        ' This must be set up before the call that opens Resource Location, since the action runs
        ' only once that form shows. Only the tree's top-level nodes are searched, so sFolder has
        ' to be one of the roots the form lists.
        WhenShown(Of ResourceForm)(Sub(f)
                                       For Each oNode As TreeNode In f.TreeViewExplorer.Nodes
                                           ' Tag is an Object, so = compares it late-bound against
                                           ' the path string. If no node matches, the selection
                                           ' stays as it was.
                                           If oNode.Tag = sFolder Then f.TreeViewExplorer.SelectedNode = oNode
                                       Next
                                       ' Button 1 is OK, as in the other forms' helpers.
                                       Tap(PictureButtons(f)(1))
                                   End Sub)
    End Sub

    ''' <summary>
    ''' Reads the viewer's private links field, and each mark's private Name, through reflection,
    ''' giving the link targets in the order the field holds them. If either field is renamed,
    ''' GetField returns Nothing and the call throws.
    ''' </summary>
    Private Shared Function Links(ByVal oViewer As HTMLViewer) As List(Of String)
        Dim asNames As New List(Of String)
        For Each oMark As Object In GetType(HTMLViewer).GetField("links", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oViewer)
            asNames.Add(oMark.GetType().GetField("Name", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oMark))
        Next
        Return asNames
    End Function

    <Fact>
    Public Sub FirstRunWithoutModulesOpensResourceLocationAndShowsTheChosenFolder()
        ' The modules go in a new folder under the home folder, where the Resource Location tree
        ' can reach them. The start folder itself stays empty.
        Dim sModules As String = NewHomeFolder()
        Try
            MakeModules(sModules)
            Dim asMessages As New List(Of String)
            ' Both answers are registered before Start, because starting on a folder with no
            ' Bibles shows the message and then Resource Location.
            AnswerMessageBox("OK", asMessages)
            ChooseInResourceLocation(sModules)
            Dim sFolder As String = NewFolder()
            Dim oMain As MainForm = Start(sFolder)
            ' Assert.Single also checks that exactly one message box appeared.
            Assert.Contains("No Pocket e-Sword Bibles", Assert.Single(asMessages))
            Assert.Equal(sModules, g_sResourcePath)
            ' The verse notes database is created in the start folder, not in the module folder.
            Assert.True(File.Exists(Path.Combine(sFolder, "versenotes.sdf")))
            Assert.True(oMain.TabPageBible.Visible)
            Assert.Equal("ASV", oMain.ComboBoxBibles.Text)
            ' ASV loved is John 3:16 in ASV, so the first chapter shown is John 3.
            Assert.Contains("ASV loved", Shown(oMain.HtmlViewerBible))
            ' The tabs sit below the toolbar, and the Bible panel's controls fit on the page.
            Assert.True(oMain.TabControlResources.Top >= oMain.ToolBarBible.Bottom)
            ' The control's type name is the failure message, so a failure names the control that
            ' runs past the page.
            For Each oControl As Control In oMain.PanelBible.Controls
                Assert.True(oControl.Right <= oMain.TabPageBible.ClientSize.Width, oControl.GetType().Name)
            Next
        Finally
            ' Runs in Finally, so the window stops and the home folder is removed even when an
            ' assert fails.
            [Stop]()
            Directory.Delete(sModules, True)
        End Try
    End Sub

    <Fact>
    Public Sub ResourceLocationLoadsTheModulesIntoTheTabsAndTheDevotionalMenu()
        Dim sModules As String = NewHomeFolder()
        Try
            MakeModules(sModules)
            MakeCommentary(sModules, "MHC", 43, 3, 16, 16, "See <link>Rom 5:8</link>")
            MakeDevotional(sModules, "DEV", 1, 1, "New year")
            Dim sFolder As String = NewFolder()
            ' The start folder holds one Bible, so Start finds a Bible and asks nothing. Only two
            ' tabs show until the modules are loaded.
            MakeBible(sFolder, "WEB", True, True, 43, 3, 16, "WEB loved")
            Dim oMain As MainForm = Start(sFolder)
            Assert.Equal(2, oMain.TabControlResources.TabPages.Count)
            ' Registered before the menu click that opens Resource Location.
            ChooseInResourceLocation(sModules)
            oMain.MenuItemResourcePath.PerformClick()
            ' The module Bibles join the list. The Commentary and Dictionary tabs appear because
            ' the chosen folder holds MHC and STR.
            Assert.Equal(4, oMain.ComboBoxBibles.Items.Count)
            Assert.Equal({"Bible", "Commentary", "Dictionary", "Editor"}, oMain.TabControlResources.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
            ' DEV, the devotional module, is what enables this menu.
            Assert.True(oMain.MenuItemDailyDevotional.Enabled)
            Assert.True(oMain.TabPageBible.Visible)
            Assert.Contains("ASV loved", Shown(oMain.HtmlViewerBible))
        Finally
            [Stop]()
            Directory.Delete(sModules, True)
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingABibleShowsItsChapterWithHighlightsAndNoteMarkers()
        Dim sFolder As String = NewFolder()
        MakeModules(sFolder)
        Dim oMain As MainForm = Start(sFolder)
        Try
            ' The highlight and the note are added before the Bible is chosen, so setting the
            ' combo text below renders the chapter with both.
            AddHighlight(43, 3, 17, "yellow")
            AddVerseNote(43, 3, 16, "A note")
            oMain.ComboBoxBibles.Text = "KJV"
            Assert.Equal("KJV", g_sBibleKey)
            ' Shown gives the visible text. The note marker sits after verse 16's number, and the
            ' Strong's link shows only its number, 25.
            Assert.Contains("16  [Note]  For God so loved 25 the world", Shown(oMain.HtmlViewerBible))
            Assert.Contains("17  For God sent not", Shown(oMain.HtmlViewerBible))
            ' GetBibleText returns the chapter's HTML, where a highlight is a span whose class is
            ' the colour name.
            Assert.Contains("<span class=""yellow"">For God sent not</span>", GetBibleText())
            ' Links come in text order: verse 16's number, its note marker, the Strong's link with
            ' G for John, then verse 17's number.
            Assert.Equal({"Joh_3:16", "NOTE~Joh_3:16", "G25", "Joh_3:17"}, Links(oMain.HtmlViewerBible))
        Finally
            [Stop]()
        End Try
    End Sub

    ''' <summary>Opens Lookup with the reference button, picks the book and those of chapter and verse given, and presses OK.</summary>
    Private Shared Function LookUp(ByVal oMain As MainForm, ByVal sBook As String, ByVal ParamArray asNumbers() As String) As String
        ' Captures the book Lookup shows on opening, before it is changed, so callers can check
        ' where Lookup starts.
        Dim sShown As String = Nothing
        WhenShown(Of LookupForm)(Sub(f)
                                     sShown = f.ListBoxBook.Text
                                     f.ListBoxBook.Text = sBook
                                     ' Chapter and verse are set only when given; otherwise
                                     ' Lookup's own choice stands.
                                     If asNumbers.Length > 0 Then f.ListBoxChapter.Text = asNumbers(0)
                                     If asNumbers.Length > 1 Then f.ListBoxVerse.Text = asNumbers(1)
                                     Tap(PictureButtons(f)(1))
                                 End Sub)
        ' The reference button opens Lookup, which the handler above answers.
        oMain.ButtonReference.PerformClick()
        Return sShown
    End Function

    <Fact>
    Public Sub TheReferenceButtonGoesToTheBookChapterAndVerseChosenInLookup()
        Dim oMain As MainForm = StartOnKJV()
        Try
            ' Lookup starts on John, the book of the current chapter. Choosing Genesis 1:2 then
            ' shows verse 2 of Genesis 1.
            Assert.Equal("John", LookUp(oMain, "Genesis", "1", "2"))
            Assert.Equal("Gen 1:2", oMain.ButtonReference.Text)
            Assert.Contains("2  And the earth", Shown(oMain.HtmlViewerBible))
            ' A chapter given with no verse lands on verse 1: John 4 gives Joh 4:1.
            LookUp(oMain, "John", "4")
            Assert.Equal("Joh 4:1", oMain.ButtonReference.Text)
            ' A book given alone lands on chapter 1 verse 1, even though the previous Lookup chose
            ' chapter 4.
            LookUp(oMain, "Genesis")
            Assert.Equal("Gen 1:1", oMain.ButtonReference.Text)
        Finally
            [Stop]()
        End Try
    End Sub

    <Fact>
    Public Sub ChapterButtonsShowTheNextAndPreviousChapter()
        Dim oMain As MainForm = StartOnKJV()
        Try
            ' On the Bible panel, button 0 steps back a chapter and button 1 steps forward.
            Dim aButtons As List(Of PictureButton) = PictureButtons(oMain.PanelBible)
            ' Forward from John 3 is John 4, whose one verse is then shown.
            Tap(aButtons(1))
            Assert.Equal("Joh 4:1", g_sCurrentReference)
            Assert.Contains("When therefore the Lord", Shown(oMain.HtmlViewerBible))
            ' Two steps back from John 4 reach John 2, although KJV holds no verse there. So
            ' stepping does not depend on the module having the chapter.
            Tap(aButtons(0))
            Tap(aButtons(0))
            Assert.Equal("Joh 2:1", g_sCurrentReference)
        Finally
            [Stop]()
        End Try
    End Sub

    <Fact>
    Public Sub CompareAndParallelViewsFollowTheBibleOptions()
        Dim oMain As MainForm = StartOnKJV()
        Try
            oMain.ComboBoxBibles.Text = "Compare"
            ' Compare lists the current verse once for each Bible marked to compare, each prefixed
            ' with its name in parentheses.
            Assert.Contains("(ASV)  ASV loved", Shown(oMain.HtmlViewerBible))
            Assert.Contains("(KJV)  For God so loved", Shown(oMain.HtmlViewerBible))
            ' Item 0 of the compare list is ASV, which unchecking drops from Compare. The two
            ' combos set the Parallel columns.
            WhenShown(Of BibleForm)(Sub(f)
                                        f.ListViewCompare.Items(0).Checked = False
                                        f.ComboBoxBible1.Text = "KJV"
                                        f.ComboBoxBible2.Text = "ASV"
                                        Tap(PictureButtons(f)(1))
                                    End Sub)
            oMain.MenuItemBibleOptions.PerformClick()
            ' ASV no longer appears anywhere in the view, so it is no longer compared.
            Assert.DoesNotContain("ASV", Shown(oMain.HtmlViewerBible))
            Assert.Contains("(KJV)", Shown(oMain.HtmlViewerBible))
            oMain.ComboBoxBibles.Text = "Parallel"
            ' Parallel puts each verse of the first Bible directly above the same verse of the
            ' second.
            Assert.Contains("17  For God sent not" & vbLf & "17  ASV sent", Shown(oMain.HtmlViewerBible))
        Finally
            [Stop]()
        End Try
    End Sub

    <Fact>
    Public Sub ParallelViewShowsEveryVerseOfEachBibleInFull()
        Dim sFolder As String = NewFolder()
        ' The shared tail makes every verse long enough to wrap, which the width check below
        ' needs.
        Dim sMore As String = ", that whosoever believeth in him should not perish, but have everlasting life."
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world" & sMore, 43, 3, 17, "For God sent not his Son" & sMore, 43, 3, 18, "He that believeth" & sMore)
        MakeBible(sFolder, "ASV", True, True, 43, 3, 16, "ASV loved" & sMore, 43, 3, 17, "ASV sent" & sMore, 43, 3, 18, "ASV believeth" & sMore)
        Dim oMain As MainForm = Start(sFolder)
        Try
            ' The Parallel columns are set straight through the globals, and (None) leaves the
            ' third column out.
            g_sParallel1 = "KJV" : g_sParallel2 = "ASV" : g_sParallel3 = "(None)"
            oMain.ComboBoxBibles.Text = "Parallel"
            ' Lets the viewer lay out its text before positions are measured.
            Application.DoEvents()
            ' The viewer's first child is the RichTextBox that holds the rendered text.
            Dim oBox As RichTextBox = oMain.HtmlViewerBible.Controls(0)
            Assert.Contains("18  He that believeth" & sMore & vbLf & "18  ASV believeth" & sMore, oBox.Text)
            ' Each character's right edge is its position plus its width measured without padding.
            ' That edge must stay left of the client width minus the scroll bar's width. Line
            ' feeds are skipped, as they draw nothing. The failure message shows the text up to
            ' the first character that runs under the bar.
            For n As Integer = 0 To oBox.TextLength - 1
                Dim nRight As Integer = oBox.GetPositionFromCharIndex(n).X + TextRenderer.MeasureText(oBox.Text(n), oBox.Font, Drawing.Size.Empty, TextFormatFlags.NoPadding).Width
                Assert.True(oBox.Text(n) = vbLf OrElse nRight <= oBox.ClientSize.Width - SystemInformation.VerticalScrollBarWidth, "Under the scroll bar: " & oBox.Text.Substring(0, n + 1))
            Next
        Finally
            [Stop]()
        End Try
    End Sub

    <Fact>
    Public Sub ClicksOnVerseNumberStrongsNumberAndNoteMarker()
        Dim oMain As MainForm = StartOnKJV()
        Try
            AddVerseNote(43, 3, 16, "A note on love")
            ' Switching away and back re-renders KJV, so the note added after start gets its
            ' marker.
            oMain.ComboBoxBibles.Text = "ASV"
            oMain.ComboBoxBibles.Text = "KJV"
            ' A verse-number link moves the reference to that verse.
            ClickLink(oMain.HtmlViewerBible, "Joh_3:17")
            Assert.Equal("Joh 3:17", oMain.ButtonReference.Text)

            Dim sNote As String = Nothing
            ' The popup handler is registered before the click that opens the popup. The popup's
            ' label names the note's verse.
            WhenShown(Of PopupForm)(Sub(f)
                                        sNote = f.LabelPopup.Text & ": " & Shown(f.HtmlViewerPopup)
                                        Tap(PictureButtons(f)(1))
                                    End Sub)
            ClickLink(oMain.HtmlViewerBible, "NOTE~Joh_3:16")
            Assert.Equal("Verse Note (Joh 3:16): A note on love", sNote)

            Dim sStrong As String = Nothing
            ' Go in the Strong's popup switches to the Dictionary tab and shows the entry there.
            WhenShown(Of PopupForm)(Sub(f)
                                        sStrong = Shown(f.HtmlViewerPopup)
                                        Tap(f.PictureButtonGo)
                                    End Sub)
            ClickLink(oMain.HtmlViewerBible, "G25")
            Assert.Contains("agapao: to love", sStrong)
            Assert.Same(oMain.TabPageDictionary, oMain.TabControlResources.SelectedTab)
            Assert.Contains("agapao: to love", Shown(oMain.HtmlViewerDictionary))
        Finally
            [Stop]()
        End Try
    End Sub

    ' Rules the jobs rest on.

    <Theory>
    <InlineData("Genesis 1:1", "Gen 1:1")>
    <InlineData("1 John 3:16", "1Jn 3:16")>
    <InlineData("Song of Solomon 2", "Son 2:1")>
    <InlineData("Jam 1.5", "Jas 1:5")>
    <InlineData("Ps", "Psa 1:1")>
    <InlineData("Xyz 1:1", "")>
    Public Sub FixReferenceGivesTheBookKeyChapterAndVerse(ByVal sReference As String, ByVal sFixed As String)
        ' Books is a shared global, so each case rebuilds it before parsing.
        Books = New BooksCollection
        FillBooksCollection()
        ' Book names and abbreviations become three-letter keys, a dot works as the separator
        ' between chapter and verse, and a missing chapter or verse defaults to 1. So "Jam 1.5"
        ' gives "Jas 1:5" and "Ps" gives "Psa 1:1", while an unknown book gives the empty string.
        Assert.Equal(sFixed, FixReference(sReference))
    End Sub

    <Theory>
    <InlineData(1, 1, True, True, "Rev 22:1", "Gen 2:1")>
    <InlineData(39, 4, True, True, "Mal 3:1", "Mat 1:1")>
    <InlineData(39, 4, True, False, "Mal 3:1", "Gen 1:1")>
    <InlineData(40, 1, False, True, "Rev 22:1", "Mat 2:1")>
    <InlineData(66, 22, True, True, "Rev 21:1", "Gen 1:1")>
    Public Sub ChapterStepsCrossBooksWithinTheBiblesTestaments(ByVal nBook As Integer, ByVal nChapter As Integer, ByVal bOT As Boolean, ByVal bNT As Boolean, ByVal sPrevious As String, ByVal sNext As String)
        Books = New BooksCollection
        FillBooksCollection()
        Bibles = New BiblesCollection
        ' A bare Bible made only to carry the OT and NT flags that the chapter steps read.
        Dim oBible As VolumeClass = Bibles.Add("X", "X", "", "X")
        oBible.OT = bOT
        oBible.NT = bNT
        g_sBibleKey = "X"
        g_nBookID = nBook
        g_nChapter = nChapter
        ' Both expectations count from the set book and chapter. In the first case Genesis 1 gives
        ' Rev 22:1 back and Gen 2:1 forward, which holds only if the first call leaves the globals
        ' at Genesis 1. Steps wrap at the ends of the Bible's testaments. Malachi 4 in an OT-only
        ' Bible goes forward to Gen 1:1, and Matthew 1 in an NT-only Bible goes back to Rev 22:1.
        Assert.Equal(sPrevious, GotoPreviousChapter())
        Assert.Equal(sNext, GotoNextChapter())
    End Sub

    <Fact>
    Public Sub CompareAndParallelTextPairVersesAndSayWhenNothingIsCompared()
        Dim oMain As MainForm = StartOnKJV()
        Try
            ' The position is set through the globals to Genesis 1:1, where KJV has two verses and
            ' ASV only one.
            g_nBookID = 1 : g_nChapter = 1 : g_nVerse = 1
            g_sParallel1 = "KJV" : g_sParallel2 = "ASV" : g_sParallel3 = "(None)"
            Dim sParallel As String = GetParallelText()
            Assert.Contains("<th><b>KJV</b></th><th><b>ASV</b></th></tr>", sParallel)
            ' ASV's verse 1 closes the first row, after KJV's cell.
            Assert.Contains("In the beginning ASV</font></td></tr>", sParallel)
            ' Verse 2 exists only in KJV, so the ASV cell of the last row is &nbsp;.
            Assert.Contains("<td>&nbsp;</td></tr></table>", sParallel)
            ' Genesis is Old Testament, so KJV's 7225 is linked as H7225.
            Assert.Contains("<a href=""H7225"">7225</a>", sParallel)
            ' With no Bible marked to compare, Compare shows a message instead of verses.
            For Each oBible As VolumeClass In Bibles
                oBible.Compare = False
            Next
            Assert.Contains("No Bibles have been selected to compare", GetCompareText())
        Finally
            [Stop]()
        End Try
    End Sub

End Class
