Imports Lantaro.Windows.Forms

Public Class StartTests

    <Fact>
    Public Sub StartCreatesTheStoresAndRestoresTheSettingsSavedOnClose()
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        Dim oMain As MainForm = Start(sFolder)
        For Each sStore As String In {"bookmark.lst", "highlight.ovl", "versenotes.sdf", "prayer.prl", "memory.mem"}
            Assert.True(File.Exists(Path.Combine(sFolder, sStore)), sStore)
        Next
        oMain.MenuItemTextLargest.PerformClick()
        [Stop]()
        Assert.True(File.Exists(Path.Combine(sFolder, "PocketeSword.config")))

        g_nHtmlTextSize = 2
        oMain = Start(sFolder)
        Assert.Equal(4, g_nHtmlTextSize)
        Assert.Equal(ZoomLevels.Largest, oMain.HtmlViewerBible.ZoomLevel)
        Assert.Contains("For God so loved the world", Shown(oMain.HtmlViewerBible))
        [Stop]()
    End Sub

End Class

Public Class InputPanelTests

    <Fact>
    Public Sub FocusOnTheNoteShowsTheSoftKeyboardAndItsHandlerMakesRoomForIt()
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        Start(sFolder)
        Dim oForm As New VerseNoteForm
        oForm.Show()
        Raise(oForm.TextBoxVerseNote, "OnGotFocus")
        Assert.True(g_bEnableSIP)
        Assert.Equal(oForm.ClientSize.Height - 112 * g_nResScaler, oForm.TextBoxVerseNote.Height)
        oForm.Close()
        [Stop]()
    End Sub

End Class
