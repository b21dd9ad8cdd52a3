''' <summary>
''' Runs a multiple-choice quiz over the Memorize list. BuildReferenceTest picks a random entry and
''' shows its text as HTML in HtmlViewerReference. It then writes that entry's reference, plus the
''' references of up to five other distinct entries, onto six option buttons in a random order. A
''' tap is judged in two steps: CheckedChanged records the checked button in m_oPicked, then that
''' button's Click handler compares its text with MemoryTestVerse.Reference, counting a miss in
''' m_nMissed or, on a match, reporting the count and building the next question. BuildReferenceTest
''' must run before any option is judged, since it sets MemoryTestVerse and resets the checks and
''' the counter.
''' </summary>
Public Class ReferenceForm

    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Builds the designer controls first, then adds the OK picture button in code; every
    ''' coordinate is multiplied by g_nResScaler, so at scale 2 the button sits at (436, 4) and is
    ''' 40 by 40.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim PicOk As New PictureButton
        With PicOk
            .Parent = Me
            ' Parent is set on the line above so that .Parent.BackColor reads the form's color and
            ' the button takes it.
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' Scale 1 loads the small embedded icon and any other scale loads the ok32 one; these
            ' are manifest resource names, so they must match the embedded resources exactly.
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            ' The button is created here rather than declared WithEvents, so a Handles clause
            ' cannot reach it and the handler is wired with AddHandler.
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Wrong picks made on the current question; reported when the right option is picked and set
    ''' back to 0 by BuildReferenceTest.
    ''' </summary>
    Private m_nMissed As Integer

    ''' <summary>
    ''' The option button that the tap under way has checked. Mono checks a button as a tap gives
    ''' it the focus, before the tap's click, so a pick is judged at the click, once, and only when
    ''' the tap checked its button.
    ''' </summary>
    Private m_oPicked As RadioButton

    Private Sub RadioButtonReference_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonReference1.CheckedChanged, RadioButtonReference2.CheckedChanged, RadioButtonReference3.CheckedChanged, RadioButtonReference4.CheckedChanged, RadioButtonReference5.CheckedChanged, RadioButtonReference6.CheckedChanged
        ' Checking one button also unchecks the previous one, which raises this event with Checked
        ' False for that button; only a checked sender is kept, so the new pick wins. sender is
        ' read late-bound.
        If sender.Checked Then m_oPicked = sender
    End Sub

    ''' <summary>
    ''' Draws a black rule under the header strip at y = 24 scaled. At scale 1 a one-pixel pen is
    ''' used; at larger scales a filled band g_nResScaler tall keeps the thickness in proportion,
    ''' e.g. at scale 2 a 2-pixel band starting at y = 48.
    ''' </summary>
    Private Sub ReferenceForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next
        If g_nResScaler = 1 Then
            Dim oPen As New Pen(Color.Black)
            e.Graphics.DrawLine(oPen, 0, 24, Me.Width, 24)
            oPen.Dispose()
        Else
            Dim oBrush As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(oBrush, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            oBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the viewer and the answer panel fitted to the client area: the viewer is 8 scaled
    ''' pixels narrower and 96 shorter than the client, and the panel sits 64 scaled pixels above
    ''' the bottom. For a 480 by 640 client at scale 2 the viewer becomes 464 by 448 and the panel
    ''' moves to (8, 512).
    ''' </summary>
    Private Sub ReferenceForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        HtmlViewerReference.Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 96 * g_nResScaler)
        PanelReference.Location = New Point(4 * g_nResScaler, Me.ClientSize.Height - 64 * g_nResScaler)
    End Sub

    ''' <summary>
    ''' Handles the OK picture button: empties FormReference's caption, puts the title back on
    ''' FormMemorize, and closes with OK so that a ShowDialog caller sees that result.
    ''' </summary>
    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormReference.Text = ""
        FormMemorize.Text = "Pocket e-Sword"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
