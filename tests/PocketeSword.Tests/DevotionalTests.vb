''' <summary>
''' Builds a KJV Bible holding John 3:16 and two devotionals, opens the daily devotional from the
''' main menu and records the viewer's text at each step: today's AAA entry, the verse popup reached
''' through its link, AAA's entry for a date forty days on, then BBB's entry for that date.
''' </summary>
Public Class DevotionalTests

    <Fact>
    Public Sub DevotionalShowsTodayAPickedDayAnotherVolumeAndItsLinks()
        Dim sFolder As String = NewFolder()
        ' Forty days ahead never falls on today's month and day, so the later entries cannot be
        ' confused with today's.
        Dim dateOther As Date = Date.Today.AddDays(40)
        MakeBible(sFolder, "KJV", True, True, 43, 3, 16, "For God so loved the world")
        MakeDevotional(sFolder, "AAA", Date.Today.Month, Date.Today.Day, "Today in AAA, read <link>Joh_3:16</link>.", dateOther.Month, dateOther.Day, "Later in AAA")
        MakeDevotional(sFolder, "BBB", dateOther.Month, dateOther.Day, "Later in BBB")
        Dim oMain As MainForm = Start(sFolder)
        Dim asShown As New List(Of String)
        WhenShown(Of DevotionalForm)(Sub(oForm)
                                         asShown.Add(Shown(oForm.HtmlViewerDevotional))
                                         ' Registered before the link is clicked, so its timer is
                                         ' already polling when the popup appears.
                                         WhenShown(Of PopupForm)(Sub(oPopup)
                                                                     asShown.Add(Shown(oPopup.HtmlViewerPopup))
                                                                     Tap(PictureButtons(oPopup)(1))
                                                                 End Sub)
                                         ClickLink(oForm.HtmlViewerDevotional, "Joh_3:16")
                                         PickDate(oForm.DateTimePickerDevotional, dateOther)
                                         asShown.Add(Shown(oForm.HtmlViewerDevotional))
                                         ' Index 1 is the second volume, and the date picked above
                                         ' stays, so BBB's later entry is expected.
                                         oForm.ComboBoxDevotionals.SelectedIndex = 1
                                         asShown.Add(Shown(oForm.HtmlViewerDevotional))
                                         Tap(PictureButtons(oForm)(0))
                                     End Sub)
        oMain.MenuItemDailyDevotional.PerformClick()
        [Stop]()
        Assert.Equal(4, asShown.Count)
        Assert.Contains("Today in AAA", asShown(0))
        Assert.Contains("For God so loved the world", asShown(1))
        Assert.Contains("Later in AAA", asShown(2))
        Assert.Contains("Later in BBB", asShown(3))
    End Sub

End Class
