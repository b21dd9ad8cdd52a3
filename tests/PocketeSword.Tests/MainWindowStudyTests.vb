Imports Lantaro.Windows.Forms

''' <summary>Study in the main window: history, text size, Commentary and Dictionary tabs, About, Information, Font Options, settings.</summary>
Public Class MainWindowStudyTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own folder, and Dispose
    ''' stops the window after each one.
    ''' </summary>
    Private ReadOnly m_sFolder As String = NewFolder()

    ''' <summary>A Bible of two books with Strong's links, a commentary with a cross-reference, a Strong's dictionary with H and G topics.</summary>
    Private Function StartWithModules() As MainForm
        ' Genesis 1 and 2 give a next chapter to step to after following a cross-reference. John
        ' 3:16 is where the window opens.
        MakeBible(m_sFolder, "KJV", True, True, 1, 1, 1, "In the beginning<link>7225</link> God created", 1, 2, 1, "Thus the heavens were finished", _
                  43, 3, 16, "For God<link>2316</link> so loved the world")
        ' Two entries, for John 3:16 and Genesis 1:1, each given as book, chapter and two verse
        ' numbers before its text. The John entry holds a single cross-reference and a combined
        ' one.
        MakeCommentary(m_sFolder, "MHC", 43, 3, 16, 16, "God's love. See <link>Gen_1:1</link> and <link>Gen_1:1-2:3; Joh_1:1-5</link>", 1, 1, 1, 1, "Creation.")
        ' Topics H7225 and G2316 match the Strong's links in the Bible, and H7225 links back to
        ' Genesis 1:1.
        MakeDictionary(m_sFolder, "SGD", True, "H7225", "beginning, first. <link>Gen_1:1</link>", "G2316", "a deity, God")
        Return Start(m_sFolder)
    End Function

    Private Sub ShowTab(ByVal oMain As MainForm, ByVal oPage As TabPage)
        ' Selecting by the page's index works whatever tabs the loaded modules add. DoEvents lets
        ' the tab change be handled before the test reads the viewers.
        oMain.TabControlResources.SelectedIndex = oMain.TabControlResources.TabPages.IndexOf(oPage)
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a viewer's link and answers the popup with Go (button 0) or OK (button 1), returning what the popup showed.</summary>
    Private Function FollowLink(ByVal oViewer As HTMLViewer, ByVal sTarget As String, ByVal nButton As Integer) As String
        Dim sShown As String = Nothing
        ' Registered before the click, since the popup shows as a result of it. The label and the
        ' shown text are joined with | so callers can check either part.
        WhenShown(Of PopupForm)(Sub(f)
                                    sShown = f.LabelPopup.Text & "|" & Shown(f.HtmlViewerPopup)
                                    Tap(PictureButtons(f)(nButton))
                                End Sub)
        ClickLink(oViewer, sTarget)
        Return sShown
    End Function

    <Fact>
    Public Sub CommentaryTabShowsTheVerseAndGoFollowsItsCrossReference()
        Dim oMain As MainForm = StartWithModules()
        ShowTab(oMain, oMain.TabPageCommentary)
        Assert.Contains("God's love. See Gen_1:1 and Gen_1:1-2:3; Joh_1:1-5", Shown(oMain.HtmlViewerCommentary))
        ' Button 0, Go, moves to the reference: the Bible tab comes forward showing Genesis 1:1.
        Assert.Contains("Gen 1:1|", FollowLink(oMain.HtmlViewerCommentary, "Gen_1:1", 0))
        Assert.Equal(oMain.TabPageBible, oMain.TabControlResources.SelectedTab)
        Assert.Equal("Gen 1:1", oMain.ButtonReference.Text)
        Assert.Contains("In the beginning", Shown(oMain.HtmlViewerBible))
    End Sub

    <Fact>
    Public Sub AnOpeningTagWithNoClosingOneEndsTheConversionWithTheRestOfTheText()
        Dim sResult As String = Nothing
        ' Runs on a background thread with a five-second wait, so a conversion that never returns
        ' fails the assert instead of hanging the run. A timed-out run leaves sResult as Nothing.
        ' An unclosed tag is dropped and the text after it is kept: "a <hebrew>b" gives "a b".
        Dim oRun As New Threading.Thread(Sub() sResult = ConvertHebrewWords("a <hebrew>b").ToString() & "|" & ConvertStrongLinks("c <link>d", 43).ToString()) With {.IsBackground = True}
        oRun.Start()
        oRun.Join(5000)
        Assert.Equal("a b|c d", sResult)
    End Sub

    <Fact>
    Public Sub DictionaryTabFiltersTopicsShowsOneAndFollowsItsLink()
        Dim oMain As MainForm = StartWithModules()
        ShowTab(oMain, oMain.TabPageDictionary)
        ' H7### keeps the topics starting with H7, so only H7225 remains and G2316 is filtered
        ' out.
        oMain.ComboBoxFilter.SelectedIndex = oMain.ComboBoxFilter.Items.IndexOf("H7###")
        Assert.Equal(New Object() {"H7225"}, oMain.ComboBoxTopics.Items.Cast(Of Object).ToArray())
        oMain.ComboBoxTopics.SelectedIndex = 0
        Assert.Contains("beginning, first", Shown(oMain.HtmlViewerDictionary))
        ' The popup for the dictionary's link already shows the verse text, and Go then reaches
        ' the Bible at Genesis 1:1.
        Assert.Contains("In the beginning", FollowLink(oMain.HtmlViewerDictionary, "Gen_1:1", 0))
        Assert.Equal("Gen 1:1", oMain.ButtonReference.Text)
    End Sub

    <Fact>
    Public Sub StrongsPopupStillSwitchesDictionaryAfterAPopupOverItCloses()
        ' A second Strong's dictionary with its own H7225 entry gives the popup another dictionary
        ' to switch to.
        MakeDictionary(m_sFolder, "TSD", True, "H7225", "reshith, the start. <link>Gen_1:1</link>")
        Dim oMain As MainForm = StartWithModules()
        ShowTab(oMain, oMain.TabPageCommentary)
        ' Goes to Genesis 1:1, whose verse carries the H7225 link clicked below.
        FollowLink(oMain.HtmlViewerCommentary, "Gen_1:1", 0)
        Dim sTo As String = Nothing, sShown As String = Nothing
        WhenShown(Of PopupForm)(Sub(f)
                                    ' The link clicked in the popup opens a second popup,
                                    ' FormPopup2, while this handler is still running. A 20 ms
                                    ' timer waits for it to show and closes it with OK.
                                    Dim oTimer As New Timer With {.Interval = 20}
                                    AddHandler oTimer.Tick, Sub()
                                                                If FormPopup2 IsNot Nothing AndAlso FormPopup2.Visible Then
                                                                    oTimer.Stop()
                                                                    Tap(PictureButtons(FormPopup2)(1))
                                                                End If
                                                            End Sub
                                    oTimer.Start()
                                    ClickLink(f.HtmlViewerPopup, "Gen_1:1")
                                    ' Which dictionary the popup opens on is not fixed here, so
                                    ' the switch goes to whichever one is not current.
                                    sTo = If(f.ComboBoxResources.Text = "SGD", "TSD", "SGD")
                                    f.ComboBoxResources.SelectedIndex = f.ComboBoxResources.FindStringExact(sTo)
                                    sShown = Shown(f.HtmlViewerPopup)
                                    Tap(PictureButtons(f)(1))
                                End Sub)
        ClickLink(oMain.HtmlViewerBible, "H7225")
        ' Seeing the other dictionary's own entry proves the switch took effect after the nested
        ' popup closed.
        Assert.Contains(If(sTo = "TSD", "reshith, the start", "beginning, first"), sShown)
    End Sub

    <Fact>
    Public Sub BackAndForwardWalkTheTrailAndTheirListsJumpInIt()
        Dim oMain As MainForm = StartWithModules()
        ShowTab(oMain, oMain.TabPageCommentary)
        ' The trail so far is Joh 3:16, then Gen 1:1 through Go, then Gen 2:1 with the
        ' next-chapter button.
        FollowLink(oMain.HtmlViewerCommentary, "Gen_1:1", 0)
        Tap(PictureButtons(oMain.PanelBible)(1))
        Assert.Equal("Gen 2:1", oMain.ButtonReference.Text)
        ' The previous list holds the earlier places, nearest first.
        Assert.Equal({"Gen 1:1", "Joh 3:16"}, oMain.ContextMenuPrevious.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())

        ' A step back leaves Gen 2:1 as the only forward entry.
        Press(oMain.ToolBarButtonPrevious)
        Assert.Equal("Gen 1:1", oMain.ButtonReference.Text)
        Assert.True(oMain.ToolBarButtonNext.Enabled)
        Assert.Equal({"Gen 2:1"}, oMain.ContextMenuNext.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())

        ' Item 0 of the previous list is now Joh 3:16, the start of the trail, so Previous turns
        ' off.
        oMain.ContextMenuPrevious.MenuItems(0).PerformClick()
        Assert.Equal("Joh 3:16", oMain.ButtonReference.Text)
        Assert.Contains("so loved the world", Shown(oMain.HtmlViewerBible))
        Assert.False(oMain.ToolBarButtonPrevious.Enabled)

        ' The forward list is Gen 1:1, Gen 2:1, so item 1 jumps two steps to the end. Next is then
        ' disabled, and pressing it changes nothing.
        oMain.ContextMenuNext.MenuItems(1).PerformClick()
        Assert.Equal("Gen 2:1", oMain.ButtonReference.Text)
        Assert.False(oMain.ToolBarButtonNext.Enabled)
        Press(oMain.ToolBarButtonNext)
        Assert.Equal("Gen 2:1", oMain.ButtonReference.Text)
    End Sub

    ''' <summary>Thirteen chapters walked: each list holds at most ten, nearest first, and its n-th item moves n steps.</summary>
    <Theory>
    <InlineData(1, "Joh 14:1")>
    <InlineData(4, "Joh 11:1")>
    <InlineData(10, "Joh 5:1")>
    Public Sub HistoryListsHoldTheNearestTenAndTheirNthItemMovesNSteps(ByVal nItem As Integer, ByVal sReference As String)
        ' John 3:16 plus chapters 4 to 15, each with one verse.
        Dim aVerses As New List(Of Object) From {43, 3, 16, "For God so loved the world"}
        For nChapter As Integer = 4 To 15
            aVerses.AddRange({43, nChapter, 1, "Chapter " & nChapter})
        Next
        MakeBible(m_sFolder, "KJV", True, True, aVerses.ToArray())
        Dim oMain As MainForm = Start(m_sFolder)
        ' Twelve steps from John 3 reach John 15, a trail of thirteen places.
        For n As Integer = 1 To 12
            Tap(PictureButtons(oMain.PanelBible)(1))
        Next
        Dim aBack As String() = oMain.ContextMenuPrevious.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
        ' The twelve earlier places are capped at ten: Joh 14:1 nearest, down to Joh 5:1, which
        ' leaves John 4 and John 3 out.
        Assert.Equal({"Joh 14:1", "Joh 5:1"}, {aBack.First(), aBack.Last()})
        Assert.Equal(10, aBack.Length)

        ' Item n moves n steps back: item 4 from John 15 is John 11.
        oMain.ContextMenuPrevious.MenuItems(nItem - 1).PerformClick()
        Assert.Equal(sReference, oMain.ButtonReference.Text)
        ' The n places passed become the forward list, nearest first, so its item n leads back to
        ' John 15.
        Assert.Equal(Math.Min(nItem, 10), oMain.ContextMenuNext.MenuItems.Count)
        oMain.ContextMenuNext.MenuItems(nItem - 1).PerformClick()
        Assert.Equal("Joh 15:1", oMain.ButtonReference.Text)
        Assert.Contains("Chapter 15", Shown(oMain.HtmlViewerBible))
        Assert.False(oMain.ToolBarButtonNext.Enabled)
        Assert.Equal(0, oMain.ContextMenuNext.MenuItems.Count)
    End Sub

    <Fact>
    Public Sub TextSizeSetsEveryViewerAndTicksOneItem()
        Dim oMain As MainForm = StartWithModules()
        ' One menu click sets all three viewers, and only the chosen size stays checked.
        oMain.MenuItemTextSmaller.PerformClick()
        For Each oViewer As HTMLViewer In {oMain.HtmlViewerBible, oMain.HtmlViewerCommentary, oMain.HtmlViewerDictionary}
            Assert.Equal(ZoomLevels.Smaller, oViewer.ZoomLevel)
        Next
        Assert.True(oMain.MenuItemTextSmaller.Checked)
        Assert.False(oMain.MenuItemTextMedium.Checked)
    End Sub

    <Fact>
    Public Sub AboutAndInformationShowInThePopup()
        Dim oMain As MainForm = StartWithModules()
        Dim sShown As String = Nothing
        WhenShown(Of PopupForm)(Sub(f)
                                    sShown = f.LabelPopup.Text & "|" & Shown(f.HtmlViewerPopup)
                                    Tap(PictureButtons(f)(1))
                                End Sub)
        oMain.MenuItemAbout.PerformClick()
        Assert.StartsWith("About Pocket e-Sword|", sShown)
        Assert.Contains("Version", sShown)

        ' Each tuple holds a tab, the start of the popup's label and text for that tab's module,
        ' and text the popup must contain. Information reports on the module of the selected tab.
        For Each oCase In {Tuple.Create(oMain.TabPageBible, "KJV Information|KJV Bible", "About KJV"), _
                           Tuple.Create(oMain.TabPageCommentary, "MHC Information|MHC Commentary", "About MHC"), _
                           Tuple.Create(oMain.TabPageDictionary, "SGD Information|SGD Dictionary", "About SGD")}
            ShowTab(oMain, oCase.Item1)
            sShown = Nothing
            WhenShown(Of PopupForm)(Sub(f)
                                        sShown = f.LabelPopup.Text & "|" & Shown(f.HtmlViewerPopup)
                                        Tap(PictureButtons(f)(1))
                                    End Sub)
            oMain.MenuItemInformation.PerformClick()
            Assert.StartsWith(oCase.Item2, sShown)
            Assert.Contains(oCase.Item3, sShown)
        Next
    End Sub

    <Fact>
    Public Sub FontOptionsOkAppliesClearTypeAndRedrawsTheBible()
        Dim oMain As MainForm = StartWithModules()
        ' Read before the dialog so the font after OK can be compared with it.
        Dim sBaseFont As String = g_sBaseFont
        WhenShown(Of FontForm)(Sub(f)
                                   f.CheckBoxClearType.Checked = False
                                   Tap(PictureButtons(f)(1))
                               End Sub)
        oMain.MenuItemFontOptions.PerformClick()
        Assert.False(g_bClearType)
        Assert.False(oMain.HtmlViewerCommentary.ClearType)
        ' Only Tahoma in the base font is swapped for the default font; a base font without Tahoma
        ' must come back unchanged.
        Assert.Equal(sBaseFont.Replace("Tahoma", g_sDefaultFont), g_sBaseFont)
        ' The Bible is drawn again after OK.
        Assert.Contains("so loved the world", Shown(oMain.HtmlViewerBible))
    End Sub

    <Fact>
    Public Sub SettingsSavedOnCloseAreRestoredAtTheNextStart()
        ' A second dictionary makes choosing SGD a real choice that the next start must restore.
        MakeDictionary(m_sFolder, "ISB", False, "Abba", "Father")
        Dim oMain As MainForm = StartWithModules()
        ShowTab(oMain, oMain.TabPageDictionary)
        oMain.ComboBoxDictionaries.SelectedIndex = oMain.ComboBoxDictionaries.FindStringExact("SGD")
        ShowTab(oMain, oMain.TabPageCommentary)
        FollowLink(oMain.HtmlViewerCommentary, "Gen_1:1", 0)
        WhenShown(Of FontForm)(Sub(f)
                                   f.CheckBoxClearType.Checked = False
                                   Tap(PictureButtons(f)(1))
                               End Sub)
        oMain.MenuItemFontOptions.PerformClick()
        ' Closing saves the settings, and the next Start on the same folder reads them back.
        [Stop]()

        oMain = Start(m_sFolder)
        Assert.Equal("Gen 1:1", oMain.ButtonReference.Text)
        Assert.Equal("SGD", oMain.ComboBoxDictionaries.Text)
        ' ClearType, turned off before closing, is restored to the Bible viewer too.
        Assert.False(oMain.HtmlViewerBible.ClearType)
        Assert.Contains("In the beginning", Shown(oMain.HtmlViewerBible))
    End Sub

    ''' <summary>
    ''' Runs after every test, including those that already called Stop, as the settings test does.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

End Class
