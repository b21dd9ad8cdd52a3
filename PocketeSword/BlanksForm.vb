Imports System.Reflection

''' <summary>
''' Runs a fill-in-the-blanks quiz on one randomly chosen saved verse. Up to six words of the verse
''' are blanked, and the user answers them in reading order by tapping one of six option buttons,
''' each showing a word from the same verse. BuildBlanksTest sets up each verse and fills the shared
''' state that the six click handlers read and advance: the blank positions, the position being
''' asked, the unblanked markup and the miss count. A tap is first recorded by the CheckedChanged
''' handler and only then judged by that button's Click handler. After a correct answer the Click
''' handler redraws the page and calls RandomChoices for the next blank, and the final correct
''' answer shows a score and calls BuildBlanksTest again.
''' </summary>
Public Class BlanksForm

    ''' <summary>
    ''' Builds the designer controls, then adds the OK picture button in code.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The OK button is created here rather than in InitializeComponent and is reached only
        ' through the handler attached below.
        With New PictureButton()
            ' Parent is assigned before BackColor is copied, because the copy is read through
            ' .Parent. Assigning Parent also adds the button to the form's Controls collection, so
            ' no separate Controls.Add call is needed.
            .Parent = Me
            ' Takes the form's background colour so the area around the icon matches the form.
            .BackColor = .Parent.BackColor
            ' Placed top right: 218 + 20 = 238 of the 240-wide client area, scaled by g_nResScaler
            ' like the designer layout.
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' At scaler 1 the small icon is used. Any other scaler loads the ok32 resource.
            If g_nResScaler = 1 Then
                ' The icon is read from a manifest resource stream embedded in this assembly.
                ' Manifest resource names carry the root namespace as a prefix, so renaming either
                ' the namespace or the icon file changes the name that has to be given here.
                .BackgroundImage = New Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                ' Example: at scaler 2 the bounds above come to x 436, y 4, 40 wide and 40 high,
                ' and this larger icon fills that area.
                .BackgroundImage = New Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            ' Wired with AddHandler because the button has no WithEvents field. The handler lives
            ' as long as the form.
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Wrong picks for the current verse. It is reported when the last stored blank is answered and
    ''' reset in BuildBlanksTest.
    ''' </summary>
    Private m_nMissed As Integer

    ''' <summary>
    ''' The option button that the tap under way has checked. Mono checks a button as a tap gives
    ''' it the focus, before the tap's click, so a pick is judged at the click, once, and only when
    ''' the tap checked its button.
    ''' </summary>
    Private m_oPicked As RadioButton

    ''' <summary>
    ''' Records the button that has just become checked. Unchecking also raises this event, for
    ''' example when RandomChoices clears every button, but then Checked is False and m_oPicked
    ''' keeps its value. The sender is used late-bound, both to read Checked and to store it as a
    ''' RadioButton.
    ''' </summary>
    Private Sub RadioButtonBlanks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks1.CheckedChanged, RadioButtonBlanks2.CheckedChanged, RadioButtonBlanks3.CheckedChanged, RadioButtonBlanks4.CheckedChanged, RadioButtonBlanks5.CheckedChanged, RadioButtonBlanks6.CheckedChanged
        ' Only one reference is kept. If a second button becomes checked before the first tap's
        ' Click arrives, that first Click finds m_oPicked pointing at the other button and is not
        ' judged.
        If sender.Checked Then m_oPicked = sender
    End Sub

    ''' <summary>
    ''' m_nRandom1 to m_nRandom6 hold the 1-based word positions of the blanks in ascending order. A
    ''' value of 0 marks an unused slot; a verse with fewer words has fewer blanks, and the unused
    ''' slots come first, so the last blank is always m_nRandom6. They are set only in
    ''' BuildBlanksTest.
    ''' </summary>
    Private m_nRandom1 As Integer
    ''' <summary>
    ''' Example for a five-word verse with blanks at words 1, 2, 4 and 5: m_nRandom1 and m_nRandom2
    ''' stay 0, and m_nRandom3 to m_nRandom6 hold 1, 2, 4 and 5.
    ''' </summary>
    Private m_nRandom2 As Integer
    ''' <summary>
    ''' For a six-word verse this is the first slot in use, and it holds the lowest of that verse's
    ''' five blank positions.
    ''' </summary>
    Private m_nRandom3 As Integer
    ''' <summary>
    ''' This is the first slot in use for a five-word verse, whose four blanks fill m_nRandom3 to
    ''' m_nRandom6.
    ''' </summary>
    Private m_nRandom4 As Integer
    ''' <summary>
    ''' This is the first slot in use for a four-word verse, whose three blanks fill m_nRandom4 to
    ''' m_nRandom6.
    ''' </summary>
    Private m_nRandom5 As Integer
    ''' <summary>
    ''' Filled for every verse that has at least one word. The handlers treat a correct answer at
    ''' this position as the end of the verse.
    ''' </summary>
    Private m_nRandom6 As Integer
    ''' <summary>
    ''' The blank currently being asked for. It is set to the first slot in use at the start and
    ''' advanced to the next stored position on each correct pick.
    ''' </summary>
    Private m_nWordPosition As Integer

    ''' <summary>
    ''' The verse markup before any blanking. Every redraw works on a copy of it.
    ''' </summary>
    Private m_sMemoryText As String

    ''' <summary>
    ''' Draws the separator between the title label (y 4 to 24) and the viewer (from y 28).
    ''' </summary>
    Private Sub BlanksForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Any failure while drawing is passed over, so a paint never raises. If a drawing call
        ' fails, the separator is simply missing from that paint.
        On Error Resume Next
        ' At scaler 1 a 1-pixel line at y 24 is enough. Otherwise a filled rectangle g_nResScaler
        ' high is drawn at 24 * g_nResScaler so the line thickness scales too. Example: scaler 2
        ' gives 2 pixels at y 48.
        If g_nResScaler = 1 Then
            ' A pen is created and disposed on every paint rather than kept in a field. The
            ' Pen(Color) constructor gives width 1, which makes the one-pixel line.
            Dim penLine As New Pen(Color.Black)
            ' The line runs across Me.Width, the outer width of the form, not ClientSize.Width.
            ' Anything drawn past the client edge is clipped.
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            ' Because of On Error Resume Next, this Dispose still runs when DrawLine fails, so the
            ' pen is released either way.
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.Black)
            ' The band starts at row 24 * g_nResScaler and is g_nResScaler rows high. Example: at
            ' scaler 3 it covers rows 72, 73 and 74, the same share of the scaled layout as the
            ' single row at scaler 1.
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the 4-unit margins and the 60-unit option panel pinned to the bottom. 96 = 28 top + 4
    ''' gap + 60 panel + 4 bottom.
    ''' </summary>
    Private Sub BlanksForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Any error while resizing is passed over, and the statement after it still runs, so a
        ' failure on the viewer does not stop the panel from being moved.
        On Error Resume Next
        ' Example at scaler 1 with a 240 x 293 client area: the viewer becomes 232 x 197, ending
        ' at y 225.
        HtmlViewerBlanks.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (96 * g_nResScaler))
        ' With the same numbers the panel sits at y 229, 4 below the viewer and 4 above the bottom
        ' edge. Only its position changes; its width stays 232.
        PanelBlanks.Location = New System.Drawing.Point(4 * g_nResScaler, Me.ClientSize.Height - (64 * g_nResScaler))
    End Sub

    ''' <summary>
    ''' Closes the quiz. ControlBox is off, so in this class the OK picture button is the only way
    ''' to close it.
    ''' </summary>
    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' FormBlanks and FormMemorize are reached by name, not through Me, so these two titles are
        ' set on whatever instances those names refer to.
        FormBlanks.Text = ""
        ' Sets the other form's title back to the same text that the score messages use as their
        ' caption.
        FormMemorize.Text = "Pocket e-Sword"
        ' DialogResult OK is what a ShowDialog caller sees.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Close also covers the form being shown without ShowDialog, where setting DialogResult
        ' alone does not close it.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles a pick on the first option button. The round is a small state machine.
    ''' m_nWordPosition is the blank being asked for. A correct pick reveals that word and moves on
    ''' to the next blank in reading order. A wrong pick only adds to m_nMissed. The same logic is
    ''' repeated in the five handlers below; only the button they read differs, so any change has to
    ''' be made in all six.
    ''' </summary>
    Private Sub RadioButtonBlanks1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks1.Click
        ' nLoop walks 1-based word positions, the same numbering stored in m_nRandom1 to
        ' m_nRandom6.
        Dim nLoop As Integer
        ' A local Boolean starts False on every call, so a mistake from an earlier tap never
        ' carries over. Only the Else branches set it.
        Dim bMistake As Boolean
        ' The handler never assigns m_sMemoryText itself. Only the BuildBlanksTest call at the end
        ' of a verse replaces it.
        Dim sTextTemp As String
        ' Errors do not leave the handler here. A failing statement is skipped and the next one
        ' runs, so a bad index or an unreachable viewer does not stop the rest of the method.
        On Error Resume Next
        ' Only a tap that checked its button is judged, once. Tapping the button already checked
        ' checks nothing and is not judged.
        If sender IsNot m_oPicked Then Exit Sub Else m_oPicked = Nothing
        ' Every redraw starts again from the unblanked verse markup. The blanks still open are
        ' re-applied below, so words already answered show again without tracking what was
        ' revealed.
        sTextTemp = m_sMemoryText
        ' The Case values are variables, so VB compares them in order and takes the first equal
        ' one. The blank positions in use are distinct and non-zero, so at most one of them
        ' matches a non-zero m_nWordPosition. Unused slots hold 0.
        Select Case m_nWordPosition
            ' Reached only for verses of seven or more words. Shorter verses leave m_nRandom1 at
            ' 0, and m_nWordPosition is never 0 while the verse has words.
            Case m_nRandom1
                ' Words are compared by text, not by position. If the verse holds the same word
                ' twice, picking an option built from either position counts as correct.
                If WordOccurrences(m_nRandom1 - 1).Description = RadioButtonBlanks1.Text Then
                    ' Only blanks after the one just answered are put back. Example: with blanks
                    ' at 3, 7 and 12, answering 3 re-blanks 7 and 12, so word 3 becomes visible.
                    ' An unused slot holds 0 and nLoop starts at 1, so it never matches.
                    For nLoop = 1 To WordOccurrences.Count
                        ' Example: seven words with blanks at 1, 3, 4, 5, 6 and 7, so word 2 is
                        ' never blanked. After word 1 is answered, positions 3 to 7 are blanked
                        ' again and words 1 and 2 show.
                        If nLoop = m_nRandom2 Or nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or _
                            nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then _
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' The next blank is the next higher position, because BuildBlanksTest stores
                    ' the positions in ascending order.
                    m_nWordPosition = m_nRandom2
                Else
                    ' Nothing is redrawn and the options are left as they are. The wrong button
                    ' stays checked, so clicking it again checks nothing and is not counted a
                    ' second time.
                    bMistake = True
                End If
            ' This is the first case reached for a six-word verse, whose five blanks sit in
            ' m_nRandom2 to m_nRandom6. For longer verses it is reached after the first blank has
            ' been answered.
            Case m_nRandom2
                ' WordOccurrences is read zero-based, so position m_nRandom2 is read at m_nRandom2
                ' - 1. Example: position 4 reads item 3.
                If WordOccurrences(m_nRandom2 - 1).Description = RadioButtonBlanks1.Text Then
                    ' The loop scans every position even though at most four can match here.
                    ' ConvertText is therefore applied to the remaining blanks in ascending
                    ' position order.
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or _
                            nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Example for a six-word verse with blanks at 1, 2, 3, 5 and 6, stored in
                    ' m_nRandom2 to m_nRandom6: after word 1 is answered, the next blank asked is
                    ' word 2, from m_nRandom3.
                    m_nWordPosition = m_nRandom3
                Else
                    ' A wrong pick here leaves m_nWordPosition on m_nRandom2, so the same blank is
                    ' asked until it is answered.
                    bMistake = True
                End If
            ' This is the starting case for a five-word verse, because its first blank is stored
            ' in m_nRandom3.
            Case m_nRandom3
                ' The expected word is looked up again on every pick. Nothing about the right
                ' answer is kept on the buttons except their text.
                If WordOccurrences(m_nRandom3 - 1).Description = RadioButtonBlanks1.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Only the three later slots are tested, so the words at m_nRandom1 to
                        ' m_nRandom3 stay revealed on this redraw.
                        If nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                        End If
                    Next
                    ' Five-word example with blanks at 1, 2, 4 and 5 in m_nRandom3 to m_nRandom6:
                    ' after word 1 is answered, word 2 is asked next.
                    m_nWordPosition = m_nRandom4
                Else
                    bMistake = True
                End If
            ' This is the starting case for a four-word verse, whose three blanks are m_nRandom4,
            ' m_nRandom5 and m_nRandom6.
            Case m_nRandom4
                If WordOccurrences(m_nRandom4 - 1).Description = RadioButtonBlanks1.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Example: four words with blanks at 2, 3 and 4 in slots 4 to 6. Answering
                        ' word 2 blanks 3 and 4 again and shows words 1 and 2.
                        If nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' For a four-word verse, two picks remain after this before the verse ends.
                    m_nWordPosition = m_nRandom5
                Else
                    bMistake = True
                End If
            ' This is the starting case for a three-word verse, which has two blanks, in
            ' m_nRandom5 and m_nRandom6.
            Case m_nRandom5
                If WordOccurrences(m_nRandom5 - 1).Description = RadioButtonBlanks1.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Only m_nRandom6 can still be blank after this answer, so the loop blanks
                        ' at most one word again.
                        If nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' From here the next correct pick takes the Case m_nRandom6 branch and
                    ' finishes the verse.
                    m_nWordPosition = m_nRandom6
                Else
                    bMistake = True
                End If
            ' A correct pick here ends the verse. The full text is drawn with no blanks, the score
            ' is shown, and a new verse is started.
            Case m_nRandom6
                ' For one- and two-word verses this is the only blank, so the first correct pick
                ' ends the verse. Example: two words with the blank at word 2 finish after a
                ' single right answer.
                If WordOccurrences(m_nRandom6 - 1).Description = RadioButtonBlanks1.Text Then
                    ' The stored text carries <red> and <blue> pseudo-tags. They are turned into
                    ' font tags only on this working copy, so m_sMemoryText keeps the original
                    ' form for the next redraw.
                    sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
                    ' No blanks are applied again in this branch, so sTextTemp is still the
                    ' unblanked markup and the whole verse is shown.
                    sTextTemp = sTextTemp.Replace("</red>", "</font>")
                    ' String.Replace with two strings is an ordinal, case-sensitive match, so only
                    ' these exact lower-case pseudo-tags are converted. A tag written as <Red>
                    ' would pass through unchanged.
                    sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
                    ' Each closing pseudo-tag becomes </font>, so the red and blue spans nest the
                    ' way ordinary font tags do.
                    sTextTemp = sTextTemp.Replace("</blue>", "</font>")
                    ' Every redraw in this class calls Clear immediately before SetText. Keep the
                    ' two calls together when changing a redraw.
                    HtmlViewerBlanks.Clear()
                    ' A Category of "(none)" means no category line. The only difference between
                    ' the two page templates is the bold category line before the reference.
                    If MemoryTestVerse.Category = "(none)" Then
                        ' This page template is also used by BuildBlanksTest and every other
                        ' redraw in the answer handlers. A change to the styles or the header has
                        ' to go into each copy or the pages will differ between steps.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                                 sTextTemp & "</body></html>")
                    Else
                        ' This template differs from the one above only in the bold category line
                        ' and its <br> before the reference line. The category text is placed into
                        ' the page as it is stored.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                                 MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
                    End If
                    ' The completed verse is already in the viewer when the modal message appears,
                    ' so the user sees the whole text behind it. m_nMissed still holds this
                    ' verse's count, because BuildBlanksTest clears it only afterwards.
                    If m_nMissed = 0 Then
                        ' Both score messages offer only OK. MessageBox.Show is modal, so
                        ' BuildBlanksTest runs only after the user dismisses the message.
                        MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        ' CStr writes the count as digits. Example: two wrong picks on this verse
                        ' give "Correct, with 2 mistake(s)."
                        MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    ' This picks a new verse, redraws the viewer, sets new options and resets
                    ' m_nMissed.
                    BuildBlanksTest()
                    ' Leaving here is required. Falling through would reach the redraw below with
                    ' the old sTextTemp and no mistake, overwriting the new verse just shown.
                    Exit Sub
                Else
                    ' A wrong pick on the last blank keeps the verse open, and m_nWordPosition
                    ' stays at m_nRandom6.
                    bMistake = True
                End If
        End Select
        ' The redraw happens only after a correct pick. A mistake leaves the page and the options
        ' unchanged.
        If Not bMistake Then
            ' This is the same pseudo-tag conversion as at the end of a verse, now applied to the
            ' partly blanked copy.
            sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
            sTextTemp = sTextTemp.Replace("</red>", "</font>")
            sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
            sTextTemp = sTextTemp.Replace("</blue>", "</font>")
            ' The viewer is emptied here only after the working copy is complete, so the old page
            ' stays until the new one is ready to be set.
            HtmlViewerBlanks.Clear()
            ' Category is compared with "(none)" exactly, so any other spelling or case, including
            ' an empty string, produces the bold category line.
            If MemoryTestVerse.Category = "(none)" Then
                ' The header line is the reference, one space and the translation, in #009999,
                ' followed by <br> and the verse body. g_sBaseFont is placed directly after the
                ' body tag, before that header.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                         sTextTemp & "</body></html>")
            Else
                ' The category version of the redraw after a correct pick. The category, the
                ' reference line and the body each come from MemoryTestVerse or sTextTemp at the
                ' moment of the call.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                         MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
            End If
            ' New options are drawn for the blank now being asked. RandomChoices also unchecks
            ' every button, so the one just clicked can be chosen again for the next blank.
            RandomChoices(m_nWordPosition)
        Else
            ' Counts wrong picks for the current verse only. It is reported when m_nRandom6 is
            ' answered and cleared by BuildBlanksTest.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButtonBlanks1_Click, but judges the text of the second option button.
    ''' </summary>
    Private Sub RadioButtonBlanks2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks2.Click
        ' Runs only when the verse has two or more words, because BuildBlanksTest hides
        ' RadioButtonBlanks2 for a one-word verse.
        Dim nLoop As Integer
        Dim bMistake As Boolean
        Dim sTextTemp As String
        On Error Resume Next
        ' Only a tap that checked its button is judged.
        If sender IsNot m_oPicked Then Exit Sub Else m_oPicked = Nothing
        ' Every redraw re-blanks from the unblanked markup, so answered words reappear.
        sTextTemp = m_sMemoryText
        ' The first non-zero blank position equal to m_nWordPosition selects the branch. Unused
        ' slots hold 0.
        Select Case m_nWordPosition
            ' Example used in this handler: eight words with blanks at 2, 3, 5, 6, 7 and 8 in
            ' slots 1 to 6. m_nWordPosition starts at 2, and this branch judges it.
            Case m_nRandom1
                ' The button's Text is whatever RandomChoices last wrote there, so the comparison
                ' is always against a word taken from this verse's WordOccurrences.
                If WordOccurrences(m_nRandom1 - 1).Description = RadioButtonBlanks2.Text Then
                    ' Only the blanks after the one answered are put back into the text.
                    For nLoop = 1 To WordOccurrences.Count
                        ' Eight-word example: a correct answer at word 2 blanks 3, 5, 6, 7 and 8
                        ' again, so words 1, 2 and 4 show.
                        If nLoop = m_nRandom2 Or nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or _
                            nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then _
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Positions are stored in ascending order, so this moves to the next blank in
                    ' reading order.
                    m_nWordPosition = m_nRandom2
                Else
                    ' A wrong pick leaves the display and options untouched. The button stays
                    ' checked, so a repeat click on it is not counted again.
                    bMistake = True
                End If
            ' This is the second blank for verses of seven or more words and the first blank for
            ' six-word verses.
            Case m_nRandom2
                If WordOccurrences(m_nRandom2 - 1).Description = RadioButtonBlanks2.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Four slots can still be open here, m_nRandom3 to m_nRandom6, and each of
                        ' them is blanked again.
                        If nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or _
                            nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Eight-word example: after word 3 is answered, word 5 is asked next. Word 4
                    ' was never blanked, so it is skipped.
                    m_nWordPosition = m_nRandom3
                Else
                    bMistake = True
                End If
            ' Eight-word example: this branch asks for word 5, the third stored blank.
            Case m_nRandom3
                If WordOccurrences(m_nRandom3 - 1).Description = RadioButtonBlanks2.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then
                            ' ConvertText receives the word's text, not its position. It is called
                            ' once for each remaining blank in this loop.
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                        End If
                    Next
                    ' Eight-word example: after word 5, the next blank asked is word 6.
                    m_nWordPosition = m_nRandom4
                Else
                    bMistake = True
                End If
            Case m_nRandom4
                If WordOccurrences(m_nRandom4 - 1).Description = RadioButtonBlanks2.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' After m_nRandom4 is answered, two blanks remain, m_nRandom5 and
                        ' m_nRandom6, and only those are put back.
                        If nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    m_nWordPosition = m_nRandom5
                Else
                    bMistake = True
                End If
            Case m_nRandom5
                If WordOccurrences(m_nRandom5 - 1).Description = RadioButtonBlanks2.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Eight-word example: answering word 7 blanks only word 8 again.
                        If nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' This points m_nWordPosition at the final blank, so the next correct pick
                    ' goes through the completion branch below.
                    m_nWordPosition = m_nRandom6
                Else
                    bMistake = True
                End If
            ' Answering this slot completes the verse: full text, score message, then a new verse.
            Case m_nRandom6
                ' For a two-word verse, buttons 1 and 2 are the only ones shown, and RandomChoices
                ' puts the right word on either of them with chance one half.
                If WordOccurrences(m_nRandom6 - 1).Description = RadioButtonBlanks2.Text Then
                    ' Pseudo-tags are converted on the copy only; m_sMemoryText keeps them.
                    sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
                    sTextTemp = sTextTemp.Replace("</red>", "</font>")
                    sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
                    sTextTemp = sTextTemp.Replace("</blue>", "</font>")
                    HtmlViewerBlanks.Clear()
                    ' The same category test as in every other redraw, made again because
                    ' MemoryTestVerse is read fresh on each call.
                    If MemoryTestVerse.Category = "(none)" Then
                        ' Both link and vlink are #009900, so visited and unvisited links look the
                        ' same. The .title and .verse classes reuse #009999, the colour of the
                        ' reference line.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                                 sTextTemp & "</body></html>")
                    Else
                        ' Apart from the category line, this completion page matches the page
                        ' drawn after each correct pick, so the reveal does not change the layout.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                                 MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
                    End If
                    ' The score is read before BuildBlanksTest resets m_nMissed.
                    If m_nMissed = 0 Then
                        ' The messages use the same caption that PictureButtonOk_Click writes into
                        ' the main form's title.
                        MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        ' Example: three wrong picks spread over the blanks of this verse give
                        ' "Correct, with 3 mistake(s)." The count covers the whole verse, not only
                        ' the last blank.
                        MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    ' Each call draws the saved verse independently, so the verse just finished
                    ' can be picked again.
                    BuildBlanksTest()
                    ' Required, so the redraw below does not replace the new verse with the
                    ' finished old one.
                    Exit Sub
                Else
                    ' A wrong final pick leaves the page showing every blank except the last.
                    bMistake = True
                End If
        End Select
        ' This block runs only after a correct pick on a blank before m_nRandom6; the completion
        ' branch has already left the method.
        If Not bMistake Then
            sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
            sTextTemp = sTextTemp.Replace("</red>", "</font>")
            sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
            sTextTemp = sTextTemp.Replace("</blue>", "</font>")
            ' As in the other redraws, Clear comes right before SetText.
            HtmlViewerBlanks.Clear()
            If MemoryTestVerse.Category = "(none)" Then
                ' In this style block, body and p are fixed at 8pt, and sup and .verse use 75% of
                ' that, which is 6pt.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                         sTextTemp & "</body></html>")
            Else
                ' The category page is used whenever Category is anything other than "(none)".
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                         MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
            End If
            ' Fresh options for the next blank; this also unchecks the clicked button.
            RandomChoices(m_nWordPosition)
        Else
            ' Wrong picks for this verse; reset only by BuildBlanksTest.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButtonBlanks1_Click, but judges the text of the third option button.
    ''' </summary>
    Private Sub RadioButtonBlanks3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks3.Click
        ' Runs only for verses of three or more words; below that, RadioButtonBlanks3 is hidden.
        Dim nLoop As Integer
        Dim bMistake As Boolean
        Dim sTextTemp As String
        On Error Resume Next
        ' Skips a tap that checked nothing.
        If sender IsNot m_oPicked Then Exit Sub Else m_oPicked = Nothing
        ' Working copy of the unblanked markup. The blanks still open are re-applied below.
        sTextTemp = m_sMemoryText
        ' Example used in this handler: ten words with blanks at 1, 4, 6, 7, 9 and 10, filling
        ' m_nRandom1 to m_nRandom6 in that order.
        Select Case m_nWordPosition
            Case m_nRandom1
                ' Compared by word text, so an identical word from another position is accepted
                ' too.
                If WordOccurrences(m_nRandom1 - 1).Description = RadioButtonBlanks3.Text Then
                    ' Re-blanks only the positions after the one just answered.
                    For nLoop = 1 To WordOccurrences.Count
                        ' Ten-word example: answering word 1 blanks 4, 6, 7, 9 and 10 again, so
                        ' words 1, 2, 3, 5 and 8 show.
                        If nLoop = m_nRandom2 Or nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or _
                            nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then _
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Ten-word example: word 4 is asked next.
                    m_nWordPosition = m_nRandom2
                Else
                    bMistake = True
                End If
            ' For a six-word verse this is where the round starts, with five blanks still open.
            Case m_nRandom2
                If WordOccurrences(m_nRandom2 - 1).Description = RadioButtonBlanks3.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Ten-word example: answering word 4 blanks 6, 7, 9 and 10 again.
                        If nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or _
                            nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Ten-word example: the third blank, word 6, becomes the one asked.
                    m_nWordPosition = m_nRandom3
                Else
                    bMistake = True
                End If
            Case m_nRandom3
                ' Ten-word example: word 6 is judged here against the third button's text.
                If WordOccurrences(m_nRandom3 - 1).Description = RadioButtonBlanks3.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then
                            ' Ten-word example: answering word 6 blanks 7, 9 and 10 again.
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                        End If
                    Next
                    ' Ascending storage makes this the next blank in reading order.
                    m_nWordPosition = m_nRandom4
                Else
                    ' The count rises once per judged tap. A second tap on this same wrong button
                    ' checks nothing, so it is not judged.
                    bMistake = True
                End If
            Case m_nRandom4
                If WordOccurrences(m_nRandom4 - 1).Description = RadioButtonBlanks3.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Ten-word example: after word 7, only 9 and 10 go back in.
                        If nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Ten-word example: word 9 is asked next.
                    m_nWordPosition = m_nRandom5
                Else
                    bMistake = True
                End If
            ' For a three-word verse, whose first blank is stored in m_nRandom5, the round can
            ' start with this button's first judged pick.
            Case m_nRandom5
                If WordOccurrences(m_nRandom5 - 1).Description = RadioButtonBlanks3.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Ten-word example: answering word 9 leaves only word 10 blank.
                        If nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    m_nWordPosition = m_nRandom6
                Else
                    bMistake = True
                End If
            ' The last stored slot finishes the verse.
            Case m_nRandom6
                ' For a three-word verse both blanks are judged with three visible options: the
                ' right word plus two other words of the verse.
                If WordOccurrences(m_nRandom6 - 1).Description = RadioButtonBlanks3.Text Then
                    sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
                    sTextTemp = sTextTemp.Replace("</red>", "</font>")
                    sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
                    sTextTemp = sTextTemp.Replace("</blue>", "</font>")
                    HtmlViewerBlanks.Clear()
                    If MemoryTestVerse.Category = "(none)" Then
                        ' Each style rule sits in its own comment pair inside a single style
                        ' element. A new rule added in this chain has to keep the same "--><!--"
                        ' joins.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                                 sTextTemp & "</body></html>")
                    Else
                        ' The category version of the completion page. Only the header differs
                        ' from the page above.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                                 MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
                    End If
                    ' m_nMissed is still this verse's count here.
                    If m_nMissed = 0 Then
                        ' A verse answered without a single wrong pick gets this message with the
                        ' information icon.
                        MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    ' The next verse's options are set inside this call, so the buttons change
                    ' only after the message is closed.
                    BuildBlanksTest()
                    ' Needed; otherwise the old, completed text would be drawn over the new verse
                    ' below.
                    Exit Sub
                Else
                    bMistake = True
                End If
        End Select
        ' Skipped after a mistake, so the viewer keeps the page from the last correct pick.
        If Not bMistake Then
            sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
            sTextTemp = sTextTemp.Replace("</red>", "</font>")
            sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
            sTextTemp = sTextTemp.Replace("</blue>", "</font>")
            HtmlViewerBlanks.Clear()
            If MemoryTestVerse.Category = "(none)" Then
                ' The indent classes step by an eighth of an inch: indent1 is .125in and indent5
                ' is .625in.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                         sTextTemp & "</body></html>")
            Else
                ' The table, th and td rules all draw thin solid #999999 borders, and th adds a
                ' #cccccc background with .05in padding.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                         MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
            End If
            ' Draws options for the new m_nWordPosition and clears every check.
            RandomChoices(m_nWordPosition)
        Else
            ' Counted once per change of check state, not per click.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButtonBlanks1_Click, but judges the text of the fourth option button.
    ''' </summary>
    Private Sub RadioButtonBlanks4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks4.Click
        ' Runs only for verses of four or more words, because RadioButtonBlanks4 is hidden for
        ' shorter ones.
        Dim nLoop As Integer
        Dim bMistake As Boolean
        Dim sTextTemp As String
        On Error Resume Next
        ' Only a newly checked button is judged.
        If sender IsNot m_oPicked Then Exit Sub Else m_oPicked = Nothing
        ' Each redraw starts from the unblanked verse.
        sTextTemp = m_sMemoryText
        ' Example used in this handler: four words with blanks at 1, 3 and 4 stored in m_nRandom4
        ' to m_nRandom6, leaving word 2 visible.
        Select Case m_nWordPosition
            ' Only verses of seven or more words get here; the four-word example never does.
            Case m_nRandom1
                ' The check is by text, not position.
                If WordOccurrences(m_nRandom1 - 1).Description = RadioButtonBlanks4.Text Then
                    ' Blanks after the answered one stay blank; earlier ones are shown.
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom2 Or nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or _
                            nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then _
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' For long verses the second stored position follows; m_nRandom2 is never 0
                    ' once the verse has six or more words.
                    m_nWordPosition = m_nRandom2
                Else
                    bMistake = True
                End If
            ' Six-word verses start here; the four-word example does not.
            Case m_nRandom2
                If WordOccurrences(m_nRandom2 - 1).Description = RadioButtonBlanks4.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or _
                            nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' After m_nRandom2 the round moves to m_nRandom3, which is filled whenever the
                    ' verse has five or more words.
                    m_nWordPosition = m_nRandom3
                Else
                    bMistake = True
                End If
            Case m_nRandom3
                If WordOccurrences(m_nRandom3 - 1).Description = RadioButtonBlanks4.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                        End If
                    Next
                    ' Moves to the next blank in ascending position order.
                    m_nWordPosition = m_nRandom4
                Else
                    bMistake = True
                End If
            ' Four-word example: the round starts here, asking for word 1.
            Case m_nRandom4
                If WordOccurrences(m_nRandom4 - 1).Description = RadioButtonBlanks4.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Four-word example: answering word 1 blanks 3 and 4 again, and words 1
                        ' and 2 show.
                        If nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Four-word example: word 3 is asked next.
                    m_nWordPosition = m_nRandom5
                Else
                    bMistake = True
                End If
            ' Four-word example: this branch asks for word 3.
            Case m_nRandom5
                If WordOccurrences(m_nRandom5 - 1).Description = RadioButtonBlanks4.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Four-word example: answering word 3 blanks only word 4 again.
                        If nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Four-word example: word 4 is the final blank.
                    m_nWordPosition = m_nRandom6
                Else
                    bMistake = True
                End If
            ' Final stored slot: reveal all, report, restart.
            Case m_nRandom6
                ' Four-word example: a correct word 4 here completes the verse.
                If WordOccurrences(m_nRandom6 - 1).Description = RadioButtonBlanks4.Text Then
                    sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
                    sTextTemp = sTextTemp.Replace("</red>", "</font>")
                    sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
                    sTextTemp = sTextTemp.Replace("</blue>", "</font>")
                    HtmlViewerBlanks.Clear()
                    ' The completion page uses the same category rule as every other redraw.
                    If MemoryTestVerse.Category = "(none)" Then
                        ' The only values that vary in this page are g_sBaseFont, the
                        ' MemoryTestVerse fields and sTextTemp; the style block is fixed text.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                                 sTextTemp & "</body></html>")
                    Else
                        ' In both completion templates, .greek and .hebrew enlarge text to 150%,
                        ' .latin to 125%, and .hebrew also aligns right.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                                 MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
                    End If
                    ' A count of zero means every blank of this verse was answered at the first
                    ' judged pick.
                    If m_nMissed = 0 Then
                        MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    ' The new verse may have a different word count, so this call also resets
                    ' which buttons are visible.
                    BuildBlanksTest()
                    ' Keeps the code after End Select from overwriting the new verse.
                    Exit Sub
                Else
                    bMistake = True
                End If
        End Select
        ' When bMistake is True the method ends after adding to the count, and the options stay as
        ' they were.
        If Not bMistake Then
            sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
            sTextTemp = sTextTemp.Replace("</red>", "</font>")
            sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
            sTextTemp = sTextTemp.Replace("</blue>", "</font>")
            HtmlViewerBlanks.Clear()
            If MemoryTestVerse.Category = "(none)" Then
                ' The highlight classes, from .yellow to .orange, each set only a background
                ' colour.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                         sTextTemp & "</body></html>")
            Else
                ' The header of this page is Category in bold, <br>, then the coloured reference
                ' and translation and another <br>.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                         MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
            End If
            ' New options for the next blank; all buttons are unchecked.
            RandomChoices(m_nWordPosition)
        Else
            ' A mistake only raises the count; nothing is redrawn.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButtonBlanks1_Click, but judges the text of the fifth option button.
    ''' </summary>
    Private Sub RadioButtonBlanks5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks5.Click
        ' Runs only for verses of five or more words, because RadioButtonBlanks5 is hidden below
        ' that.
        Dim nLoop As Integer
        Dim bMistake As Boolean
        Dim sTextTemp As String
        On Error Resume Next
        ' Filters out a tap on the button already checked.
        If sender IsNot m_oPicked Then Exit Sub Else m_oPicked = Nothing
        ' Starts from the unblanked markup on every pick.
        sTextTemp = m_sMemoryText
        ' Example used in this handler: five words with blanks at 2, 3, 4 and 5 in m_nRandom3 to
        ' m_nRandom6, so word 1 is always visible.
        Select Case m_nWordPosition
            ' The five-word example never reaches this case, because its m_nRandom1 is 0.
            Case m_nRandom1
                ' Matching is on the word text, so a duplicate word at another position also
                ' passes.
                If WordOccurrences(m_nRandom1 - 1).Description = RadioButtonBlanks5.Text Then
                    ' Re-applies only the blanks that come later in the verse.
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom2 Or nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or _
                            nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then _
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    m_nWordPosition = m_nRandom2
                Else
                    bMistake = True
                End If
            ' The five-word example does not reach this case either, because its m_nRandom2 is 0.
            Case m_nRandom2
                If WordOccurrences(m_nRandom2 - 1).Description = RadioButtonBlanks5.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or _
                            nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    m_nWordPosition = m_nRandom3
                Else
                    bMistake = True
                End If
            ' Five-word example: the round starts here, asking for word 2.
            Case m_nRandom3
                If WordOccurrences(m_nRandom3 - 1).Description = RadioButtonBlanks5.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Five-word example: answering word 2 blanks 3, 4 and 5 again.
                        If nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                        End If
                    Next
                    ' The next blank in reading order, since positions were stored ascending.
                    m_nWordPosition = m_nRandom4
                Else
                    bMistake = True
                End If
            ' Five-word example: this branch judges word 3.
            Case m_nRandom4
                If WordOccurrences(m_nRandom4 - 1).Description = RadioButtonBlanks5.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Five-word example: answering word 3 blanks 4 and 5 again.
                        If nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Five-word example: word 4 is asked next.
                    m_nWordPosition = m_nRandom5
                Else
                    bMistake = True
                End If
            ' Five-word example: this branch judges word 4.
            Case m_nRandom5
                If WordOccurrences(m_nRandom5 - 1).Description = RadioButtonBlanks5.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Five-word example: answering word 4 blanks only word 5 again.
                        If nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Five-word example: word 5 is the last one asked.
                    m_nWordPosition = m_nRandom6
                Else
                    bMistake = True
                End If
            ' Answering this slot ends the verse.
            Case m_nRandom6
                ' Five-word example: a correct word 5 completes the verse after four correct picks
                ' in total.
                If WordOccurrences(m_nRandom6 - 1).Description = RadioButtonBlanks5.Text Then
                    sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
                    sTextTemp = sTextTemp.Replace("</red>", "</font>")
                    sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
                    sTextTemp = sTextTemp.Replace("</blue>", "</font>")
                    ' The finished verse replaces the partly blanked page here, before the score
                    ' message opens.
                    HtmlViewerBlanks.Clear()
                    If MemoryTestVerse.Category = "(none)" Then
                        ' The i element is styled italic in #666666, so any italic text in the
                        ' verse markup shows grey.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                                 sTextTemp & "</body></html>")
                    Else
                        ' As with the other completion pages, this is chosen when the verse has a
                        ' category.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                                 MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
                    End If
                    ' The count is read before BuildBlanksTest runs, which sets it to zero again.
                    If m_nMissed = 0 Then
                        MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    ' Any error inside BuildBlanksTest is handled there by its own On Error Resume
                    ' Next, so control still returns here and leaves the method.
                    BuildBlanksTest()
                    ' BuildBlanksTest has already drawn the next verse; leaving stops the stale
                    ' redraw below.
                    Exit Sub
                Else
                    bMistake = True
                End If
        End Select
        ' The redraw after a correct pick always shows every blank up to and including the one
        ' just answered.
        If Not bMistake Then
            sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
            sTextTemp = sTextTemp.Replace("</red>", "</font>")
            sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
            sTextTemp = sTextTemp.Replace("</blue>", "</font>")
            HtmlViewerBlanks.Clear()
            If MemoryTestVerse.Category = "(none)" Then
                ' The first rule, .title, centres bold #009999 text; the rest of the block is
                ' identical in every template of this class.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                         sTextTemp & "</body></html>")
            Else
                ' The category redraw after a correct pick, used when Category is not "(none)".
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                         MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
            End If
            ' Options for the next blank; also unchecks all six buttons.
            RandomChoices(m_nWordPosition)
        Else
            ' Wrong picks for this verse; shown at completion.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButtonBlanks1_Click, but judges the text of the sixth option button.
    ''' That button is hidden for verses of fewer than six words.
    ''' </summary>
    Private Sub RadioButtonBlanks6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonBlanks6.Click
        ' Because RadioButtonBlanks6 is shown only from six words, the Case m_nRandom3 to
        ' m_nRandom6 branches are all reachable here, and so is Case m_nRandom1 from seven words.
        Dim nLoop As Integer
        Dim bMistake As Boolean
        Dim sTextTemp As String
        On Error Resume Next
        ' Only a button that has just become checked is scored.
        If sender IsNot m_oPicked Then Exit Sub Else m_oPicked = Nothing
        ' Every redraw begins with the unblanked verse.
        sTextTemp = m_sMemoryText
        ' Example used in this handler: six words with blanks at 1, 2, 4, 5 and 6 in m_nRandom2 to
        ' m_nRandom6, leaving word 3 visible.
        Select Case m_nWordPosition
            ' The six-word example never reaches this case, because it fills only slots 2 to 6.
            Case m_nRandom1
                ' The comparison is by text; any option showing the same word is accepted.
                If WordOccurrences(m_nRandom1 - 1).Description = RadioButtonBlanks6.Text Then
                    ' Only later blanks are re-applied, so answered words become visible.
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom2 Or nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or _
                            nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then _
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' In verses of seven or more words, the second blank in reading order comes
                    ' next.
                    m_nWordPosition = m_nRandom2
                Else
                    bMistake = True
                End If
            ' Six-word example: the round starts here, asking for word 1.
            Case m_nRandom2
                If WordOccurrences(m_nRandom2 - 1).Description = RadioButtonBlanks6.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Six-word example: answering word 1 blanks 2, 4, 5 and 6 again.
                        If nLoop = m_nRandom3 Or nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or _
                            nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Six-word example: word 2 is asked next.
                    m_nWordPosition = m_nRandom3
                Else
                    bMistake = True
                End If
            ' Six-word example: this branch judges word 2.
            Case m_nRandom3
                If WordOccurrences(m_nRandom3 - 1).Description = RadioButtonBlanks6.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        If nLoop = m_nRandom4 Or nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then
                            ' Six-word example: answering word 2 blanks 4, 5 and 6 again, so words
                            ' 1, 2 and 3 show.
                            sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                        End If
                    Next
                    ' Ascending storage means this is the next blank to the right.
                    m_nWordPosition = m_nRandom4
                Else
                    bMistake = True
                End If
            ' Six-word example: this branch judges word 4.
            Case m_nRandom4
                If WordOccurrences(m_nRandom4 - 1).Description = RadioButtonBlanks6.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Six-word example: answering word 4 blanks 5 and 6 again.
                        If nLoop = m_nRandom5 Or nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Six-word example: word 5 is asked next.
                    m_nWordPosition = m_nRandom5
                Else
                    bMistake = True
                End If
            Case m_nRandom5
                If WordOccurrences(m_nRandom5 - 1).Description = RadioButtonBlanks6.Text Then
                    For nLoop = 1 To WordOccurrences.Count
                        ' Six-word example: answering word 5 leaves only word 6 blank.
                        If nLoop = m_nRandom6 Then sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                    Next
                    ' Six-word example: word 6 is the last blank.
                    m_nWordPosition = m_nRandom6
                Else
                    bMistake = True
                End If
            ' The last stored slot completes the verse.
            Case m_nRandom6
                ' Six-word example: a correct word 6 completes the verse after five correct picks.
                If WordOccurrences(m_nRandom6 - 1).Description = RadioButtonBlanks6.Text Then
                    sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
                    sTextTemp = sTextTemp.Replace("</red>", "</font>")
                    sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
                    sTextTemp = sTextTemp.Replace("</blue>", "</font>")
                    HtmlViewerBlanks.Clear()
                    If MemoryTestVerse.Category = "(none)" Then
                        ' With six or more words, RandomChoices fills all six buttons, and the
                        ' right word can sit on any of them.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                                 sTextTemp & "</body></html>")
                    Else
                        ' The category version of this completion page. Category appears in bold
                        ' above the reference line.
                        HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                                 "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                                 "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                                 "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                                 "--><!-- .yellow {background: #ffff99}" & _
                                                 "--><!-- .olive {background: #ccff99}" & _
                                                 "--><!-- .green {background: #99ffcc}" & _
                                                 "--><!-- .aqua {background: #99ffff}" & _
                                                 "--><!-- .blue {background: #99ccff}" & _
                                                 "--><!-- .violet {background: #ccccff}" & _
                                                 "--><!-- .plum {background: #ffccff}" & _
                                                 "--><!-- .pink {background: #ffcccc}" & _
                                                 "--><!-- .orange {background: #ffcc99}" & _
                                                 "--><!-- .indent1 {margin-left: .125in}" & _
                                                 "--><!-- .indent2 {margin-left: .25in}" & _
                                                 "--><!-- .indent3 {margin-left: .375in}" & _
                                                 "--><!-- .indent4 {margin-left: .5in}" & _
                                                 "--><!-- .indent5 {margin-left: .625in}" & _
                                                 "--><!-- body {font-size: 8pt}" & _
                                                 "--><!-- p {font-size: 8pt}" & _
                                                 "--><!-- i {font-style: italic; color: #666666}" & _
                                                 "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                                 "--><!-- table {border: thin solid #999999}" & _
                                                 "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                                 "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                                 "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                                 "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                                 MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
                    End If

                    ' Reported before BuildBlanksTest clears m_nMissed.
                    If m_nMissed = 0 Then
                        ' Same information message as in the other handlers. Any change to the
                        ' wording has to be made in all six.
                        MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                    ' This call also picks which buttons stay visible, so button 6 may be hidden
                    ' when the next verse appears.
                    BuildBlanksTest()
                    ' Prevents the old, finished text from being drawn over the new verse.
                    Exit Sub
                Else
                    bMistake = True
                End If
        End Select
        ' After a mistake this block is skipped, and the checked wrong button stays checked until
        ' another tap or the next RandomChoices.
        If Not bMistake Then
            sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
            sTextTemp = sTextTemp.Replace("</red>", "</font>")
            sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
            sTextTemp = sTextTemp.Replace("</blue>", "</font>")
            HtmlViewerBlanks.Clear()
            If MemoryTestVerse.Category = "(none)" Then
                ' The reference and translation come from MemoryTestVerse, the verse set in
                ' BuildBlanksTest, and so stay the same for every step of the verse.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & _
                                         sTextTemp & "</body></html>")
            Else
                ' The category page. It is identical to its copies in the other handlers and in
                ' BuildBlanksTest.
                HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                         "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                         "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                         "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                         "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                         "--><!-- .yellow {background: #ffff99}" & _
                                         "--><!-- .olive {background: #ccff99}" & _
                                         "--><!-- .green {background: #99ffcc}" & _
                                         "--><!-- .aqua {background: #99ffff}" & _
                                         "--><!-- .blue {background: #99ccff}" & _
                                         "--><!-- .violet {background: #ccccff}" & _
                                         "--><!-- .plum {background: #ffccff}" & _
                                         "--><!-- .pink {background: #ffcccc}" & _
                                         "--><!-- .orange {background: #ffcc99}" & _
                                         "--><!-- .indent1 {margin-left: .125in}" & _
                                         "--><!-- .indent2 {margin-left: .25in}" & _
                                         "--><!-- .indent3 {margin-left: .375in}" & _
                                         "--><!-- .indent4 {margin-left: .5in}" & _
                                         "--><!-- .indent5 {margin-left: .625in}" & _
                                         "--><!-- body {font-size: 8pt}" & _
                                         "--><!-- p {font-size: 8pt}" & _
                                         "--><!-- i {font-style: italic; color: #666666}" & _
                                         "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                         "--><!-- table {border: thin solid #999999}" & _
                                         "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                         "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                         "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                                         "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & _
                                         MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
            End If
            ' Next options, with every button unchecked.
            RandomChoices(m_nWordPosition)
        Else
            ' Counted once per change of checked button.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Starts a round. It picks a random saved verse, chooses up to six word positions to blank,
    ''' draws the blanked verse, and sets the options for the first blank. It also resets the miss
    ''' count. The answer handlers call it again after a verse is completed.
    ''' </summary>
    Public Sub BuildBlanksTest()
        ' nLoop walks 1-based word positions, as in the answer handlers.
        Dim nLoop As Integer
        ' A 1-based index into the saved verses, from 1 to Memorize.Count.
        Dim nMemoryVerse As Integer
        ' This holds the unblanked markup first and, after the loop, the blanked body of the page.
        Dim sTextTemp As String
        ' The stripped text is kept only long enough to build WordOccurrences.
        Dim sTextTemp1 As String
        Dim nWordOccurrenceCount As Integer
        ' nRandom1 to nRandom6 are the drawn positions in draw order. Locals start at 0, so any
        ' that are not drawn stay 0 and match no position.
        Dim nRandom1 As Integer
        Dim nRandom2 As Integer
        Dim nRandom3 As Integer
        Dim nRandom4 As Integer
        Dim nRandom5 As Integer
        Dim nRandom6 As Integer
        ' The If before the loop changes this only for verses of fewer than seven words. For seven
        ' or more it stays 0, and the six blanks fill slots 1 to 6.
        Dim nReplaced As Integer = 0
        ' Errors are passed over statement by statement, so a failed lookup leaves the affected
        ' variable at its earlier value and the method carries on.
        On Error Resume Next
        ' nWordOccurrenceCount holds the number of saved verses here. It is reused for the word
        ' count after GetWordOccurrences.
        nWordOccurrenceCount = Memorize.Count
        ' Reseeds Rnd from the system timer, so each new verse gets a different sequence.
        Randomize()

        ' Rnd returns a value from 0 up to but not including 1, so this gives 1 to Count. Example:
        ' Count 10 and Rnd 0.95 give Int(10.5) = 10. Memorize is read zero-based, hence the - 1.
        ' With an empty Memorize the index asked for is 0 against no items.
        nMemoryVerse = Int((nWordOccurrenceCount * Rnd()) + 1)
        ' MemoryTestVerse is the verse every later redraw and answer handler reads its reference,
        ' translation and category from.
        MemoryTestVerse = Memorize.Item(nMemoryVerse - 1)

        ' The reference and translation come from the verse just drawn, so the fetched text always
        ' belongs to MemoryTestVerse.
        sTextTemp = GetMemoryText(MemoryTestVerse.Reference, MemoryTestVerse.Translation)
        ' Kept unblanked. Each answer redraw re-blanks from this text, and the completed verse is
        ' shown from it.
        m_sMemoryText = sTextTemp
        ' Word positions are counted on the StripHtmlCodes result. Blanking is applied to the
        ' unstripped markup by word text through ConvertText.
        sTextTemp1 = StripHtmlCodes(sTextTemp)
        ' WordOccurrences is read straight after this call. It is also used by RandomChoices and
        ' the answer handlers, always with 1-based positions minus 1.
        GetWordOccurrences(sTextTemp1)
        ' From here on this is the word count, not the verse count.
        nWordOccurrenceCount = WordOccurrences.Count

        ' The first blank is always drawn, even for a verse of one word.
        nRandom1 = Int((nWordOccurrenceCount * Rnd()) + 1)
        ' The second blank needs more than two words, the third more than three, and so on. So
        ' with n words, n - 1 are blanked for n from 2 to 6, and six are blanked from n = 7 up.
        ' Example: 4 words give three blanks and one word left showing.
        If nWordOccurrenceCount > 2 Then
            ' Example: three words with nRandom1 = 2. This draw repeats until it gives 1 or 3, and
            ' each try succeeds with chance two thirds.
            nRandom2 = Int((nWordOccurrenceCount * Rnd()) + 1)
            ' Redraws until distinct. It always ends, because the guard leaves more positions than
            ' values to avoid.
            While nRandom2 = nRandom1
                ' Each retry calls Rnd again, so every draw follows from the Randomize call above.
                nRandom2 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        ' A four-word verse passes this guard but not the next, so it gets three distinct
        ' positions out of four.
        If nWordOccurrenceCount > 3 Then
            nRandom3 = Int((nWordOccurrenceCount * Rnd()) + 1)
            ' Same distinct redraw against the blanks already drawn. The earlier guards mean
            ' nRandom2 is already set when this runs.
            While nRandom3 = nRandom1 Or nRandom3 = nRandom2
                ' Example: five words with 1 and 4 already taken. Each retry lands on a free
                ' position with chance three fifths.
                nRandom3 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        If nWordOccurrenceCount > 4 Then
            nRandom4 = Int((nWordOccurrenceCount * Rnd()) + 1)
            ' For a five-word verse this is the last draw, and once it ends exactly one of
            ' positions 1 to 5 stays unblanked.
            While nRandom4 = nRandom1 Or nRandom4 = nRandom2 Or nRandom4 = nRandom3
                nRandom4 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        ' A six-word verse stops after this draw, with five blanks and one visible word.
        If nWordOccurrenceCount > 5 Then
            nRandom5 = Int((nWordOccurrenceCount * Rnd()) + 1)
            While nRandom5 = nRandom1 Or nRandom5 = nRandom2 Or nRandom5 = nRandom3 Or nRandom5 = nRandom4
                nRandom5 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        ' Only verses of seven or more words reach this draw, and they are the only ones where all
        ' six slots are filled.
        If nWordOccurrenceCount > 6 Then
            nRandom6 = Int((nWordOccurrenceCount * Rnd()) + 1)
            While nRandom6 = nRandom1 Or nRandom6 = nRandom2 Or nRandom6 = nRandom3 Or nRandom6 = nRandom4 Or nRandom6 = nRandom5
                ' Example: seven words with five positions taken leave two free, so each retry
                ' succeeds with chance two sevenths.
                nRandom6 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If

        ' The previous verse's positions must not survive. A leftover non-zero value could match
        ' m_nWordPosition or be re-blanked in the handlers. Unused slots must be 0, which no
        ' 1-based position equals.
        m_nRandom1 = 0
        ' All six fields are cleared, not only the ones about to be filled, because the loop
        ' writes only the slots from nReplaced + 1 upward.
        m_nRandom2 = 0
        m_nRandom3 = 0
        m_nRandom4 = 0
        m_nRandom5 = 0
        m_nRandom6 = 0

        ' Walking positions in ascending order stores the blanks in reading order, whatever order
        ' they were drawn in, in the last slots. Example: draws 8, 2, 5 become m_nRandom4 = 2,
        ' m_nRandom5 = 5, m_nRandom6 = 8. The handlers rely on this order to step through the
        ' blanks, and end the verse at m_nRandom6.
        If nWordOccurrenceCount < 7 Then nReplaced = 7 - Math.Max(nWordOccurrenceCount, 2)
        ' nReplaced now holds the number of slots to leave empty, 7 - Max(n, 2). Example: five
        ' words give 2, so the four blanks land in slots 3 to 6. One- and two-word verses both
        ' give 5, so their single blank lands in m_nRandom6. With no words the loop does nothing
        ' and every slot stays 0.
        For nLoop = 1 To WordOccurrences.Count
            ' A position is blanked when it equals any drawn value. Draws left at 0 never match,
            ' because nLoop starts at 1.
            If nLoop = nRandom1 Or nLoop = nRandom2 Or nLoop = nRandom3 Or nLoop = nRandom4 _
                Or nLoop = nRandom5 Or nLoop = nRandom6 Then
                ' ConvertText receives the whole markup and the word text, and its result replaces
                ' sTextTemp, so the blanks build up in ascending position order.
                sTextTemp = ConvertText(sTextTemp, WordOccurrences(nLoop - 1).Description)
                ' The count rises before the Select below, so the first blank found goes into slot
                ' nReplaced + 1 of the starting value.
                nReplaced += 1
                ' nReplaced never exceeds six, because at most six distinct positions were drawn.
                Select Case nReplaced
                    ' Case 1 is reached only for verses of seven or more words, where nReplaced
                    ' started at 0.
                    Case 1
                        m_nRandom1 = nLoop
                    ' Case 2 is the first slot filled for a six-word verse.
                    Case 2
                        m_nRandom2 = nLoop
                    Case 3
                        ' For a five-word verse this is the first blank found.
                        m_nRandom3 = nLoop
                    Case 4
                        ' For a four-word verse this is the first blank found.
                        m_nRandom4 = nLoop
                    Case 5
                        ' For a three-word verse this is the first blank found.
                        m_nRandom5 = nLoop
                    Case 6
                        ' Every verse with at least one word ends here, so m_nRandom6 always holds
                        ' the highest blank position.
                        m_nRandom6 = nLoop
                End Select
            End If
        Next

        ' The pseudo-tags are turned into font tags only after blanking, and only on the working
        ' copy.
        sTextTemp = sTextTemp.Replace("<red>", "<font color=""#ff0000"">")
        sTextTemp = sTextTemp.Replace("</red>", "</font>")
        sTextTemp = sTextTemp.Replace("<blue>", "<font color=""#0000ff"">")
        sTextTemp = sTextTemp.Replace("</blue>", "</font>")
        ' This replaces whatever the viewer holds, including the completed verse a handler drew
        ' just before the score message.
        HtmlViewerBlanks.Clear()
        ' "(none)" means no category; otherwise the category is shown in bold above the reference.
        If MemoryTestVerse.Category = "(none)" Then
            ' Same template as the answer handlers. Keep every copy in step.
            HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                     "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                     "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                     "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                     "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                     "--><!-- .yellow {background: #ffff99}" & _
                                     "--><!-- .olive {background: #ccff99}" & _
                                     "--><!-- .green {background: #99ffcc}" & _
                                     "--><!-- .aqua {background: #99ffff}" & _
                                     "--><!-- .blue {background: #99ccff}" & _
                                     "--><!-- .violet {background: #ccccff}" & _
                                     "--><!-- .plum {background: #ffccff}" & _
                                     "--><!-- .pink {background: #ffcccc}" & _
                                     "--><!-- .orange {background: #ffcc99}" & _
                                     "--><!-- .indent1 {margin-left: .125in}" & _
                                     "--><!-- .indent2 {margin-left: .25in}" & _
                                     "--><!-- .indent3 {margin-left: .375in}" & _
                                     "--><!-- .indent4 {margin-left: .5in}" & _
                                     "--><!-- .indent5 {margin-left: .625in}" & _
                                     "--><!-- body {font-size: 8pt}" & _
                                     "--><!-- p {font-size: 8pt}" & _
                                     "--><!-- i {font-style: italic; color: #666666}" & _
                                     "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                     "--><!-- table {border: thin solid #999999}" & _
                                     "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                     "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                     "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & "<font color=" & """" & "#009999" & _
                                     """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
        Else

            ' This differs from the template above only in the bold category line. Both end the
            ' body with the blanked sTextTemp.
            HtmlViewerBlanks.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}" & _
                                     "--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" & _
                                     "--><!-- .greek {font-size: 150%; color: #0000ff}" & _
                                     "--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}" & _
                                     "--><!-- .latin {font-size: 125%; color: #0000ff}" & _
                                     "--><!-- .yellow {background: #ffff99}" & _
                                     "--><!-- .olive {background: #ccff99}" & _
                                     "--><!-- .green {background: #99ffcc}" & _
                                     "--><!-- .aqua {background: #99ffff}" & _
                                     "--><!-- .blue {background: #99ccff}" & _
                                     "--><!-- .violet {background: #ccccff}" & _
                                     "--><!-- .plum {background: #ffccff}" & _
                                     "--><!-- .pink {background: #ffcccc}" & _
                                     "--><!-- .orange {background: #ffcc99}" & _
                                     "--><!-- .indent1 {margin-left: .125in}" & _
                                     "--><!-- .indent2 {margin-left: .25in}" & _
                                     "--><!-- .indent3 {margin-left: .375in}" & _
                                     "--><!-- .indent4 {margin-left: .5in}" & _
                                     "--><!-- .indent5 {margin-left: .625in}" & _
                                     "--><!-- body {font-size: 8pt}" & _
                                     "--><!-- p {font-size: 8pt}" & _
                                     "--><!-- i {font-style: italic; color: #666666}" & _
                                     "--><!-- sup {vertical-align: super; font-size: 75%}" & _
                                     "--><!-- table {border: thin solid #999999}" & _
                                     "--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" & _
                                     "--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" & _
                                     "--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & _
                                     """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sTextTemp & "</body></html>")
        End If
        ' With n words, buttons 1 to n are shown, up to six; button 1 is never hidden here.
        ' RandomChoices puts the correct word only in slots 1 to n, so it always lands on a
        ' visible button.
        RadioButtonBlanks6.Visible = IIf(nWordOccurrenceCount >= 6, True, False)
        ' IIf evaluates both value arguments and returns an Object, which is converted to Boolean
        ' for Visible.
        RadioButtonBlanks5.Visible = IIf(nWordOccurrenceCount >= 5, True, False)
        ' Example: four words show buttons 1 to 4 and hide 5 and 6.
        RadioButtonBlanks4.Visible = IIf(nWordOccurrenceCount >= 4, True, False)
        ' A two-word verse hides this button and every one after it.
        RadioButtonBlanks3.Visible = IIf(nWordOccurrenceCount >= 3, True, False)
        ' Button 2 is the only button whose visibility differs between one- and two-word verses.
        RadioButtonBlanks2.Visible = IIf(nWordOccurrenceCount >= 2, True, False)
        ' Start with the first blank in reading order, in the first slot in use.
        m_nWordPosition = Choose(8 - Math.Min(Math.Max(nWordOccurrenceCount, 2), 7), m_nRandom1, m_nRandom2, m_nRandom3, m_nRandom4, m_nRandom5, m_nRandom6)
        ' This also unchecks all six buttons, so no pick from the previous verse stays selected.
        RandomChoices(m_nWordPosition)
        ' Cleared after the options are set. When reached from a handler, the old count has
        ' already been shown.
        m_nMissed = 0
    End Sub

    ''' <summary>
    ''' Puts the word at position nChoice and up to five other distinct positions on the option
    ''' buttons. The correct word goes into a random slot. Example: 10 words, nChoice 4, slot 3:
    ''' button 3 shows word 4, and buttons 1, 2, 4, 5 and 6 show nRand1 to nRand5.
    ''' </summary>
    Private Sub RandomChoices(ByVal nChoice As Integer)
        ' The 1-based slot, from 1 to 6, that receives the right word.
        Dim nRandom As Integer
        ' nRand1 to nRand5 are distractor positions. One left at 0 marks a distractor that was not
        ' drawn for a short verse.
        Dim nRand1 As Integer
        Dim nRand2 As Integer
        Dim nRand3 As Integer
        Dim nRand4 As Integer
        Dim nRand5 As Integer
        ' Read once at the start, so every draw below uses the word count of the verse that
        ' BuildBlanksTest set up.
        Dim nWordOccurrenceCount As Integer
        ' A statement that fails, such as a lookup for an unused slot, is skipped and the method
        ' goes on.
        On Error Resume Next
        nWordOccurrenceCount = WordOccurrences.Count
        ' The k-th distractor is drawn only when there are more than k words, so n words give
        ' min(n - 1, 5) distractors. Unused ones stay 0.
        If nWordOccurrenceCount > 1 Then
            ' Example: two words and nChoice 1. nRand1 can only become 2, and every draw of 1 is
            ' retried.
            nRand1 = Int((nWordOccurrenceCount * Rnd()) + 1)
            ' Redraws until the position differs from the answer. It ends because at least one
            ' other position exists when this runs.
            While nRand1 = nChoice
                nRand1 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        If nWordOccurrenceCount > 2 Then
            ' Example: three words, nChoice 2 and nRand1 3. nRand2 can only become 1.
            nRand2 = Int((nWordOccurrenceCount * Rnd()) + 1)
            ' Each distractor avoids the answer and the earlier distractors. With more than k
            ' words there is always a free position, so these loops end.
            While nRand2 = nChoice Or nRand2 = nRand1
                nRand2 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        If nWordOccurrenceCount > 3 Then
            ' From four words on, three distractors are drawn; a four-word verse then uses every
            ' position once across the answer and its distractors.
            nRand3 = Int((nWordOccurrenceCount * Rnd()) + 1)
            While nRand3 = nChoice Or nRand3 = nRand1 Or nRand3 = nRand2
                nRand3 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        If nWordOccurrenceCount > 4 Then
            ' From five words on, four distractors fill the other four visible buttons.
            nRand4 = Int((nWordOccurrenceCount * Rnd()) + 1)
            While nRand4 = nChoice Or nRand4 = nRand1 Or nRand4 = nRand2 Or nRand4 = nRand3
                nRand4 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If
        If nWordOccurrenceCount > 5 Then
            ' With exactly six words, nChoice and the five distractors cover every position once,
            ' so the six buttons show each word of the verse.
            nRand5 = Int((nWordOccurrenceCount * Rnd()) + 1)
            While nRand5 = nChoice Or nRand5 = nRand1 Or nRand5 = nRand2 Or nRand5 = nRand3 Or nRand5 = nRand4
                nRand5 = Int((nWordOccurrenceCount * Rnd()) + 1)
            End While
        End If

        ' The answer's slot is limited to the visible buttons. Example: 4 words give a slot from 1
        ' to 4, matching buttons 1 to 4 shown by BuildBlanksTest.
        If nWordOccurrenceCount >= 6 Then
            ' With six or more words the answer can sit on any of the six buttons, each with
            ' chance one sixth.
            nRandom = Int((6 * Rnd()) + 1)
        Else
            ' Example: three words give slot 1, 2 or 3, each with chance one third. A one-word
            ' verse always uses slot 1.
            nRandom = Int((nWordOccurrenceCount * Rnd()) + 1)
        End If

        ' Buttons fed from an unused distractor ask for index -1. Any error there is passed over
        ' by On Error Resume Next and the button keeps its old text. Those buttons are beyond the
        ' word count and hidden.
        Select Case nRandom
            ' In each case the answer takes the chosen slot, and the distractors fill the other
            ' slots in order, starting with nRand1.
            Case 1
                ' Positions are 1-based and WordOccurrences is read zero-based, hence - 1
                ' throughout.
                RadioButtonBlanks1.Text = WordOccurrences.Item(nChoice - 1).Description
                ' For a two-word verse only nRand1 is drawn, so only buttons 1 and 2 get new text
                ' in this case.
                RadioButtonBlanks2.Text = WordOccurrences.Item(nRand1 - 1).Description
                RadioButtonBlanks3.Text = WordOccurrences.Item(nRand2 - 1).Description
                RadioButtonBlanks4.Text = WordOccurrences.Item(nRand3 - 1).Description
                RadioButtonBlanks5.Text = WordOccurrences.Item(nRand4 - 1).Description
                ' nRand5 exists only from six words on, which is also when button 6 is shown.
                RadioButtonBlanks6.Text = WordOccurrences.Item(nRand5 - 1).Description
            ' Slot 2: nRand1 moves to button 1, and buttons 3 to 6 take nRand2 to nRand5 as
            ' before.
            Case 2
                RadioButtonBlanks1.Text = WordOccurrences.Item(nRand1 - 1).Description
                RadioButtonBlanks2.Text = WordOccurrences.Item(nChoice - 1).Description
                RadioButtonBlanks3.Text = WordOccurrences.Item(nRand2 - 1).Description
                RadioButtonBlanks4.Text = WordOccurrences.Item(nRand3 - 1).Description
                RadioButtonBlanks5.Text = WordOccurrences.Item(nRand4 - 1).Description
                RadioButtonBlanks6.Text = WordOccurrences.Item(nRand5 - 1).Description
            ' Example with five words: slot 3 gives buttons 1, 2, 4 and 5 the four distractors,
            ' and button 6 is hidden.
            Case 3
                RadioButtonBlanks1.Text = WordOccurrences.Item(nRand1 - 1).Description
                RadioButtonBlanks2.Text = WordOccurrences.Item(nRand2 - 1).Description
                ' If the verse repeats a word, a distractor can show the same text as this button,
                ' and the handlers accept either because they compare text.
                RadioButtonBlanks3.Text = WordOccurrences.Item(nChoice - 1).Description
                RadioButtonBlanks4.Text = WordOccurrences.Item(nRand3 - 1).Description
                RadioButtonBlanks5.Text = WordOccurrences.Item(nRand4 - 1).Description
                RadioButtonBlanks6.Text = WordOccurrences.Item(nRand5 - 1).Description
            ' Slot 4 needs at least four words, matching the fourth button's visibility.
            Case 4
                RadioButtonBlanks1.Text = WordOccurrences.Item(nRand1 - 1).Description
                RadioButtonBlanks2.Text = WordOccurrences.Item(nRand2 - 1).Description
                RadioButtonBlanks3.Text = WordOccurrences.Item(nRand3 - 1).Description
                RadioButtonBlanks4.Text = WordOccurrences.Item(nChoice - 1).Description
                RadioButtonBlanks5.Text = WordOccurrences.Item(nRand4 - 1).Description
                RadioButtonBlanks6.Text = WordOccurrences.Item(nRand5 - 1).Description
            ' Slot 5 needs at least five words; with exactly five, button 6 is hidden, so the
            ' sixth text here is not seen.
            Case 5
                RadioButtonBlanks1.Text = WordOccurrences.Item(nRand1 - 1).Description
                RadioButtonBlanks2.Text = WordOccurrences.Item(nRand2 - 1).Description
                RadioButtonBlanks3.Text = WordOccurrences.Item(nRand3 - 1).Description
                RadioButtonBlanks4.Text = WordOccurrences.Item(nRand4 - 1).Description
                RadioButtonBlanks5.Text = WordOccurrences.Item(nChoice - 1).Description
                RadioButtonBlanks6.Text = WordOccurrences.Item(nRand5 - 1).Description
            ' Slot 6 is chosen only with six or more words, when button 6 is visible.
            Case 6
                RadioButtonBlanks1.Text = WordOccurrences.Item(nRand1 - 1).Description
                RadioButtonBlanks2.Text = WordOccurrences.Item(nRand2 - 1).Description
                RadioButtonBlanks3.Text = WordOccurrences.Item(nRand3 - 1).Description
                RadioButtonBlanks4.Text = WordOccurrences.Item(nRand4 - 1).Description
                RadioButtonBlanks5.Text = WordOccurrences.Item(nRand5 - 1).Description
                RadioButtonBlanks6.Text = WordOccurrences.Item(nChoice - 1).Description
        End Select
        ' Every button is unchecked so that a tap on any of them checks it and is judged. This
        ' matters most for the button just clicked correctly.
        RadioButtonBlanks1.Checked = False
        ' For a button that was checked, this raises CheckedChanged with Checked now False, which
        ' RadioButtonBlanks_CheckedChanged ignores.
        RadioButtonBlanks2.Checked = False
        RadioButtonBlanks3.Checked = False
        RadioButtonBlanks4.Checked = False
        RadioButtonBlanks5.Checked = False
        ' After this no button is checked, so the next tap on any visible button checks it and
        ' sets m_oPicked.
        RadioButtonBlanks6.Checked = False
    End Sub

End Class
