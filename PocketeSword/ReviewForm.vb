''' <summary>
''' Lets the user step through the memory verses in the Memorize list as formatted HTML pages,
''' wrapping at both ends. LoadReviewVerse holds a 1-based position in m_nCurrentVerse, copies the
''' chosen entry into the shared MemoryTestVerse, fetches its text with GetMemoryText and renders a
''' styled page. The Previous and Next buttons and the left and right hotkeys all call
''' LoadReviewVerse, while the up and down hotkeys page the viewer. Hotkeys are registered through a
''' MessageWin on Activated and released on Deactivate, so they act only while this form is active.
''' </summary>
Public Class ReviewForm

    ''' <summary>
    ''' Raises the arrow-key events wired below once RegisterHotKeys has run.
    ''' </summary>
    Private HotKeyHandler As New MessageWin

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'just adds ending to allow us to sneack in the HotKey handler
        AddHandler HotKeyHandler.LeftKeyPress, AddressOf LeftKeyPress
        ' Right and left step to the next and previous verse; up and down scroll the current page.
        AddHandler HotKeyHandler.RightKeyPress, AddressOf RightKeyPress
        AddHandler HotKeyHandler.UpKeyPress, AddressOf UpKeyPress
        AddHandler HotKeyHandler.DownKeyPress, AddressOf DownKeyPress

        ' This form has only an OK button, placed where ResourceForm puts its OK.
        Dim PictureButtonOk As New PictureButton
        With PictureButtonOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With
    End Sub

    Private Sub ReviewForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next
        ' Paired with Deactivate below, so the keys are held only while this form is in front and
        ' are free for other forms otherwise.
        HotKeyHandler.RegisterHotKeys()
    End Sub

    Private Sub ReviewForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        On Error Resume Next
        HotKeyHandler.UnregisterHotKeys()
    End Sub


    Private Sub ReviewForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next
        ' Same separator as the other dialogs: a 1-pixel line at scale 1, otherwise a band
        ' g_nResScaler thick.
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

    Private Sub ReviewForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        With HtmlViewerReview
            ' Leaves 56 units of height: the 24-unit top band plus the bottom row where the
            ' buttons sit. With scaler 1 and a 240x294 client, the viewer becomes 232x238 and the
            ' buttons sit at y=270.
            .Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 56 * g_nResScaler)
        End With
        With ButtonPrevious
            .Location = New Point(4 * g_nResScaler, Me.ClientSize.Height - 24 * g_nResScaler)
        End With
        With ButtonNext
            .Location = New Point(122 * g_nResScaler, Me.ClientSize.Height - 24 * g_nResScaler)
        End With
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        LoadReviewVerse()
    End Sub

    Private Sub ButtonPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrevious.Click
        LoadReviewVerse(False)
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Clears this form's caption and restores the FormMemorize caption before closing.
        FormReview.Text = ""
        FormMemorize.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' 1-based position in Memorize; it starts at 0, so the first forward call shows verse 1 and
    ''' the first backward call wraps to the last.
    ''' </summary>
    Private m_nCurrentVerse As Integer
    Public Sub LoadReviewVerse(Optional ByVal bNext As Boolean = True)
        On Error Resume Next
        If bNext Then
            m_nCurrentVerse = m_nCurrentVerse + 1
            ' Wraps forward; with 3 verses, Next from verse 3 returns to verse 1.
            If m_nCurrentVerse > Memorize.Count Then
                m_nCurrentVerse = 1
            End If
        Else
            m_nCurrentVerse = m_nCurrentVerse - 1
            ' Wraps backward; from verse 1, or from the initial 0, it jumps to Memorize.Count.
            If m_nCurrentVerse < 1 Then
                m_nCurrentVerse = Memorize.Count
            End If
        End If
        ' Subtracts 1 because Item is indexed from 0 here while the counter runs from 1. The
        ' shared MemoryTestVerse is left pointing at the verse on screen.
        MemoryTestVerse = Memorize.Item(m_nCurrentVerse - 1)
        Dim sText As String = GetMemoryText(MemoryTestVerse.Reference, MemoryTestVerse.Translation)
        ' Turns the text's own red and blue markers into HTML font tags; both closing markers
        ' become a plain font close tag.
        sText = sText.Replace("<red>", "<font color=" & Chr(34) & "#ff0000" & Chr(34) & ">")
        sText = sText.Replace("</red>", "</font>")
        sText = sText.Replace("<blue>", "<font color=" & Chr(34) & "#0000ff" & Chr(34) & ">")
        sText = sText.Replace("</blue>", "</font>")
        With HtmlViewerReview
            ' Clears the old page before setting the new one.
            .Clear()
            ' A category of "(none)" shows just the reference and translation; any other category
            ' adds a bold heading above them.
            If MemoryTestVerse.Category = "(none)" Then
                .SetText("<html><head><style type=" & Chr(34) & "text/css" & Chr(34) & "><!-- .title {text-align: center; font-weight: bold; color: #009999}-->" _
                & "<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" _
                & "<!-- .greek {font-size: 150%; color: #0000ff}-->" _
                & "<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" _
                & "<!-- .latin {font-size: 125%; color: #0000ff}-->" _
                & "<!-- .yellow {background: #ffff99}-->" _
                & "<!-- .olive {background: #ccff99}-->" _
                & "<!-- .green {background: #99ffcc}-->" _
                & "<!-- .aqua {background: #99ffff}-->" _
                & "<!-- .blue {background: #99ccff}-->" _
                & "<!-- .violet {background: #ccccff}-->" _
                & "<!-- .plum {background: #ffccff}-->" _
                & "<!-- .pink {background: #ffcccc}-->" _
                & "<!-- .orange {background: #ffcc99}-->" _
                & "<!-- .indent1 {margin-left: .125in}-->" _
                & "<!-- .indent2 {margin-left: .25in}-->" _
                & "<!-- .indent3 {margin-left: .375in}-->" _
                & "<!-- .indent4 {margin-left: .5in}-->" _
                & "<!-- .indent5 {margin-left: .625in}-->" _
                & "<!-- body {font-size: 8pt}-->" _
                & "<!-- p {font-size: 8pt}-->" _
                & "<!-- i {font-style: italic; color: #666666}-->" _
                & "<!-- sup {vertical-align: super; font-size: 75%}-->" _
                & "<!-- table {border: thin solid #999999}-->" _
                & "<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" _
                & "<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=" & Chr(34) & "#009900" & Chr(34) & " vlink=" & Chr(34) & "#009900" & Chr(34) & ">" _
                & g_sBaseFont & "<font color=" & Chr(34) & "#009999" & Chr(34) & ">" & _
                MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sText & "</body></html>")
            Else
                ' Same stylesheet as above, with the category in bold before the reference line.
                .SetText("<html><head><style type=" & Chr(34) & "text/css" & Chr(34) & "><!-- .title {text-align: center; font-weight: bold; color: #009999}-->" _
                & "<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" _
                & "<!-- .greek {font-size: 150%; color: #0000ff}-->" _
                & "<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" _
                & "<!-- .latin {font-size: 125%; color: #0000ff}-->" _
                & "<!-- .yellow {background: #ffff99}-->" _
                & "<!-- .olive {background: #ccff99}-->" _
                & "<!-- .green {background: #99ffcc}-->" _
                & "<!-- .aqua {background: #99ffff}-->" _
                & "<!-- .blue {background: #99ccff}-->" _
                & "<!-- .violet {background: #ccccff}-->" _
                & "<!-- .plum {background: #ffccff}-->" _
                & "<!-- .pink {background: #ffcccc}-->" _
                & "<!-- .orange {background: #ffcc99}-->" _
                & "<!-- .indent1 {margin-left: .125in}-->" _
                & "<!-- .indent2 {margin-left: .25in}-->" _
                & "<!-- .indent3 {margin-left: .375in}-->" _
                & "<!-- .indent4 {margin-left: .5in}-->" _
                & "<!-- .indent5 {margin-left: .625in}-->" _
                & "<!-- body {font-size: 8pt}-->" _
                & "<!-- p {font-size: 8pt}-->" _
                & "<!-- i {font-style: italic; color: #666666}-->" _
                & "<!-- sup {vertical-align: super; font-size: 75%}-->" _
                & "<!-- table {border: thin solid #999999}-->" _
                & "<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" _
                & "<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=" & Chr(34) & "#009900" & Chr(34) & " vlink=" & Chr(34) & "#009900" & Chr(34) & ">" _
                & g_sBaseFont & "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & Chr(34) & "#009999" & Chr(34) & ">" & _
                MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sText & "</body></html>")
            End If
        End With
    End Sub

    Private Sub DownKeyPress(ByVal sender As System.Object, ByVal e As EventArgs)
        On Error Resume Next
        ' Scrolls the current verse page down without changing verse.
        HtmlViewerReview.PageDown()
    End Sub

    Private Sub LeftKeyPress(ByVal sender As System.Object, ByVal e As EventArgs)
        On Error Resume Next
        ' The left key goes to the previous verse, the same as the Previous button.
        LoadReviewVerse(False)
    End Sub

    Private Sub RightKeyPress(ByVal sender As System.Object, ByVal e As EventArgs)
        On Error Resume Next
        ' The right key goes to the next verse, the same as the Next button.
        LoadReviewVerse()
    End Sub

    Private Sub UpKeyPress(ByVal sender As System.Object, ByVal e As EventArgs)
        On Error Resume Next
        ' Scrolls the current verse page up.
        HtmlViewerReview.PageUp()
    End Sub
End Class
