' Runs a word-order memory test on a randomly chosen verse. BuildPositionTest picks the verse,
' lists its words alphabetically and renders the text. The user must then pick the words in the
' order they occur. Each pick in the list box is checked against the next expected position. A
' right pick rebuilds the display from the kept original text with that word no longer passed
' through ConvertText, while a wrong pick only adds to the mistake count. The fields
' m_nWordPosition and m_nMissed carry this progress between picks, so BuildPositionTest must run
' before any pick, and it runs again by itself once the last word is placed.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data.SqlServerCe

Public Class PositionForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Counts wrong picks since the current test was built; BuildPositionTest resets it to zero,
    ''' and it is reported when the last word is placed.
    ''' </summary>
    Private m_nMissed As Integer
    ''' <summary>
    ''' One-based position in WordOccurrences of the next word the user must pick, so it is read at
    ''' index m_nWordPosition - 1; a value above the count means the verse is complete.
    ''' </summary>
    Private m_nWordPosition As Integer
    ''' <summary>
    ''' Holds the verse text as returned by GetMemoryText, before any ConvertText call, so each
    ''' correct pick can rebuild the display from scratch.
    ''' </summary>
    Private m_sMemoryText As String
    ''' <summary>
    ''' Orders WordClass items by Description, ignoring case, so the list box shows the words
    ''' alphabetically rather than in verse order; any item that is not a WordClass makes the casts
    ''' throw.
    ''' </summary>
    Public Class WordSortClass
        Implements IComparer
        Function Compare(ByVal x As Object, ByVal y As Object) As Int32 _
        Implements IComparer.Compare
            Dim word1 As WordClass = CType(x, WordClass)
            Dim word2 As WordClass = CType(y, WordClass)
            Return New CaseInsensitiveComparer().Compare(word1.Description, word2.Description)
        End Function
    End Class

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The OK button is built in code at the right of the header, with every coordinate
        ' multiplied by g_nResScaler; at scaler 2 it sits at (436, 4) and is 40 by 40.
        Dim objPictureButtonOk As PictureButton = New PictureButton
        With objPictureButtonOk
            .Parent = CType(Me, Control)
            .BackColor = .Parent.BackColor
            .Bounds = New Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' The plain icon is used only at scaler 1; any other scaler gets the larger ok32
            ' resource.
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

    End Sub

    ''' <summary>
    ''' Draws the separator under the header at y = 24 times the scaler. At scaler 1 a one-pixel pen
    ''' line is enough; otherwise a filled rectangle g_nResScaler high keeps the line in step with
    ''' the scaled layout, e.g. at scaler 2 a two-pixel band starting at y = 48.
    ''' </summary>
    Private Sub PositionForm_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next
        If g_nResScaler = 1 Then
            Dim objPen As New Pen(Color.Black)
            e.Graphics.DrawLine(objPen, 0, 24, Me.Width, 24)
            objPen.Dispose()
        Else
            Dim objBrush As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(objBrush, 0, 24 * g_nResScaler, Width, g_nResScaler)
            objBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Sizes the viewer to the client width less 8 units and the height less 96 units, and places
    ''' the list box 64 units above the bottom. At scaler 1 with a 240 by 268 client area, the
    ''' viewer is 232 by 172 and the list starts at y = 204.
    ''' </summary>
    Private Sub PositionForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        HtmlViewerPosition.Size = New Size(ClientSize.Width - 8 * g_nResScaler, ClientSize.Height - 96 * g_nResScaler)
        ListBoxPosition.Location = New Point(4 * g_nResScaler, ClientSize.Height - 64 * g_nResScaler)
    End Sub

    ''' <summary>
    ''' Checks a pick against the word at the current position. Matching is by Description text, so
    ''' when a word occurs twice, either list entry is accepted for either occurrence.
    ''' </summary>
    Private Sub ListBoxPosition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxPosition.SelectedIndexChanged
        On Error Resume Next
        Dim i As Integer
        Dim Temp As String

        Dim objWord As WordClass = CType(ListBoxPosition.SelectedItem, WordClass)
        ' When nothing is selected, the event is ignored without counting a mistake.
        If objWord Is Nothing Then Exit Sub

        If WordOccurrences(m_nWordPosition - 1).Description = objWord.Description Then
            Temp = m_sMemoryText
            ' Advancing first means the loop below applies ConvertText only to words after the one
            ' just placed. For the words In, the, beginning, a correct pick of In moves the
            ' position to 2, so only the and beginning are converted, while In stays as it is in
            ' m_sMemoryText.
            m_nWordPosition = m_nWordPosition + 1
            For i = m_nWordPosition To WordOccurrences.Count
                Temp = ConvertText(Temp, WordOccurrences(i - 1).Description)
            Next
            ' Turns the red and blue markers in the verse text into font tags the HTML viewer can
            ' render; BuildPositionTest does the same mapping.
            Temp = Temp.Replace("<red>", "<font color=""#ff0000"">")
            Temp = Temp.Replace("</red>", "</font>")
            Temp = Temp.Replace("<blue>", "<font color=""#0000ff"">")
            Temp = Temp.Replace("</blue>", "</font>")
            HtmlViewerPosition.Clear()
            ' A category of (none) leaves out the bold category line; otherwise the category heads
            ' the reference and translation.
            If MemoryTestVerse.Category = "(none)" Then
                HtmlViewerPosition.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & Temp & "</body></html>")
            Else
                HtmlViewerPosition.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & Temp & "</body></html>")
            End If
            ' Removes the placed entry from the list, so only unplaced words remain to choose
            ' from.
            ListBoxPosition.Items.Remove(objWord)
            ' Mono keeps the list scrolled past a removed word, with no scroll bar left to bring
            ' the first words back, so the list starts again from its top.
            ListBoxPosition.TopIndex = 0
            ' A position past the count means every word has been placed. The result is shown, and
            ' a new verse is drawn, which also resets both counters.
            If m_nWordPosition > WordOccurrences.Count() Then
                If m_nMissed = 0 Then
                    MessageBox.Show("Correct, no mistakes!", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    MessageBox.Show("Correct, with " & m_nMissed & " mistake(s).", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                BuildPositionTest()
            End If
        Else
            ' A wrong pick leaves the position and the display unchanged and only counts against
            ' the score.
            m_nMissed = m_nMissed + 1
        End If
    End Sub

    ''' <summary>
    ''' Clears FormPosition's caption, restores FormMemorize's caption to the program name, and
    ''' closes this form with an OK result.
    ''' </summary>
    Private Sub PictureButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FormPosition.Text = ""
        FormMemorize.Text = "Pocket e-Sword"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Starts a fresh test: it chooses a verse, fills the list, renders the text with every word
    ''' converted, and then sets the position and mistake counters back to their start.
    ''' </summary>
    Public Sub BuildPositionTest()
        Dim i As Integer
        Dim max As Integer
        Dim nRandom As Integer
        Dim Temp As String
        Dim myList As New ArrayList()
        Dim myWordSort As Object = New WordSortClass()

        ' From here on, a failing statement is skipped and execution continues with the next one,
        ' so a failing lookup leaves the form partly filled rather than throwing.
        On Error Resume Next

        ' The list is hidden and disabled while it is cleared, and Description is set as the
        ' display member so each WordClass item shows its word.
        With ListBoxPosition
            .Visible = False
            .Enabled = False
            .Items.Clear()
            .DisplayMember = "Description"
            .Enabled = True
            .Visible = True
        End With

        max = Memorize.Count()

        Randomize()
        ' Rnd returns a value in [0, 1). With 5 memorized verses, 5 * Rnd + 1 lies in [1, 6) and
        ' Int gives 1 to 5; subtracting one then yields a zero-based index.
        nRandom = CInt(Int(max * Rnd() + 1))
        MemoryTestVerse = Memorize(nRandom - 1)

        Temp = GetMemoryText(MemoryTestVerse.Reference, MemoryTestVerse.Translation)
        ' The unconverted text is kept for rebuilding the display on each correct pick, while the
        ' tag-stripped copy is what gets split into words.
        m_sMemoryText = Temp
        Dim InputString As String = StripHtmlCodes(Temp)
        GetWordOccurrences(InputString)
        ' Every occurrence is run through ConvertText here, since none has been placed yet, and
        ' each is collected for the sorted list.
        For i = 1 To WordOccurrences.Count()
            Dim objWord As WordClass = WordOccurrences(i - 1)
            myList.Add(objWord)
            Temp = ConvertText(Temp, objWord.Description)
        Next
        ' Sorting before adding means the list order gives no hint of verse order.
        myList.Sort(CType(myWordSort, IComparer))
        For Each objWord As WordClass In myList
            ListBoxPosition.Items.Add(objWord)
        Next

        Temp = Temp.Replace("<red>", "<font color=""#ff0000"">")
        Temp = Temp.Replace("</red>", "</font>")
        Temp = Temp.Replace("<blue>", "<font color=""#0000ff"">")
        Temp = Temp.Replace("</blue>", "</font>")
        HtmlViewerPosition.Clear()
        If MemoryTestVerse.Category = "(none)" Then
            HtmlViewerPosition.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & "<font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & Temp & "</body></html>")
        Else
            HtmlViewerPosition.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & "<b>" & MemoryTestVerse.Category & "</b><br><font color=" & """" & "#009999" & """" & ">" & MemoryTestVerse.Reference & " " & MemoryTestVerse.Translation & "</font><br>" & Temp & "</body></html>")
        End If
        With ListBoxPosition
            .Enabled = True
            .Visible = True
        End With
        ' Position 1 expects the first word of WordOccurrences.
        m_nWordPosition = 1
        m_nMissed = 0
    End Sub
End Class
