Imports Lantaro.Windows.Forms

''' <summary>Scripture Memory: MemorizeForm, MemoryForm, Review and the four tests.</summary>
Public Class ScriptureMemoryTests

    ''' <summary>Verses whose distinct words differ in length, so a blank's length names its word; Joh 3:16 has 14 words.</summary>
    Private Shared ReadOnly Verses() As Object = { _
        19, 23, 1, "The LORD'S my shepherd", _
        43, 11, 35, "Jesus wept.", _
        43, 3, 16, "For God so loved the world, that he gave his one and only Son.", _
        19, 150, 6, "Amen.", _
        19, 150, 1, "O ye all, LORD; bless", _
        19, 150, 2, "O ye all, LORD; bless people", _
        19, 150, 3, "O ye all, LORD; bless people praises"}

    ''' <summary>Starts the program on a Bible of Verses, stores the memory verses (reference, category,
    ''' frequency, start) as MemoryForm's OK does, and runs act inside MemorizeForm opened from the menu.</summary>
    Private Shared Sub InMemorize(ByVal act As Action(Of MemorizeForm), ByVal ParamArray aMemory() As Object)
        ' Every call gets a new folder and program, so the memory verses given exist only for this
        ' run.
        Dim sFolder As String = NewFolder()
        MakeBible(sFolder, "KJV", True, True, Verses)
        Dim oMain As MainForm = Start(sFolder)
        ' aMemory is read four values at a time; e.g. "Joh 11:35", "(none)", 1, Today stores one
        ' verse.
        For n As Integer = 0 To aMemory.Length - 1 Step 4
            AddMemoryVerse(aMemory(n), "KJV", aMemory(n + 1), aMemory(n + 2), aMemory(n + 3))
        Next
        ' A failure inside act is caught so that the form is still closed with button 0 and the
        ' program stopped. It is then rethrown, wrapped, once the menu click and [Stop] have
        ' returned.
        Dim oError As Exception = Nothing
        WhenShown(Of MemorizeForm)(Sub(f)
                                       Try
                                           act(f)
                                       Catch ex As Exception
                                           oError = ex
                                       End Try
                                       Tap(PictureButtons(f)(0))
                                   End Sub)
        ' The handler above is in place before this click opens MemorizeForm.
        oMain.MenuItemScriptureMemory.PerformClick()
        [Stop]()
        If oError IsNot Nothing Then Throw New Exception("In MemorizeForm", oError)
    End Sub

    ''' <summary>The score messages shown.</summary>
    Private Shared s_asScore As New List(Of String)

    ''' <summary>Opens a test dialog with its button and runs act inside it, with every score message
    ''' answered into s_asScore; the dialog is then closed with its OK.</summary>
    Private Shared Function RunTest(Of T As Form)(ByVal oButton As Button, ByVal act As Func(Of T, String)) As String
        Dim sResult As String = Nothing
        WhenShown(Of T)(Sub(d)
                            ' s_asScore is shared by all tests and is emptied each time a dialog
                            ' opens, so it holds only the current dialog's scores. The callers'
                            ' loops read its Count to tell when a score has come.
                            s_asScore.Clear()
                            ' The returned Timer keeps answering message boxes while act runs. It
                            ' is disposed afterwards, so it does not answer boxes shown after the
                            ' dialog closes.
                            Dim oAnswer As Timer = AnswerMessageBox("OK", s_asScore, True)
                            Try
                                ' An exception from act becomes the result text. The dialog is
                                ' still closed, and the caller's comparison fails showing the
                                ' exception's details.
                                sResult = act(d)
                            Catch ex As Exception
                                sResult = ex.ToString()
                            End Try
                            oAnswer.Dispose()
                            Tap(PictureButtons(d)(0))
                        End Sub)
        ' The click opens the dialog and runs the handler, so sResult is set by the time the click
        ' returns.
        oButton.PerformClick()
        Return sResult
    End Function

    ''' <summary>The verses MemorizeForm lists: category, reference and Bible of each.</summary>
    Private Shared Function Listed(ByVal f As MemorizeForm) As String
        Dim sListed As String = ""
        For Each oItem As ListViewItem In f.ListViewMemorize.Items
            ' The columns are category, reference and Bible, and each item ends with ";", e.g.
            ' "Faith Joh 11:35 KJV;". An empty list gives "".
            sListed &= oItem.Text & " " & oItem.SubItems(1).Text & " " & oItem.SubItems(2).Text & ";"
        Next
        Return sListed
    End Function

    <Fact>
    Public Sub MemoryFormAddsEditsAndDeletesAVerse()
        Dim sPreview As String = "", sEditPreview As String = "", asAsk As New List(Of String), aLists As New List(Of String)
        InMemorize(Sub(f)
                       WhenShown(Of MemoryForm)(Sub(m)
                                                    ' Raising OnLostFocus makes the form read the typed
                                                    ' reference as leaving the box would. The list later
                                                    ' shows it in the short form "Joh 11:35".
                                                    m.TextBoxVerse.Text = "John 11:35"
                                                    Raise(m.TextBoxVerse, "OnLostFocus")
                                                    m.ComboBoxCategory.SelectedIndex = m.ComboBoxCategory.Items.IndexOf("Faith")
                                                    sPreview = Shown(m.HtmlViewerPreview)
                                                    Tap(PictureButtons(m)(1))
                                                End Sub)
                       f.ButtonAdd.PerformClick()
                       aLists.Add(Listed(f))
                       WhenShown(Of MemoryForm)(Sub(m)
                                                    sEditPreview = Shown(m.HtmlViewerPreview)
                                                    ' The edit dialog opens on the stored verse, whose
                                                    ' text the preview shows before any change. The tap
                                                    ' on the verse list comes before the new reference
                                                    ' and category are entered.
                                                    TapWhereShown(m.ComboBoxMemoryVerses)
                                                    m.TextBoxVerse.Text = "Ps 23:1"
                                                    Raise(m.TextBoxVerse, "OnLostFocus")
                                                    m.ComboBoxCategory.SelectedIndex = m.ComboBoxCategory.Items.IndexOf("Hope")
                                                    Tap(PictureButtons(m)(1))
                                                End Sub)
                       f.ButtonEdit.PerformClick()
                       aLists.Add(Listed(f))
                       WhenShown(Of MemoryForm)(Sub(m)
                                                    ' OK on an empty reference asks a question whose
                                                    ' text contains "delete". Answering Yes removes the
                                                    ' only verse, so the last listing is empty.
                                                    m.TextBoxVerse.Text = ""
                                                    AnswerMessageBox("Yes", asAsk)
                                                    Tap(PictureButtons(m)(1))
                                                End Sub)
                       f.ButtonEdit.PerformClick()
                       aLists.Add(Listed(f))
                   End Sub)
        Assert.Contains("Jesus wept.", sPreview)
        Assert.Contains("Faith", sPreview)
        Assert.Contains("Jesus wept.", sEditPreview)
        Assert.Contains("delete", asAsk(0))
        Assert.Equal({"Faith Joh 11:35 KJV;", "Hope Psa 23:1 KJV;", ""}, aLists.ToArray())
    End Sub

    <Fact>
    Public Sub MemorizeFormListsTheVersesDueOnThePickedDay()
        Dim aLists As New List(Of String), bEnabled As Boolean = True
        Dim dStart As New Date(2026, 3, 1)
        InMemorize(Sub(f)
                       ' All four verses start on 1 March. 28 February, before the start, lists
                       ' none. 1 March lists Daily, Weekly and Monthly, and 2 March only Daily. 8
                       ' March, a week on, lists Daily and Weekly, and 1 April, a month on, Daily
                       ' and Monthly. The frequency-5 verse is never listed.
                       For Each dDay As Date In {New Date(2026, 2, 28), New Date(2026, 3, 1), New Date(2026, 3, 2), New Date(2026, 3, 8), New Date(2026, 4, 1)}
                           f.DateTimePickerMemorize.Value = dDay
                           ' Setting Value in code is followed by OnCloseUp, so the form reacts as
                           ' it does to a date picked with the picker.
                           Raise(f.DateTimePickerMemorize, "OnCloseUp")
                           aLists.Add(Listed(f))
                           ' No verse is due before the start, so Review and Blanks must both be
                           ' disabled on that day.
                           If dDay < dStart Then bEnabled = f.ButtonReview.Enabled Or f.ButtonBlanks.Enabled
                       Next
                   End Sub, _
                   "Daily", "(none)", 1, dStart, "Weekly", "(none)", 2, dStart, "Monthly", "(none)", 3, dStart, "Memorized", "(none)", 5, dStart)
        Assert.Equal({"", _
                      "(none) Daily KJV;(none) Weekly KJV;(none) Monthly KJV;", _
                      "(none) Daily KJV;", _
                      "(none) Daily KJV;(none) Weekly KJV;", _
                      "(none) Daily KJV;(none) Monthly KJV;"}, aLists.ToArray())
        Assert.False(bEnabled)
    End Sub

    <Fact>
    Public Sub ReviewStepsThroughTheDueVerses()
        Dim aShown As New List(Of String)
        InMemorize(Sub(f)
                       ' Both verses are due today. Next moves to the second, Next again wraps
                       ' back to the first, and Previous returns to the second, which is the order
                       ' the four asserts expect.
                       WhenShown(Of ReviewForm)(Sub(r)
                                                    aShown.Add(Shown(r.HtmlViewerReview))
                                                    r.ButtonNext.PerformClick()
                                                    aShown.Add(Shown(r.HtmlViewerReview))
                                                    r.ButtonNext.PerformClick()
                                                    aShown.Add(Shown(r.HtmlViewerReview))
                                                    r.ButtonPrevious.PerformClick()
                                                    aShown.Add(Shown(r.HtmlViewerReview))
                                                    Tap(PictureButtons(r)(0))
                                                End Sub)
                       f.ButtonReview.PerformClick()
                   End Sub, "Joh 11:35", "(none)", 1, Today, "Psa 23:1", "Hope", 1, Today)
        Assert.Equal(4, aShown.Count)
        Assert.Contains("Joh 11:35 KJV", aShown(0))
        Assert.Contains("Jesus wept.", aShown(0))
        Assert.Contains("Hope", aShown(1))
        Assert.Contains("The LORD'S my shepherd", aShown(1))
        Assert.Contains("Jesus wept.", aShown(2))
        Assert.Contains("Psa 23:1 KJV", aShown(3))
    End Sub

    ''' <summary>The length of the first blank the viewer shows.</summary>
    Private Shared Function BlankLength(ByVal oViewer As HTMLViewer) As Integer
        ' The first run of underscores is taken as the first blank, e.g. "O __ all" gives 2. With
        ' no underscore the result is 0.
        Dim sShown As String = Shown(oViewer)
        Dim nStart As Integer = sShown.IndexOf("_"c)
        If nStart < 0 Then Return 0
        Dim nEnd As Integer = nStart + 1
        While nEnd < sShown.Length AndAlso sShown(nEnd) = "_"c
            nEnd += 1
        End While
        Return nEnd - nStart
    End Function

    ''' <summary>
    ''' Each row gives a verse and how many wrong picks to make before picking right. For example,
    ''' Psa 150:1 takes two wrong picks and is scored with 2 mistakes, while Psa 150:6 is answered
    ''' right at once.
    ''' </summary>
    <Theory>
    <InlineData("Joh 11:35", 1, "Correct, with 1 mistake(s).")>
    <InlineData("Psa 150:6", 0, "Correct, no mistakes!")>
    <InlineData("Psa 23:1", 1, "Correct, with 1 mistake(s).")>
    <InlineData("Psa 150:1", 2, "Correct, with 2 mistake(s).")>
    <InlineData("Psa 150:2", 1, "Correct, with 1 mistake(s).")>
    <InlineData("Psa 150:3", 1, "Correct, with 1 mistake(s).")>
    Public Sub FillInTheBlanksEndsEachVerseWithItsScore(ByVal sReference As String, ByVal nWrong As Integer, ByVal sScore As String)
        Dim sResult As String = Nothing
        InMemorize(Sub(f)
                       sResult = RunTest(Of BlanksForm)(f.ButtonBlanks, _
                           Function(b)
                               Dim aButtons() As RadioButton = {b.RadioButtonBlanks1, b.RadioButtonBlanks2, b.RadioButtonBlanks3, b.RadioButtonBlanks4, b.RadioButtonBlanks5, b.RadioButtonBlanks6}
                               Dim nSteps As Integer = 0
                               ' Steps repeat until a score message arrives, bounded at 12, so a
                               ' missing score ends the loop instead of hanging the test.
                               While s_asScore.Count = 0 AndAlso nSteps < 12
                                   Dim nLength As Integer = BlankLength(b.HtmlViewerBlanks)
                                   ' The first nWrong steps pick a wrong choice and the rest a
                                   ' right one. Because the verses' distinct words differ in
                                   ' length, a choice counts as right when its text is as long as
                                   ' the shown blank.
                                   Dim bRight As Boolean = nSteps >= nWrong
                                   For Each oButton As RadioButton In aButtons
                                       ' Only visible choices that are not already checked are
                                       ' tapped, so each step is a new pick. If no choice fits,
                                       ' the step passes without a tap.
                                       If oButton.Visible AndAlso Not oButton.Checked AndAlso (oButton.Text.Length = nLength) = bRight Then
                                           TapRadio(oButton)
                                           Exit For
                                       End If
                                   Next
                                   nSteps += 1
                               End While
                               ' The score texts come before "#" and the blank length after
                               ' scoring follows it, and the theory asserts that length is not 0.
                               Return String.Join("|", s_asScore) & "#" & BlankLength(b.HtmlViewerBlanks)
                           End Function)
                   End Sub, sReference, "(none)", 1, Today)
        Assert.Equal(sScore, sResult.Split("#"c)(0))
        Assert.NotEqual("0", sResult.Split("#"c)(1))
    End Sub

    <Fact>
    Public Sub FirstLetterBlanksEveryWordAndScoresTheTaps()
        Dim sFirst As String = Nothing, sResult As String = Nothing
        InMemorize(Sub(f)
                       sResult = RunTest(Of LetterForm)(f.ButtonLetter, _
                           Function(l)
                               sFirst = Shown(l.HtmlViewerLetter)
                               ' The verse splits into THE, LORD, S, MY and SHEPHERD. After the
                               ' wrong X, the letters T, L, S, M, S answer each word once, which
                               ' gives one mistake.
                               For Each sLetter As String In {"X", "T", "L", "S", "M", "S"}
                                   ClickLink(l.HtmlViewerLink, sLetter)
                               Next
                               Return String.Concat(s_asScore)
                           End Function)
                   End Sub, "Psa 23:1", "Hope", 1, Today)
        Assert.DoesNotContain("LORD", sFirst)
        ' LORD'S is blanked letter by letter with its apostrophe kept, so no word shows in full.
        Assert.Contains(" ____'_ ", sFirst)
        Assert.Contains("Correct, with 1 mistake(s).", sResult)
    End Sub

    <Fact>
    Public Sub WordPositionTakesTheWordsInTheirOrderEachWhereItShows()
        Dim sShown As String = Nothing, sResult As String = Nothing
        InMemorize(Sub(f)
                       sResult = RunTest(Of PositionForm)(f.ButtonPosition, _
                           Function(p)
                               Dim oList As ListBox = p.ListBoxPosition
                               sShown = Shown(p.HtmlViewerPosition)
                               ' The first GOD is out of order and counts as the one mistake. The
                               ' rest follow the verse, with GOD picked again in its place.
                               For Each sWord As String In "GOD FOR GOD SO LOVED THE WORLD THAT HE GAVE HIS ONE AND ONLY SON".Split(" "c)
                                   ' Items are matched by their upper-case Description, so
                                   ' FindIndex gives the item to select for each word.
                                   Dim n As Integer = oList.Items.Cast(Of WordClass).ToList().FindIndex(Function(o) o.Description = sWord)
                                   ' The user scrolls only where the list has more words than it shows.
                                   If oList.Items.Count * oList.ItemHeight > oList.ClientSize.Height AndAlso Not oList.ClientRectangle.Contains(oList.GetItemRectangle(n).Location) Then oList.TopIndex = n
                                   ' The test fails if a word would have to be selected while out
                                   ' of the list's view, even after scrolling.
                                   Assert.True(oList.ClientRectangle.Contains(oList.GetItemRectangle(n).Location), sWord & " is out of sight")
                                   oList.SelectedIndex = n
                               Next
                               Return String.Concat(s_asScore)
                           End Function)
                   End Sub, "Joh 3:16", "(none)", 1, Today)
        ' Each word of Joh 3:16 becomes as many underscores as it has letters, with the spaces,
        ' the comma and the full stop kept.
        Assert.Contains(" ___ __ _____ ___ _____, ____ __ ____ ___ ___ ___ ____ ___.", sShown)
        Assert.Contains("Correct, with 1 mistake(s).", sResult)
    End Sub

    <Fact>
    Public Sub MatchTheReferenceOffersTheDueVersesAndScoresThePick()
        Dim sResult As String = Nothing
        InMemorize(Sub(f)
                       sResult = RunTest(Of ReferenceForm)(f.ButtonReference, _
                           Function(r)
                               Dim aButtons() As RadioButton = {r.RadioButtonReference1, r.RadioButtonReference2, r.RadioButtonReference3, r.RadioButtonReference4, r.RadioButtonReference5, r.RadioButtonReference6}
                               Dim sOffered As String = ""
                               ' Only visible choices are collected, so sOffered lists the offered
                               ' references, each ended by ";".
                               For Each oButton As RadioButton In aButtons
                                   If oButton.Visible Then sOffered &= oButton.Text & ";"
                               Next
                               ' The right reference first, then a wrong one and the right one.
                               For Each bWrong As Boolean In {False, True}
                                   Dim sShown As String = Shown(r.HtmlViewerReference)
                                   ' The right reference is told from the verse shown: "wept"
                                   ' means Joh 11:35, "LORD" means Psa 23:1, and anything else
                                   ' means Joh 3:16.
                                   Dim sRight As String = If(sShown.Contains("wept"), "Joh 11:35", If(sShown.Contains("LORD"), "Psa 23:1", "Joh 3:16"))
                                   ' First takes the first visible choice other than the right one
                                   ' as the wrong pick.
                                   If bWrong Then TapRadio(aButtons.First(Function(b) b.Visible AndAlso b.Text <> sRight))
                                   TapRadio(aButtons.First(Function(b) b.Text = sRight))
                               Next
                               ' Splitting sOffered on ";" leaves a trailing empty entry that
                               ' sorts first, which is why the expected text has " ;" before Joh
                               ' 11:35.
                               Return String.Join("|", s_asScore) & " " & String.Join(";", sOffered.Split(";"c).OrderBy(Function(x) x))
                           End Function)
                   End Sub, "Joh 11:35", "(none)", 1, Today, "Psa 23:1", "(none)", 1, Today, "Joh 3:16", "(none)", 1, Today)
        ' Only two verses are answered, so two scores are expected: the first right at once, the
        ' second after one wrong pick.
        Assert.Equal("Correct, no mistakes!|Correct, with 1 mistake(s). ;Joh 11:35;Joh 3:16;Psa 23:1", sResult)
    End Sub

    <Theory>
    <InlineData("The LORD'S my shepherd", "THE LORD S MY SHEPHERD")>
    <InlineData("the man; the man's well--said word", "THE MAN MAN'S WELL SAID WORD")>
    <InlineData("'Well-said,' he said", "WELL-SAID HE SAID")>
    Public Sub WordsSplitAtSeparatorsAndEachBlanksWhole(ByVal sText As String, ByVal sWords As String)
        ' GetWordOccurrences fills the shared WordOccurrences, so it must run before the loop
        ' reads it.
        GetWordOccurrences(sText)
        Dim asWords As New List(Of String)
        Dim sBlanked As String = sText
        For n As Integer = 0 To WordOccurrences.Count - 1
            ' Per the rows, a repeated word is listed once, and "LORD'S" splits into LORD and S
            ' while "man's" stays MAN'S. A double hyphen splits words while a single one keeps
            ' WELL-SAID, and the quotes around it are dropped.
            asWords.Add(WordOccurrences(n).Description)
            ' Each word is blanked in the running text, so every earlier replacement is kept.
            sBlanked = ConvertText(sBlanked, WordOccurrences(n).Description)
        Next
        Assert.Equal(sWords, String.Join(" ", asWords))
        ' With no letter left after all the replacements, every occurrence of each word, repeats
        ' included, has been blanked whole.
        Assert.Matches("^[^A-Za-z]*$", sBlanked)
    End Sub

End Class