#Region " Referene Selection "


    ''' <summary>
    ''' Judges option 1; options 2 to 6 repeat this handler for their own buttons. The test is exact
    ''' text equality with MemoryTestVerse.Reference, which BuildReferenceTest wrote onto exactly
    ''' one button.
    ''' </summary>
    Private Sub RadioButtonReference1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReference1.Click
        On Error Resume Next
        ' Only a tap that checked its option is judged, once.
        If sender IsNot m_oPicked Then
            Exit Sub
        End If
        ' Clearing the pick here is what limits judging to one time per check: a later Click with
        ' no new check fails the guard above.
        m_oPicked = Nothing
        If RadioButtonReference1.Text = MemoryTestVerse.Reference Then
            If m_nMissed = 0 Then
                MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            ' MessageBox.Show is modal, so the next question is built only after the message is
            ' dismissed; the rebuild also resets the miss count and unchecks every option.
            BuildReferenceTest()
        Else
            ' A wrong option picked again after choosing another option counts again. Re-clicking
            ' an option that is already checked checks nothing and adds nothing.
            m_nMissed = m_nMissed + 1
        End If
    End Sub

    ''' <summary>
    ''' Same judging as option 1, applied to option 2.
    ''' </summary>
    Private Sub RadioButtonReference2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReference2.Click
        On Error Resume Next
        If sender IsNot m_oPicked Then
            Exit Sub
        End If
        m_oPicked = Nothing
        If RadioButtonReference2.Text = MemoryTestVerse.Reference Then
            If m_nMissed = 0 Then
                MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            BuildReferenceTest()
        Else
            ' Only a tap that newly checked this wrong option reaches this line, so each such tap
            ' adds exactly one miss.
            m_nMissed = m_nMissed + 1
        End If
    End Sub

    Private Sub RadioButtonReference3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReference3.Click
        On Error Resume Next
        If sender IsNot m_oPicked Then
            Exit Sub
        End If
        m_oPicked = Nothing
        If RadioButtonReference3.Text = MemoryTestVerse.Reference Then
            If m_nMissed = 0 Then
                MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            BuildReferenceTest()
        Else
            m_nMissed = m_nMissed + 1
        End If
    End Sub

    ''' <summary>
    ''' Same judging as option 1, applied to option 4.
    ''' </summary>
    Private Sub RadioButtonReference4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReference4.Click
        On Error Resume Next
        If sender IsNot m_oPicked Then
            Exit Sub
        End If
        m_oPicked = Nothing
        If RadioButtonReference4.Text = MemoryTestVerse.Reference Then
            If m_nMissed = 0 Then
                MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            BuildReferenceTest()
        Else
            m_nMissed = m_nMissed + 1
        End If
    End Sub


    Private Sub RadioButtonReference5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReference5.Click
        On Error Resume Next
        If sender IsNot m_oPicked Then
            Exit Sub
        End If
        m_oPicked = Nothing
        If RadioButtonReference5.Text = MemoryTestVerse.Reference Then
            If m_nMissed = 0 Then
                MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            BuildReferenceTest()
        Else
            m_nMissed = m_nMissed + 1
        End If
    End Sub


    ''' <summary>
    ''' Same judging as option 1, applied to option 6. Unchecking during BuildReferenceTest raises
    ''' CheckedChanged with Checked False, so m_oPicked stays Nothing after a rebuild.
    ''' </summary>
    Private Sub RadioButtonReference6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReference6.Click
        On Error Resume Next
        If sender IsNot m_oPicked Then
            Exit Sub
        End If
        m_oPicked = Nothing
        If RadioButtonReference6.Text = MemoryTestVerse.Reference Then
            If m_nMissed = 0 Then
                MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            BuildReferenceTest()
        Else
            m_nMissed = m_nMissed + 1
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Starts a new question. Rnd returns a value in [0, 1), so Int(n * Rnd() + 1) gives 1 to n;
    ''' the result is a 1-based index into Memorize, hence the - 1 on each Item call. Randomize
    ''' seeds the generator from the timer so that runs differ.
    ''' </summary>
    Public Sub BuildReferenceTest()
        On Error Resume Next
        Dim nResponse As Integer
        Dim nCount As Integer
        Dim nTest As Integer
        Dim nTest1 As Integer
        Dim nTest2 As Integer
        Dim nTest3 As Integer
        Dim nTest4 As Integer
        Dim nTest5 As Integer
        Dim sVerse As String

        nCount = Memorize.Count
        Randomize()
        ' Example: with 10 entries and Rnd = 0.37, Int(4.7) = 4, so Memorize.Item(3) becomes the
        ' question.
        nTest = Int((nCount) * Rnd() + 1)
        MemoryTestVerse = Memorize.Item(nTest - 1)
        ' The stored text carries red and blue markers. The opening markers become font tags in
        ' those colors, and both closing markers become a closing font tag.
        sVerse = GetMemoryText(MemoryTestVerse.Reference, MemoryTestVerse.Translation)
        sVerse = sVerse.Replace("<red>", "<font color=""#ff0000"">")
        sVerse = sVerse.Replace("</red>", "</font>")
        sVerse = sVerse.Replace("<blue>", "<font color=""#0000ff"">")
        sVerse = sVerse.Replace("</blue>", "</font>")
        HtmlViewerReference.Clear()
        ' The page is a fixed stylesheet, then g_sBaseFont, then the verse; the viewer is cleared
        ' first so it holds only this question's page.
        HtmlViewerReference.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head>" _
        & "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & sVerse & "</body></html>")
        ' Each distractor index is redrawn until it differs from the question and from every
        ' earlier distractor, so the shown references come from distinct entries. Distractor k is
        ' drawn only when there are more than k entries, which leaves at least one unused index
        ' and lets the loop end; e.g. with 3 entries only nTest1 and nTest2 are drawn.
        If nCount > 1 Then
            nTest1 = Int((nCount) * Rnd() + 1)
            Do While nTest1 = nTest
                nTest1 = Int((nCount) * Rnd() + 1)
            Loop
        End If
        If nCount > 2 Then
            nTest2 = Int((nCount) * Rnd() + 1)
            Do While nTest2 = nTest Or nTest2 = nTest1
                nTest2 = Int((nCount) * Rnd() + 1)
            Loop
        End If
        If nCount > 3 Then
            nTest3 = Int((nCount) * Rnd() + 1)
            Do While nTest3 = nTest Or nTest3 = nTest1 Or nTest3 = nTest2
                nTest3 = Int((nCount) * Rnd() + 1)
            Loop
        End If
        If nCount > 4 Then
            nTest4 = Int((nCount) * Rnd() + 1)
            Do While nTest4 = nTest Or nTest4 = nTest1 Or nTest4 = nTest2 Or nTest4 = nTest3
                nTest4 = Int((nCount) * Rnd() + 1)
            Loop
        End If
        If nCount > 5 Then
            nTest5 = Int((nCount) * Rnd() + 1)
            Do While nTest5 = nTest Or nTest5 = nTest1 Or nTest5 = nTest2 Or nTest5 = nTest3 Or nTest5 = nTest4
                nTest5 = Int((nCount) * Rnd() + 1)
            Loop
        End If
        ' The slot for the right answer is drawn from 1 to 6, or from 1 to nCount when there are
        ' fewer entries. With 3 entries the answer therefore lands on option 1, 2 or 3, which are
        ' exactly the options filled from drawn indexes.
        If nCount >= 6 Then
            nResponse = Int(6 * Rnd() + 1)
        Else
            nResponse = Int((nCount) * Rnd() + 1)
        End If
        ' Slot nResponse gets the question's reference, and the distractors fill the other slots
        ' in order, nTest1 first. For example, with nResponse = 3, options 1 and 2 show nTest1 and
        ' nTest2, and options 4 to 6 show nTest3 to nTest5.
        Select Case nResponse

            Case 1
                RadioButtonReference1.Text = MemoryTestVerse.Reference
                RadioButtonReference2.Text = Memorize.Item(nTest1 - 1).Reference
                RadioButtonReference3.Text = Memorize.Item(nTest2 - 1).Reference
                RadioButtonReference4.Text = Memorize.Item(nTest3 - 1).Reference
                RadioButtonReference5.Text = Memorize.Item(nTest4 - 1).Reference
                RadioButtonReference6.Text = Memorize.Item(nTest5 - 1).Reference
            Case 2
                RadioButtonReference1.Text = Memorize.Item(nTest1 - 1).Reference
                RadioButtonReference2.Text = MemoryTestVerse.Reference
                RadioButtonReference3.Text = Memorize.Item(nTest2 - 1).Reference
                RadioButtonReference4.Text = Memorize.Item(nTest3 - 1).Reference
                RadioButtonReference5.Text = Memorize.Item(nTest4 - 1).Reference
                RadioButtonReference6.Text = Memorize.Item(nTest5 - 1).Reference
            Case 3
                RadioButtonReference1.Text = Memorize.Item(nTest1 - 1).Reference
                RadioButtonReference2.Text = Memorize.Item(nTest2 - 1).Reference
                RadioButtonReference3.Text = MemoryTestVerse.Reference
                RadioButtonReference4.Text = Memorize.Item(nTest3 - 1).Reference
                RadioButtonReference5.Text = Memorize.Item(nTest4 - 1).Reference
                RadioButtonReference6.Text = Memorize.Item(nTest5 - 1).Reference
            Case 4
                RadioButtonReference1.Text = Memorize.Item(nTest1 - 1).Reference
                RadioButtonReference2.Text = Memorize.Item(nTest2 - 1).Reference
                RadioButtonReference3.Text = Memorize.Item(nTest3 - 1).Reference
                RadioButtonReference4.Text = MemoryTestVerse.Reference
                RadioButtonReference5.Text = Memorize.Item(nTest4 - 1).Reference
                RadioButtonReference6.Text = Memorize.Item(nTest5 - 1).Reference
            Case 5
                RadioButtonReference1.Text = Memorize.Item(nTest1 - 1).Reference
                RadioButtonReference2.Text = Memorize.Item(nTest2 - 1).Reference
                RadioButtonReference3.Text = Memorize.Item(nTest3 - 1).Reference
                RadioButtonReference4.Text = Memorize.Item(nTest4 - 1).Reference
                RadioButtonReference5.Text = MemoryTestVerse.Reference
                RadioButtonReference6.Text = Memorize.Item(nTest5 - 1).Reference
            Case 6
                RadioButtonReference1.Text = Memorize.Item(nTest1 - 1).Reference
                RadioButtonReference2.Text = Memorize.Item(nTest2 - 1).Reference
                RadioButtonReference3.Text = Memorize.Item(nTest3 - 1).Reference
                RadioButtonReference4.Text = Memorize.Item(nTest4 - 1).Reference
                RadioButtonReference5.Text = Memorize.Item(nTest5 - 1).Reference
                RadioButtonReference6.Text = MemoryTestVerse.Reference
        End Select
        ' These are cleared only after the new texts are set, so that a tap on any option checks
        ' it and is judged.
        RadioButtonReference1.Checked = False
        RadioButtonReference2.Checked = False
        RadioButtonReference3.Checked = False
        RadioButtonReference4.Checked = False
        RadioButtonReference5.Checked = False
        RadioButtonReference6.Checked = False
        ' Misses are counted per question, so the count restarts with each new verse.
        m_nMissed = 0
    End Sub

End Class
