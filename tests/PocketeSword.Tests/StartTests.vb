Imports Lantaro.Windows.Forms

Public Class StartTests

    <Fact>
    Public Sub StartCreatesTheStoresAndRestoresTheSettingsSavedOnClose()
        Dim sFolder As String = NewFolder()
        ' The numbers after the two flags are book, chapter and verse, so 43, 3, 16 is the verse
        ' asserted elsewhere as Joh 3:16.
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        Dim oMain As MainForm = Start(sFolder)
        ' All five store files must exist in the folder straight after Start, before anything has
        ' been saved.
        For Each sStore As String In {"bookmark.lst", "highlight.ovl", "versenotes.sdf", "prayer.prl", "memory.mem"}
            Assert.True(File.Exists(Path.Combine(sFolder, sStore)), sStore)
        Next
        ' The largest text size is the setting that must survive the restart below.
        oMain.MenuItemTextLargest.PerformClick()
        [Stop]()
        Assert.True(File.Exists(Path.Combine(sFolder, "PocketeSword.config")))

        ' Setting the global to 2 before restarting means the check for 4 below can only pass if
        ' Start read the size back from the config file written by Stop.
        g_nHtmlTextSize = 2
        oMain = Start(sFolder)
        ' The largest size appears as 4 in the global and as ZoomLevels.Largest in the viewer.
        Assert.Equal(4, g_nHtmlTextSize)
        Assert.Equal(ZoomLevels.Largest, oMain.HtmlViewerBible.ZoomLevel)
        Assert.Contains("For God so loved the world", Shown(oMain.HtmlViewerBible))
        [Stop]()
    End Sub

    <Fact>
    Public Sub ABibleModuleThatCannotBeReadIsReportedAndTheOthersStillLoad()
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        Start(sFolder)
        ' A second module AAA is made and its Details description set to NULL so it cannot be
        ' read; Start has already run, so only the refill below meets it.
        Execute(MakeBible(sFolder, "AAA", True, True, 43, 3, 16, "For God so loved"), "UPDATE Details SET Description = NULL")
        Dim asTexts As New List(Of String)
        ' The message box is answered with OK and its text kept, so the report can be compared
        ' word for word.
        AnswerMessageBox("OK", asTexts)
        ' A fresh collection is used so the count below reflects this fill alone and not the
        ' modules Start loaded.
        Bibles = New BiblesCollection
        FillBiblesCollection()
        Assert.Equal({"Error opening Bible module '" & Path.Combine(sFolder, "AAA.bbl") & "'."}, asTexts)
        ' The unreadable module is left out and KJV alone remains.
        Assert.Equal(1, Bibles.Count)
        Assert.Equal("KJV", Bibles(0).Abbreviation)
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
        ' Raising OnGotFocus runs the note box's focus handler without the box needing real focus.
        Raise(oForm.TextBoxVerseNote, "OnGotFocus")
        Assert.True(g_bEnableSIP)
        ' The box must fill the client height less the toolbar and 112 units times g_nResScaler; a
        ' 320 high client, a 24 high toolbar and a scaler of 1 give 320 - 24 - 112 = 184.
        Assert.Equal(oForm.ClientSize.Height - oForm.ToolBarNote.Height - 112 * g_nResScaler, oForm.TextBoxVerseNote.Height)
        oForm.Close()
        [Stop]()
    End Sub

End Class

Public Class ButtonLabelTests

    ''' <summary>The share of dark pixels inside the button less 4 units a side, as it draws itself.</summary>
    Private Shared Function Ink(ByVal oButton As Button) As Double
        ' The button is drawn as it draws itself, and the bitmap is released when the share has
        ' been worked out.
        Using oBitmap As New Drawing.Bitmap(oButton.Width, oButton.Height)
            oButton.DrawToBitmap(oBitmap, New Drawing.Rectangle(0, 0, oButton.Width, oButton.Height))
            Dim nDark As Integer = 0
            ' The loops run from 4 to size minus 5, so width minus 8 columns by height minus 8
            ' rows match the divisor below; a 20 by 20 button samples 12 by 12 = 144 pixels.
            For x As Integer = 4 To oButton.Width - 5
                For y As Integer = 4 To oButton.Height - 5
                    ' A brightness below 0.5 counts as ink against the light face of the button.
                    If oBitmap.GetPixel(x, y).GetBrightness() < 0.5 Then nDark += 1
                Next
            Next
            ' VB's / gives a Double, so 5 dark pixels out of 144 yield about 0.035.
            Return nDark / ((oButton.Width - 8) * (oButton.Height - 8))
        End Using
    End Function

    <Fact>
    Public Sub TwentyUnitButtonsDrawTheirLabels()
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        Dim oMain As MainForm = Start(sFolder)
        ' The main form's reference button and every button of the four forms are gathered,
        ' including those placed inside panels.
        Dim aButtons As New List(Of Button) From {oMain.ButtonReference}
        Dim aForms As Form() = {New BookmarksForm, New MemorizeForm, New ReviewForm, New PrayerForm}
        For Each oForm As Form In aForms
            oForm.Show()
            aButtons.AddRange(oForm.Controls.OfType(Of Button))
            aButtons.AddRange(oForm.Controls.OfType(Of Panel).SelectMany(Function(o) o.Controls.OfType(Of Button)))
        Next
        ' The four forms and the main form hold 15 such buttons in all, so adding or removing one
        ' on any of them changes this count.
        Assert.Equal(15, aButtons.Count)
        For Each oButton As Button In aButtons
            ' Each button needs more than 2% dark pixels, so a button that draws no label fails,
            ' and its text names it.
            Assert.True(Ink(oButton) > 0.02, oButton.Text)
        Next
        For Each oForm As Form In aForms
            oForm.Close()
        Next
        [Stop]()
    End Sub

End Class
