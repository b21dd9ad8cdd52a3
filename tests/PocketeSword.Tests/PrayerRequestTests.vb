''' <summary>What a user does on the date pickers of the devotional and of prayer requests.</summary>
Friend Module DayPicking

    ''' <summary>Picks a day on a date picker: a tap on its arrow drops the calendar down, the day is picked and another tap closes it.</summary>
    Public Sub PickDate(ByVal oPicker As DateTimePicker, ByVal dateValue As Date)
        ' The point sits 4 pixels in from the right edge and halfway down, where the drop-down
        ' arrow is. On a 100 by 20 picker that is (96, 10).
        Dim oArrow As New MouseEventArgs(MouseButtons.Left, 1, oPicker.Width - 4, oPicker.Height \ 2, 0)
        ' Raise calls the picker's protected OnMouseDown by name. The value is set between the two
        ' presses, as a pick in the open calendar would be.
        Raise(oPicker, "OnMouseDown", oArrow)
        oPicker.Value = dateValue
        Raise(oPicker, "OnMouseDown", oArrow)
    End Sub

End Module

Public Class PrayerRequestTests

    ''' <summary>
    ''' Joins the titles in list order with commas, giving the empty string for an empty list, so a
    ''' whole list compares as one string.
    ''' </summary>
    Private Function Titles(ByVal oForm As PrayerForm) As String
        Dim asTitles As New List(Of String)
        For Each oRequest As PrayerClass In oForm.ListBoxPrayer.Items
            asTitles.Add(oRequest.Title)
        Next
        Return String.Join(",", asTitles)
    End Function

    ''' <summary>
    ''' One Bible is enough for Start to open the window without asking for modules.
    ''' </summary>
    Private Function StartWithBible() As MainForm
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        Return Start(sFolder)
    End Function

    <Fact>
    Public Sub PrayerRequestIsAddedEditedAndDeleted()
        Dim oMain As MainForm = StartWithBible()
        Dim asSeen As New List(Of String)
        ' The request form's handler is set inside the prayer form's handler, before the button
        ' that opens the request form.
        WhenShown(Of PrayerForm)(Sub(oForm)
                                     WhenShown(Of RequestForm)(Sub(oRequest)
                                                                   oRequest.TextBoxTitle.Text = "Family"
                                                                   ' Index 3 and index 1 come back as Supplication and
                                                                   ' Daily when the request is edited.
                                                                   oRequest.ComboBoxType.SelectedIndex = 3
                                                                   oRequest.ComboBoxFrequency.SelectedIndex = 1
                                                                   oRequest.TextBoxPrayer.Text = "Health for all"
                                                                   Tap(PictureButtons(oRequest)(1))
                                                               End Sub)
                                     oForm.ButtonAdd.PerformClick()
                                     ' Clearing the selection first makes selecting item 0 a
                                     ' change, so the details box and the Edit button update.
                                     oForm.ListBoxPrayer.SelectedIndex = -1
                                     oForm.ListBoxPrayer.SelectedIndex = 0
                                     asSeen.Add(Titles(oForm) & "|" & oForm.TextBoxPrayer.Text & "|" & oForm.ButtonEdit.Enabled)
                                     WhenShown(Of RequestForm)(Sub(oRequest)
                                                                   asSeen.Add(oRequest.TextBoxTitle.Text & "|" & oRequest.ComboBoxType.Text & "|" & oRequest.ComboBoxFrequency.Text)
                                                                   oRequest.TextBoxTitle.Text = "Friends"
                                                                   Tap(PictureButtons(oRequest)(1))
                                                               End Sub)
                                     oForm.ButtonEdit.PerformClick()
                                     asSeen.Add(Titles(oForm))
                                     WhenShown(Of RequestForm)(Sub(oRequest)
                                                                   ' An empty title with Yes to the question deletes
                                                                   ' the request: the list ends empty and Edit turns
                                                                   ' off.
                                                                   oRequest.TextBoxTitle.Text = ""
                                                                   AnswerMessageBox("Yes")
                                                                   Tap(PictureButtons(oRequest)(1))
                                                               End Sub)
                                     oForm.ButtonEdit.PerformClick()
                                     asSeen.Add(Titles(oForm) & "|" & oForm.ButtonEdit.Enabled)
                                     ' Button 0 closes the prayer form.
                                     Tap(PictureButtons(oForm)(0))
                                 End Sub)
        oMain.MenuItemPrayerRequests.PerformClick()
        ' Values are gathered inside the handlers and checked only after the window is stopped.
        [Stop]()
        Assert.Equal({"Family|Health for all|True", "Family|Supplication|Daily", "Friends", "|False"}, asSeen)
    End Sub

    <Fact>
    Public Sub EditShowsTheListOfRequestsWhereATapReachesIt()
        Dim oMain As MainForm = StartWithBible()
        ' Type 1 and frequency 2, Daily, starting today, so the request is listed on the day the
        ' form opens.
        AddPrayerRequest("Family", 1, 2, Today, "Health for all")
        Dim sPicked As String = Nothing
        WhenShown(Of PrayerForm)(Sub(oForm)
                                     WhenShown(Of RequestForm)(Sub(oRequest)
                                                                   ' Taps the combo at its place on screen, so the
                                                                   ' title is picked only if the request list is where
                                                                   ' a tap reaches it.
                                                                   TapWhereShown(oRequest.ComboBoxRequests)
                                                                   sPicked = oRequest.ComboBoxRequests.Text
                                                                   Tap(PictureButtons(oRequest)(0))
                                                               End Sub)
                                     oForm.ListBoxPrayer.SelectedIndex = 0
                                     oForm.ButtonEdit.PerformClick()
                                     Tap(PictureButtons(oForm)(0))
                                 End Sub)
        oMain.MenuItemPrayerRequests.PerformClick()
        [Stop]()
        Assert.Equal("Family", sPicked)
    End Sub

    ''' <summary>Requests start on 10 March 2026 (frequency 1 Once … 5 Answered), typed so that the list's order by type is reversed.</summary>
    <Theory>
    <InlineData(-1, "")>
    <InlineData(0, "Monthly,Weekly,Daily,Once")>
    <InlineData(1, "Daily")>
    <InlineData(28, "Weekly,Daily")>
    <InlineData(31, "Monthly,Daily")>
    Public Sub RequestsShowOnTheDaysTheirFrequencyAndStartGive(ByVal nDaysAfterStart As Integer, ByVal sTitles As String)
        Dim oMain As MainForm = StartWithBible()
        Dim dateStart As New Date(2026, 3, 10)
        Dim asFrequencies() As String = {"Once", "Daily", "Weekly", "Monthly", "Answered"}
        ' The type is Max(5 - n, 1): Once 4, Daily 3, Weekly 2, Monthly 1, Answered 1. Sorting by
        ' type lists them Monthly, Weekly, Daily, Once, the reverse of their frequency order.
        For nFrequency As Integer = 1 To 5
            AddPrayerRequest(asFrequencies(nFrequency - 1), Math.Max(5 - nFrequency, 1), nFrequency, dateStart, "Request")
        Next
        Dim sShown As String = Nothing
        WhenShown(Of PrayerForm)(Sub(oForm)
                                     ' Day -1 is before every start, so nothing shows. Day 0 shows
                                     ' all but Answered, and day 1 shows only Daily. Day 28 is
                                     ' four weeks on, adding Weekly. Day 31 lands on the same day
                                     ' of the next month, adding Monthly.
                                     PickDate(oForm.DateTimePickerPrayer, dateStart.AddDays(nDaysAfterStart))
                                     sShown = Titles(oForm)
                                     Tap(PictureButtons(oForm)(0))
                                 End Sub)
        oMain.MenuItemPrayerRequests.PerformClick()
        [Stop]()
        Assert.Equal(sTitles, sShown)
    End Sub

    <Theory>
    <InlineData("", "Details", 0, 0, "Please enter a title for the Prayer Request.")>
    <InlineData("Title", "", 0, 0, "Please enter the details for the Prayer Request.")>
    <InlineData("Title", "Details", -1, 0, "Please select the Prayer Request category.")>
    <InlineData("Title", "Details", 0, -1, "Please select the Prayer Request frequency.")>
    Public Sub RequestFormRefusesARequestLackingAField(ByVal sTitle As String, ByVal sDetails As String, ByVal nType As Integer, ByVal nFrequency As Integer, ByVal sMessage As String)
        Dim oMain As MainForm = StartWithBible()
        Dim asTexts As New List(Of String)
        Dim sShown As String = Nothing
        WhenShown(Of PrayerForm)(Sub(oForm)
                                     ' Each row leaves one field empty, or unselected at index -1.
                                     WhenShown(Of RequestForm)(Sub(oRequest)
                                                                   oRequest.TextBoxTitle.Text = sTitle
                                                                   oRequest.TextBoxPrayer.Text = sDetails
                                                                   oRequest.ComboBoxType.SelectedIndex = nType
                                                                   oRequest.ComboBoxFrequency.SelectedIndex = nFrequency
                                                                   ' Set before OK, which shows the refusal. Button 0
                                                                   ' then leaves the form, and no request is added, so
                                                                   ' the list's titles are empty.
                                                                   AnswerMessageBox("OK", asTexts)
                                                                   Tap(PictureButtons(oRequest)(1))
                                                                   Tap(PictureButtons(oRequest)(0))
                                                               End Sub)
                                     oForm.ButtonAdd.PerformClick()
                                     sShown = Titles(oForm)
                                     Tap(PictureButtons(oForm)(0))
                                 End Sub)
        oMain.MenuItemPrayerRequests.PerformClick()
        [Stop]()
        Assert.Equal({sMessage}, asTexts)
        Assert.Equal("", sShown)
    End Sub

End Class
