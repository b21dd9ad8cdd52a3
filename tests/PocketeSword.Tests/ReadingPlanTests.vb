Imports System.Data.SqlServerCe
Imports System.Reflection

Public Class ReadingPlanTests

    ''' <summary>Checks or unchecks a node of the wizard's tree as a tap on its box does.</summary>
    Private Sub TapNode(ByVal oNode As TreeNode, ByVal bChecked As Boolean)
        oNode.Checked = bChecked
        Raise(oNode.TreeView, "OnAfterCheck", New TreeViewEventArgs(oNode, TreeViewAction.ByMouse))
    End Sub

    ''' <summary>Opens Bible Reading, builds the plan "Plan" with the wizard as choose sets it, runs act on the reading form and closes it.</summary>
    Private Sub WithPlan(ByVal sFolder As String, ByVal choose As Action(Of WizardForm), ByVal act As Action(Of ReadingForm))
        Dim oMain As MainForm = Start(sFolder)
        ' The wizard handler is registered inside the reading-form handler and before the tap on
        ' button 1 that shows the wizard. act runs only after that tap returns, so by then the
        ' wizard's button 1 has named and saved the plan. Button 0 then closes the reading form.
        WhenShown(Of ReadingForm)(Sub(oForm)
                                      WhenShown(Of WizardForm)(Sub(oWizard)
                                                                   choose(oWizard)
                                                                   oWizard.TextBoxName.Text = "Plan"
                                                                   Tap(PictureButtons(oWizard)(1))
                                                               End Sub)
                                      Tap(PictureButtons(oForm)(1))
                                      act(oForm)
                                      Tap(PictureButtons(oForm)(0))
                                  End Sub)
        ' The menu click shows the reading form and runs the handlers above, and [Stop] follows
        ' only after it returns.
        oMain.MenuItemBibleReading.PerformClick()
        [Stop]()
    End Sub

    ''' <summary>The readings of one day of a plan file, as Book:Start-End, joined by spaces.</summary>
    Private Function Readings(ByVal sPlan As String, ByVal nDay As Integer) As String
        Dim asReadings As New List(Of String)
        ' The plan file is opened directly through its path as a SQL Server Compact database,
        ' apart from the forms that wrote it.
        Using oConnection As New SqlCeConnection("Data Source=" & sPlan)
            oConnection.Open()
            ' ORDER BY ID keeps the rows in the order they were stored, so a day that crosses a
            ' book boundary lists its earlier book first, e.g. "1:43-50 2:1-34". A day with no
            ' rows yields an empty string, which the spreading test uses to check that nothing
            ' follows the last day.
            Using oCommand As New SqlCeCommand("SELECT Book, StartChapter, EndChapter FROM Readings WHERE Day = @Day ORDER BY ID", oConnection)
                oCommand.Parameters.Add(New SqlCeParameter("@Day", nDay))
                Using oReader As SqlCeDataReader = oCommand.ExecuteReader()
                    While oReader.Read()
                        asReadings.Add(oReader("Book") & ":" & oReader("StartChapter") & "-" & oReader("EndChapter"))
                    End While
                End Using
            End Using
        End Using
        Return String.Join(" ", asReadings)
    End Function

    <Fact>
    Public Sub WizardBuildsAPlanThatTheReadingFormSteps()
        Dim sFolder As String = NewFolder()
        ' KJV holds one verse in each of chapters 1 and 2 of book 8, and the first of these
        ' carries a link to H8199. WEB holds only chapter 2, and the dictionary SD has the H8199
        ' entry that the link opens.
        MakeBible(sFolder, "KJV", True, True, 8, 1, 1, "Judges ruled<link>8199</link>", 8, 2, 1, "Naomi had a kinsman")
        MakeBible(sFolder, "WEB", True, True, 8, 2, 1, "Naomi had a relative")
        MakeDictionary(sFolder, "SD", True, "H8199", "shaphat: to judge")
        Dim asSeen As New List(Of String)
        WithPlan(sFolder, Sub(oWizard)
                              ' Unchecking the root clears every book, and then only the book at
                              ' index 7 of the first group is checked. As asserted below, its
                              ' label is Ruth, day 1 reads its chapter 1 and day 2 its chapter 2.
                              TapNode(oWizard.TreeViewWizard.Nodes(0), False)
                              TapNode(oWizard.TreeViewWizard.Nodes(0).Nodes(0).Nodes(7), True)
                          End Sub,
                 Sub(oForm)
                     Dim aButtons As List(Of PictureButton) = PictureButtons(oForm)
                     ' The entries of asSeen are checked by position, so these adds must stay in
                     ' this order: first day, popup text, title after the popup closes, next day
                     ' with its box, second Bible, box on returning to day 1, and the reopened
                     ' form.
                     asSeen.Add(oForm.ComboBoxReadings.Text & ": " & Shown(oForm.HtmlViewerReading))
                     ' The popup handler is set before the link is clicked, and it records the
                     ' dictionary text and then closes the popup with its button 1.
                     WhenShown(Of PopupForm)(Sub(oPopup)
                                                 asSeen.Add(Shown(oPopup.HtmlViewerPopup))
                                                 Tap(PictureButtons(oPopup)(1))
                                             End Sub)
                     ClickLink(oForm.HtmlViewerReading, "H8199")
                     asSeen.Add(oForm.Text)
                     ' Day 1 is marked completed before moving on. aButtons(3) then shows chapter
                     ' 2 with its box unchecked, which gives "Naomi had a kinsmanFalse" once the
                     ' Boolean is appended to the text.
                     Tap(oForm.CheckBoxCompleted)
                     Tap(aButtons(3))
                     asSeen.Add(Shown(oForm.HtmlViewerReading) & oForm.CheckBoxCompleted.Checked)
                     ' Index 1 picks WEB, and its chapter 2 text replaces the KJV text.
                     oForm.ComboBoxBibles.SelectedIndex = 1
                     asSeen.Add(Shown(oForm.HtmlViewerReading))
                     ' aButtons(2) goes back to day 1, whose Completed box is expected to be
                     ' checked again, so completion is kept per day.
                     Tap(aButtons(2))
                     asSeen.Add(oForm.CheckBoxCompleted.Checked)
                 End Sub)
        ' A second start on the same folder must show day 2 of "Plan" in the WEB text, so both the
        ' plan's progress and the Bible choice outlast the restart.
        Dim oMain As MainForm = Start(sFolder)
        WhenShown(Of ReadingForm)(Sub(oForm)
                                      asSeen.Add(oForm.ComboBoxReadings.Text & ": " & Shown(oForm.HtmlViewerReading))
                                      Tap(PictureButtons(oForm)(0))
                                  End Sub)
        oMain.MenuItemBibleReading.PerformClick()
        [Stop]()
        Assert.Equal(7, asSeen.Count)
        Assert.Contains("Plan: Ruth 1:1-1", asSeen(0))
        Assert.Contains("Judges ruled", asSeen(0))
        Assert.Contains("shaphat: to judge", asSeen(1))
        Assert.Equal("Pocket e-Sword", asSeen(2))
        Assert.Contains("Naomi had a kinsmanFalse", asSeen(3))
        Assert.Contains("Naomi had a relative", asSeen(4))
        Assert.Equal("True", asSeen(5))
        Assert.Contains("Plan: Ruth 2:1-1", asSeen(6))
        Assert.Contains("Naomi had a relative", asSeen(6))
    End Sub

    ''' <summary>
    ''' Each row gives the group to leave out, the timeframe radio button, the days off, the date
    ''' count the details report, and the readings of day 1, day 2 and the last day. For example,
    ''' with the OT row's group unchecked the plan starts at book 40 with four chapters a day. The
    ''' day after the last must have no readings.
    ''' </summary>
    <Theory>
    <InlineData("", "RadioButton1Month", "", 29, "1:1-42", "1:43-50 2:1-34", "66:10-22")>
    <InlineData("OT", "RadioButton3Months", "Sunday Saturday", 65, "40:1-4", "40:5-8", "66:19-22")>
    <InlineData("", "RadioButton1Year", "", 397, "1:1-3", "1:4-6", "66:22-22")>
    Public Sub WizardSpreadsTheChosenBooksOverTheTimeframe(ByVal sUncheck As String, ByVal sTimeframe As String, ByVal sDaysOff As String, ByVal nDays As Integer, ByVal sFirst As String, ByVal sSecond As String, ByVal sLast As String)
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 1, 1, 1, "In the beginning")
        Dim sDetails As String = ""
        WithPlan(sFolder, Sub(oWizard)
                              If sUncheck = "OT" Then TapNode(oWizard.TreeViewWizard.Nodes(0).Nodes(0), False)
                              For Each sDay As String In sDaysOff.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                                  ' The day boxes and timeframe buttons are non-public instance
                                  ' properties, reached by reflection under names built from the
                                  ' row, e.g. "CheckBox" & "Sunday". Tapping a day box takes that
                                  ' day off.
                                  Tap(GetType(WizardForm).GetProperty("CheckBox" & sDay, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oWizard))
                              Next
                              Tap(GetType(WizardForm).GetProperty(sTimeframe, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oWizard))
                              ' The details text is read after every tap, so it reflects the
                              ' chosen books, days off and timeframe.
                              sDetails = oWizard.TextBoxDetails.Text
                          End Sub, Sub(oForm) Return)
        ' The wizard saves the plan as its name plus ".brp" in the data folder. act is empty, so
        ' the file is read only after the reading form has closed.
        Dim sPlan As String = Path.Combine(sFolder, "Plan.brp")
        Assert.Contains(" " & nDays & " reading plan dates", sDetails)
        Assert.Equal({sFirst, sSecond, sLast, ""}, {Readings(sPlan, 1), Readings(sPlan, 2), Readings(sPlan, nDays), Readings(sPlan, nDays + 1)})
    End Sub

    ''' <summary>Completing the plan's last day asks whether to reset it (Yes) or delete it (No).</summary>
    <Theory>
    <InlineData("Yes", "Plan|1|False|False|True")>
    <InlineData("No", "|0|False|False|False")>
    Public Sub CompletingTheLastDayResetsOrDeletesThePlan(ByVal sAnswer As String, ByVal sExpected As String)
        Dim sFolder As String = NewFolder()
        ' Only chapter 1 of book 31 exists and node index 30 is checked alone, so the plan is
        ' expected to end on the day it starts. Completing that day therefore asks the
        ' reset-or-delete question.
        MakeBible(sFolder, "KJV", True, True, 31, 1, 1, "The vision of Obadiah")
        Dim sSeen As String = Nothing
        WithPlan(sFolder, Sub(oWizard)
                              TapNode(oWizard.TreeViewWizard.Nodes(0), False)
                              TapNode(oWizard.TreeViewWizard.Nodes(0).Nodes(0).Nodes(30), True)
                          End Sub,
                 Sub(oForm)
                     ' The answer is set up before the tap, because completing the last day raises
                     ' the message box during that tap.
                     AnswerMessageBox(sAnswer)
                     Tap(oForm.CheckBoxCompleted)
                     ' With Yes, "Plan" stays selected, back at day 1 with nothing completed, and
                     ' the file is kept. With No, no plan is selected, the day is 0 and the .brp
                     ' file is deleted.
                     sSeen = oForm.ComboBoxReadings.Text & "|" & oForm.m_nReadingDay & "|" & oForm.CheckBoxCompleted.Checked & "|" & oForm.IsReadingCompleted(1)
                 End Sub)
        Assert.Equal(sExpected, sSeen & "|" & File.Exists(Path.Combine(sFolder, "Plan.brp")))
    End Sub

    <Theory>
    <InlineData("books", "No books of the bible have been selected to read.")>
    <InlineData("days", "No days of the week have been selected to read.")>
    <InlineData("", "Please enter a name for the Reading Plan.")>
    <InlineData("My.Plan", "Plan Name cannot contain \/:*?""<>|.")>
    Public Sub WizardRefusesAPlanWithoutBooksDaysOrAGoodName(ByVal sLack As String, ByVal sMessage As String)
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, 1, 1, 1, "In the beginning")
        Dim oMain As MainForm = Start(sFolder)
        Dim asTexts As New List(Of String)
        WhenShown(Of ReadingForm)(Sub(oForm)
                                      WhenShown(Of WizardForm)(Sub(oWizard)
                                                                   If sLack = "books" Then TapNode(oWizard.TreeViewWizard.Nodes(0), False)
                                                                   If sLack = "days" Then
                                                                       ' The seven boxes start checked, so tapping each one
                                                                       ' leaves no day to read.
                                                                       For Each oBox As CheckBox In {oWizard.CheckBoxSunday, oWizard.CheckBoxMonday, oWizard.CheckBoxTuesday, oWizard.CheckBoxWednesday, oWizard.CheckBoxThursday, oWizard.CheckBoxFriday, oWizard.CheckBoxSaturday}
                                                                           Tap(oBox)
                                                                       Next
                                                                   End If
                                                                   ' Only the name rows get a bad name: the dotted row
                                                                   ' keeps its dotted text and the empty row leaves the
                                                                   ' box empty. The books and days rows use the valid
                                                                   ' "Plan", so only their own lack is reported.
                                                                   oWizard.TextBoxName.Text = If(sLack.Contains("."), sLack, If(sLack = "", "", "Plan"))
                                                                   ' Messages are answered OK and their texts
                                                                   ' collected. The wizard's button 1 is expected to be
                                                                   ' refused, and button 0 then leaves the wizard so
                                                                   ' that the reading form can close.
                                                                   AnswerMessageBox("OK", asTexts)
                                                                   Tap(PictureButtons(oWizard)(1))
                                                                   Tap(PictureButtons(oWizard)(0))
                                                               End Sub)
                                      Tap(PictureButtons(oForm)(1))
                                      Tap(PictureButtons(oForm)(0))
                                  End Sub)
        oMain.MenuItemBibleReading.PerformClick()
        [Stop]()
        ' Exactly one message and no .brp file in the folder show that the refused plan was not
        ' saved.
        Assert.Equal({sMessage}, asTexts)
        Assert.Empty(Directory.GetFiles(sFolder, "*.brp"))
    End Sub

End Class
