''' <summary>
''' Runs a first-letter memory drill: a verse picked at random from Memorize is shown in
''' HtmlViewerLetter with its words blanked, and the user taps the letters A to Z in HtmlViewerLink
''' to fill in the words one at a time. BuildLetterTest picks the verse, fills the shared
''' WordOccurrences list, renders the fully blanked text and resets the position and miss counters.
''' The hot-spot handler reads that state on every tap, so BuildLetterTest has to have run before
''' the first tap. A correct tap redraws the verse from the stored original text with one more word
''' shown, and a wrong tap only counts a miss. Showing the last word reports the miss count and
''' starts a new round, and all layout and painting figures are multiplied by g_nResScaler.
''' </summary>
Public Class LetterForm
    ''' <summary>
    ''' Counts the wrong taps made during the current verse. BuildLetterTest sets it back to zero,
    ''' and the closing message reports it.
    ''' </summary>
    Private m_nMissed As Integer
    ''' <summary>
    ''' One-based index of the next word to guess. WordOccurrences is zero-based, which is why every
    ''' read subtracts one. A value greater than the word count means every word has been shown.
    ''' </summary>
    Private m_nWordPosition As Integer
    ''' <summary>
    ''' Verse text as returned by GetMemoryText, still holding its markup and the red and blue
    ''' pseudo-tags. Every redraw starts from this copy, not from text that has already been
    ''' blanked.
    ''' </summary>
    Private m_sMemoryText As String
    ''' <summary>
    ''' Builds the OK button in code because it is not a designer control. Its bounds and icon
    ''' depend on the current scale factor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim pb As New PictureButton
        ' At scaler 1 the button is a 20-pixel square at (218, 2), in the strip above the
        ' separator drawn in Paint. At scaler 2 every figure doubles, giving a 40-pixel square at
        ' (436, 4).
        With pb
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' The larger icon is used whenever scaling is on. The resource names must match the
            ' embedded resources exactly, or GetManifestResourceStream returns Nothing instead of
            ' an image stream.
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            ' The button is not a declared WithEvents field, so a Handles clause cannot be used
            ' and the handler is attached here by hand.
            AddHandler .Click, AddressOf Me.PictureButtonOk_Click
        End With
    End Sub

    ''' <summary>
    ''' Builds the letter keyboard in HtmlViewerLink once, when the form loads. BuildLetterTest
    ''' draws the verse itself into the other viewer.
    ''' </summary>
    Private Sub LetterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim s As New System.Text.StringBuilder(1024)
        s.Append("Tap the first letter of each blank word.<br>")
        ' Codes 65 to 90 are A to Z. Each letter becomes a link whose target is the bare capital
        ' letter, and the tap handler compares that target with the first character of the current
        ' word.
        For i = 65 To 90
            s.Append("&nbsp;<a href=""" & Chr(i) & """" & " name=" & """" & Chr(i) & """" & ">" & Chr(i) & "</a>&nbsp;")
            ' A break after M splits the alphabet into two rows of 13 letters.
            If i = Asc("M") Then s.Append("<br>")
        Next

        HtmlViewerLink.Clear()
        ' The two branches differ only in the basefont size: 1 on VGA and 4 otherwise. The same
        ' style sheet is repeated in every SetText call in this class, so a style change must be
        ' made in each copy.
        If g_bVGA Then
            HtmlViewerLink.SetText("<html>" & _
                                            "<head>" & _
                                                "<style type=""text/css"">" & _
                                                "<!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
                                                "<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" & _
                                                "<!-- .greek {font-size: 150%; color: #0000ff}-->" & _
                                                "<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" & _
                                                "<!-- .latin {font-size: 125%; color: #0000ff}-->" & _
                                                "<!-- .yellow {background: #ffff99}-->" & _
                                                "<!-- .olive {background: #ccff99}-->" & _
                                                "<!-- .green {background: #99ffcc}-->" & _
                                                "<!-- .aqua {background: #99ffff}-->" & _
                                                "<!-- .blue {background: #99ccff}-->" & _
                                                "<!-- .violet {background: #ccccff}-->" & _
                                                "<!-- .plum {background: #ffccff}-->" & _
                                                "<!-- .pink {background: #ffcccc}-->" & _
                                                "<!-- .orange {background: #ffcc99}-->" & _
                                                "<!-- .indent1 {margin-left: .125in}-->" & _
                                                "<!-- .indent2 {margin-left: .25in}-->" & _
                                                "<!-- .indent3 {margin-left: .375in}-->" & _
                                                "<!-- .indent4 {margin-left: .5in}-->" & _
                                                "<!-- .indent5 {margin-left: .625in}-->" & _
                                                "<!-- body {font-size: 8pt}-->" & _
                                                "<!-- p {font-size: 8pt}-->" & _
                                                "<!-- i {font-style: italic; color: #666666}-->" & _
                                                "<!-- sup {vertical-align: super; font-size: 75%}-->" & _
                                                "<!-- table {border: thin solid #999999}-->" & _
                                                "<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" & _
                                                "<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}-->" & _
                                                "</style>" & _
                                            "</head>" & _
                                                "<body link=""#009900"" vlink=""#009900"">" & _
                                                    "<basefont face=""Tahoma"" size=""1"">" & s.ToString & _
                                                "</body>" & _
                                        "</html>")
        Else
            HtmlViewerLink.SetText("<html>" & _
                                            "<head>" & _
                                                "<style type=""text/css"">" & _
                                                "<!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
                                                "<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" & _
                                                "<!-- .greek {font-size: 150%; color: #0000ff}-->" & _
                                                "<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" & _
                                                "<!-- .latin {font-size: 125%; color: #0000ff}-->" & _
                                                "<!-- .yellow {background: #ffff99}-->" & _
                                                "<!-- .olive {background: #ccff99}-->" & _
                                                "<!-- .green {background: #99ffcc}-->" & _
                                                "<!-- .aqua {background: #99ffff}-->" & _
                                                "<!-- .blue {background: #99ccff}-->" & _
                                                "<!-- .violet {background: #ccccff}-->" & _
                                                "<!-- .plum {background: #ffccff}-->" & _
                                                "<!-- .pink {background: #ffcccc}-->" & _
                                                "<!-- .orange {background: #ffcc99}-->" & _
                                                "<!-- .indent1 {margin-left: .125in}-->" & _
                                                "<!-- .indent2 {margin-left: .25in}-->" & _
                                                "<!-- .indent3 {margin-left: .375in}-->" & _
                                                "<!-- .indent4 {margin-left: .5in}-->" & _
                                                "<!-- .indent5 {margin-left: .625in}-->" & _
                                                "<!-- body {font-size: 8pt}-->" & _
                                                "<!-- p {font-size: 8pt}-->" & _
                                                "<!-- i {font-style: italic; color: #666666}-->" & _
                                                "<!-- sup {vertical-align: super; font-size: 75%}-->" & _
                                                "<!-- table {border: thin solid #999999}-->" & _
                                                "<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" & _
                                                "<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}-->" & _
                                                "</style>" & _
                                            "</head>" & _
                                                "<body link=""#009900"" vlink=""#009900"">" & _
                                                    "<basefont face=""Tahoma"" size=""4"">" & s.ToString & _
                                                "</body>" & _
                                        "</html>")
        End If
    End Sub

    ''' <summary>
    ''' Draws the separator under the button strip. At scaler 1 it is a one-pixel line at y 24. At
    ''' other scales a filled rectangle makes the rule thicken with the scale; at scaler 2 it is a
    ''' bar 2 pixels high starting at y 48.
    ''' </summary>
    Private Sub LetterForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Errors while drawing are passed over instead of being raised out of the Paint event.
        On Error Resume Next
        If g_nResScaler = 1 Then
            Dim oPen As New System.Drawing.Pen(System.Drawing.Color.Black)
            e.Graphics.DrawLine(oPen, 0, 24, Me.Width, 24)
            oPen.Dispose()
        Else
            Dim oBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            e.Graphics.FillRectangle(oBrush, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            oBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Fits the verse viewer and the letter panel to the client area, with every margin multiplied
    ''' by the scale factor.
    ''' </summary>
    Private Sub LetterForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' The viewer is 8 scaled pixels narrower than the client area and 96 scaled pixels
        ' shorter. The panel sits 4 scaled pixels from the left and 64 scaled pixels above the
        ' bottom. For example, at scaler 1 with a 240 by 268 client area, the viewer is 232 by 172
        ' and the panel is at (4, 204).
        HtmlViewerLetter.Size = New System.Drawing.Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 96 * g_nResScaler)
        PanelLetter.Location = New System.Drawing.Point(4 * g_nResScaler, Me.ClientSize.Height - 64 * g_nResScaler)
    End Sub

    ''' <summary>
    ''' Handles a tap on a letter link. Data.szTarget carries the link target built in
    ''' LetterForm_Load, which is a single capital letter.
    ''' </summary>
    Private Sub HtmlViewerLink_HotSpotClick1(ByRef Data As Lantaro.Windows.Forms.HTMLData) Handles HtmlViewerLink.HotSpotClick
        On Error Resume Next

        ' Only the first character of the word at zero-based index m_nWordPosition - 1 is compared
        ' with the tapped letter.
        If WordOccurrences(m_nWordPosition - 1).Description.Substring(0, 1) = Data.szTarget Then
            Dim i As Integer

            ' Starts from the original, unblanked text so that words already guessed appear in
            ' full.
            Dim sText As String = m_sMemoryText
            m_nWordPosition += 1
            ' Only the words from the new position to the end are blanked again. With 5 words and
            ' the position moving from 3 to 4, words 4 and 5 (indices 3 and 4) are converted and
            ' words 1 to 3 show as plain text. After the last word the position becomes 6, the
            ' loop does not run, and the whole verse is visible.
            For i = m_nWordPosition To WordOccurrences.Count
                sText = ConvertText(sText, WordOccurrences(i - 1).Description)
            Next
            ' The pseudo-colour tags are swapped for font tags only after ConvertText has run.
            ' This matches the order used in BuildLetterTest, so the conversions work on the same
            ' form of the text.
            sText = sText.Replace("<red>", "<font color=""#ff0000"">")
            sText = sText.Replace("</red>", "</font>")
            sText = sText.Replace("<blue>", "<font color=""#0000ff"">")
            sText = sText.Replace("</blue>", "</font>")

            HtmlViewerLetter.Clear()
            ' A category of (none) leaves out the bold category heading. Otherwise both branches
            ' render the same reference, translation and text.
            If MemoryTestVerse.Category = "(none)" Then
                HtmlViewerLetter.SetText("<html>" & _
"<head><style type=""text/css"">" & _
"<!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
"<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" & _
"<!-- .greek {font-size: 150%; color: #0000ff}-->" & _
"<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" & _
"<!-- .latin {font-size: 125%; color: #0000ff}-->" & _
"<!-- .yellow {background: #ffff99}-->" & _
"<!-- .olive {background: #ccff99}-->" & _
"<!-- .green {background: #99ffcc}-->" & _
"<!-- .aqua {background: #99ffff}-->" & _
"<!-- .blue {background: #99ccff}-->" & _
"<!-- .violet {background: #ccccff}-->" & _
"<!-- .plum {background: #ffccff}-->" & _
"<!-- .pink {background: #ffcccc}-->" & _
"<!-- .orange {background: #ffcc99}-->" & _
"<!-- .indent1 {margin-left: .125in}-->" & _
"<!-- .indent2 {margin-left: .25in}-->" & _
"<!-- .indent3 {margin-left: .375in}-->" & _
"<!-- .indent4 {margin-left: .5in}-->" & _
"<!-- .indent5 {margin-left: .625in}-->" & _
"<!-- body {font-size: 8pt}-->" & _
"<!-- p {font-size: 8pt}-->" & _
"<!-- i {font-style: italic; color: #666666}-->" & _
"<!-- sup {vertical-align: super; font-size: 75%}-->" & _
"<!-- table {border: thin solid #999999}-->" & _
"<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" & _
"<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}-->" & _
"</style></head>" & _
"<body link=""#009900"" vlink=""#009900"">" & _
g_sBaseFont & "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sText & _
"</body>" & _
"</html>")
            Else
                HtmlViewerLetter.SetText("<html>" & _
"<head><style type=""text/css"">" & _
"<!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
"<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" & _
"<!-- .greek {font-size: 150%; color: #0000ff}-->" & _
"<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" & _
"<!-- .latin {font-size: 125%; color: #0000ff}-->" & _
"<!-- .yellow {background: #ffff99}-->" & _
"<!-- .olive {background: #ccff99}-->" & _
"<!-- .green {background: #99ffcc}-->" & _
"<!-- .aqua {background: #99ffff}-->" & _
"<!-- .blue {background: #99ccff}-->" & _
"<!-- .violet {background: #ccccff}-->" & _
"<!-- .plum {background: #ffccff}-->" & _
"<!-- .pink {background: #ffcccc}-->" & _
"<!-- .orange {background: #ffcc99}-->" & _
"<!-- .indent1 {margin-left: .125in}-->" & _
"<!-- .indent2 {margin-left: .25in}-->" & _
"<!-- .indent3 {margin-left: .375in}-->" & _
"<!-- .indent4 {margin-left: .5in}-->" & _
"<!-- .indent5 {margin-left: .625in}-->" & _
"<!-- body {font-size: 8pt}-->" & _
"<!-- p {font-size: 8pt}-->" & _
"<!-- i {font-style: italic; color: #666666}-->" & _
"<!-- sup {vertical-align: super; font-size: 75%}-->" & _
"<!-- table {border: thin solid #999999}-->" & _
"<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" & _
"<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}-->" & _
"</style></head>" & _
"<body link=""#009900"" vlink=""#009900"">" & _
g_sBaseFont & "<b>" & MemoryTestVerse.Category & "</b><br>" & "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sText & _
"</body>" & _
"</html>")
            End If

            ' A position past the word count means the word just shown was the last one in the
            ' verse.
            If m_nWordPosition > WordOccurrences.Count Then

                ' The icon tells a clean run (Information) apart from one with mistakes
                ' (Exclamation).
                If m_nMissed = 0 Then
                    System.Windows.Forms.MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)
                Else
                    System.Windows.Forms.MessageBox.Show("Correct, with " & CStr(m_nMissed) & " mistake(s).", "Pocket e-Sword", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxDefaultButton.Button1)
                End If

                ' Starting a new round replaces the verse and resets both counters. The message
                ' above must therefore run before this call so that it reports this round's miss
                ' count.
                BuildLetterTest()
            End If
        Else
            ' A wrong letter leaves the position and the display unchanged, so the user keeps
            ' trying the same word.
            m_nMissed += 1
        End If
    End Sub

    ''' <summary>
    ''' Resets the captions of FormLetter and FormMemorize, then closes this form with an OK dialog
    ''' result.
    ''' </summary>
    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormLetter.Text = ""
        FormMemorize.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts a round by picking a verse, finding its words, drawing it with every word blanked,
    ''' and resetting the position and miss counters that the tap handler relies on.
    ''' </summary>
    Public Sub BuildLetterTest()
        On Error Resume Next
        Dim i As Integer

        Dim Max As Integer = Memorize.Count
        Dim nVerse As Integer

        ' Randomize seeds the generator from the system timer, so different rounds can land on
        ' different verses.
        Randomize()
        ' Rnd returns a value from 0 up to but not including 1, so Int(Max * Rnd + 1) falls
        ' between 1 and Max. With Max 4 and Rnd 0.9 this gives Int(4.6) = 4, which selects item
        ' index 3.
        nVerse = CInt(Int(Max * Rnd() + 1))
        MemoryTestVerse = Memorize.Item(nVerse - 1)

        ' The text comes from the selected verse's reference and translation, and the same pair is
        ' shown in the heading.
        Dim sMemoryText As String = GetMemoryText(MemoryTestVerse.Reference, MemoryTestVerse.Translation)
        Dim sText As String
        ' The marked-up text is kept for the tap handler's redraws. The stripped copy is what
        ' GetWordOccurrences reads to fill the shared WordOccurrences list.
        m_sMemoryText = sMemoryText
        sText = StripHtmlCodes(sMemoryText)

        GetWordOccurrences(sText)

        Dim oWordClass As WordClass
        ' Every word is converted here, so the first display has all words blanked. The tap
        ' handler repeats this loop, but only from its current position onward.
        For i = 1 To WordOccurrences.Count
            oWordClass = WordOccurrences.Item(i - 1)
            sMemoryText = ConvertText(sMemoryText, oWordClass.Description)
        Next
        ' The colour pseudo-tags are replaced last, after all conversions, in the same order as in
        ' the tap handler.
        sMemoryText = sMemoryText.Replace("<red>", "<font color=""#ff0000"">")
        sMemoryText = sMemoryText.Replace("</red>", "</font>")
        sMemoryText = sMemoryText.Replace("<blue>", "<font color=""#0000ff"">")
        sMemoryText = sMemoryText.Replace("</blue>", "</font>")

        HtmlViewerLetter.Clear()
        ' The same (none) rule as in the tap handler decides whether the bold category heading is
        ' shown.
        If MemoryTestVerse.Category = "(none)" Then
            HtmlViewerLetter.SetText("<html>" & _
"<head><style type=""text/css"">" & _
"<!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
"<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" & _
"<!-- .greek {font-size: 150%; color: #0000ff}-->" & _
"<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" & _
"<!-- .latin {font-size: 125%; color: #0000ff}-->" & _
"<!-- .yellow {background: #ffff99}-->" & _
"<!-- .olive {background: #ccff99}-->" & _
"<!-- .green {background: #99ffcc}-->" & _
"<!-- .aqua {background: #99ffff}-->" & _
"<!-- .blue {background: #99ccff}-->" & _
"<!-- .violet {background: #ccccff}-->" & _
"<!-- .plum {background: #ffccff}-->" & _
"<!-- .pink {background: #ffcccc}-->" & _
"<!-- .orange {background: #ffcc99}-->" & _
"<!-- .indent1 {margin-left: .125in}-->" & _
"<!-- .indent2 {margin-left: .25in}-->" & _
"<!-- .indent3 {margin-left: .375in}-->" & _
"<!-- .indent4 {margin-left: .5in}-->" & _
"<!-- .indent5 {margin-left: .625in}-->" & _
"<!-- body {font-size: 8pt}-->" & _
"<!-- p {font-size: 8pt}-->" & _
"<!-- i {font-style: italic; color: #666666}-->" & _
"<!-- sup {vertical-align: super; font-size: 75%}-->" & _
"<!-- table {border: thin solid #999999}-->" & _
"<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" & _
"<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}-->" & _
"</style></head>" & _
"<body link=""#009900"" vlink=""#009900"">" & _
g_sBaseFont & "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sMemoryText & _
"</body>" & _
"</html>")
        Else
            HtmlViewerLetter.SetText("<html>" & _
"<head><style type=""text/css"">" & _
"<!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
"<!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}-->" & _
"<!-- .greek {font-size: 150%; color: #0000ff}-->" & _
"<!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}-->" & _
"<!-- .latin {font-size: 125%; color: #0000ff}-->" & _
"<!-- .yellow {background: #ffff99}-->" & _
"<!-- .olive {background: #ccff99}-->" & _
"<!-- .green {background: #99ffcc}-->" & _
"<!-- .aqua {background: #99ffff}-->" & _
"<!-- .blue {background: #99ccff}-->" & _
"<!-- .violet {background: #ccccff}-->" & _
"<!-- .plum {background: #ffccff}-->" & _
"<!-- .pink {background: #ffcccc}-->" & _
"<!-- .orange {background: #ffcc99}-->" & _
"<!-- .indent1 {margin-left: .125in}-->" & _
"<!-- .indent2 {margin-left: .25in}-->" & _
"<!-- .indent3 {margin-left: .375in}-->" & _
"<!-- .indent4 {margin-left: .5in}-->" & _
"<!-- .indent5 {margin-left: .625in}-->" & _
"<!-- body {font-size: 8pt}-->" & _
"<!-- p {font-size: 8pt}-->" & _
"<!-- i {font-style: italic; color: #666666}-->" & _
"<!-- sup {vertical-align: super; font-size: 75%}-->" & _
"<!-- table {border: thin solid #999999}-->" & _
"<!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}-->" & _
"<!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}-->" & _
"</style></head>" & _
"<body link=""#009900"" vlink=""#009900"">" & _
g_sBaseFont & "<b>" & MemoryTestVerse.Category & "</b><br>" & "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & sMemoryText & _
"</body>" & _
"</html>")
        End If

        ' The counters are reset after rendering. The next tap then checks against the first word,
        ' with no misses counted.
        m_nWordPosition = 1
        m_nMissed = 0
    End Sub
End Class
