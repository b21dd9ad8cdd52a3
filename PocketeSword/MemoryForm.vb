' Edits a single memory-verse entry. The user types a scripture reference and picks a translation,
' category, start date and frequency, then sees an HTML preview of the verse text. The constructor
' builds the header Cancel/OK picture buttons, the date picker and the fixed frequency and
' category lists, all sized by g_nResScaler. Changing the reference, translation or category
' rebuilds the preview from GetMemoryText, and choosing a stored entry in ComboBoxMemoryVerses
' first loads its fields. FillMemoryBiblesComboBox and FillMemoryVersesComboBox are public for
' filling the lists, and whether ComboBoxMemoryVerses is visible switches the layout and the OK
' handler between adding a new entry and editing an existing one.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class MemoryForm

	Public Sub New()
		MyBase.New()
		' Errors are suppressed for the rest of the constructor, so a failing step such as a
		' missing icon resource leaves that piece unset and the form still opens.
		On Error Resume Next
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		' The two buttons are created here in code and the form keeps no field for them; they are
		' reached only through the Click handlers wired below.
		Dim objPictureButtonCancel As New PictureButton
		Dim objPictureButtonOk As New PictureButton
		
        ' DateTimePickerMemory is assigned a new custom picker after InitializeComponent, so the
        ' instance parented and configured below is the one the form uses.
        DateTimePickerMemory = New DateTimePickerControl.DateTimePicker

        With objPictureButtonCancel
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Every coordinate is multiplied by g_nResScaler, so at a scaler of 2 this button sits
            ' at (396, 4) and is 40 by 40; the two buttons sit side by side at the right end of
            ' the header strip that MemoryForm_Paint underlines.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' A scaler of exactly 1 loads the plain icon from the embedded resources, and any
            ' other value loads the "32" variant of the same icon.
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            ' AddHandler is needed because these buttons are local objects, not WithEvents fields,
            ' so no Handles clause can reach them.
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With
		
        With objPictureButtonOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        ' The picker is placed below the header and uses the custom format, so dates show as full
        ' month name, day and four-digit year.
        With DateTimePickerMemory
            .Parent = Me
            .Bounds = New Rectangle(104 * g_nResScaler, 100 * g_nResScaler, 132 * g_nResScaler, 20 * g_nResScaler)
            .CustomFormat = "MMMM d, yyyy"
            .Format = DateTimePickerControl.DateTimePickerFormat.Custom
        End With

		' The order of these items matters: ComboBoxMemoryVerses_SelectedIndexChanged selects
		' index Frequency - 1, so a stored Frequency of 1 is Daily, 2 Weekly, 3 Monthly, 4
		' Randomly and 5 Memorized.
		With ComboBoxFrequency
			.Items.Add("Daily")
			.Items.Add("Weekly")
			.Items.Add("Monthly")
			.Items.Add("Randomly")
			.Items.Add("Memorized")
		End With
		
		' The first entry, "(none)", is the exact text every preview builder tests for to leave
		' out the bold category heading, so its spelling must stay in step with those checks.
		With ComboBoxCategory
            .Items.Add("(none)")
            .Items.Add("Adoption")
            .Items.Add("Assurance")
            .Items.Add("Atonement")
            .Items.Add("Baptism")
            .Items.Add("Character")
            .Items.Add("Children")
            .Items.Add("Christ")
            .Items.Add("Church")
            .Items.Add("Compassion")
            .Items.Add("Comfort")
            .Items.Add("Conduct")
            .Items.Add("Contentment")
            .Items.Add("Creation")
            .Items.Add("Death")
            .Items.Add("Diligence")
            .Items.Add("Doctrine")
            .Items.Add("Edification")
            .Items.Add("Election")
            .Items.Add("Exhortation")
            .Items.Add("Faith")
            .Items.Add("Faithfulness")
            .Items.Add("Fasting")
            .Items.Add("Fear")
            .Items.Add("Fellowship")
            .Items.Add("Forgiveness")
            .Items.Add("Friendship")
            .Items.Add("Gentleness")
            .Items.Add("God")
            .Items.Add("Godliness")
            .Items.Add("Goodness")
            .Items.Add("Gospel")
            .Items.Add("Guidance")
            .Items.Add("Grace")
            .Items.Add("Heaven")
            .Items.Add("Hell")
            .Items.Add("Holiness")
            .Items.Add("Holy Spirit")
            .Items.Add("Honor")
            .Items.Add("Hope")
            .Items.Add("Hospitality")
            .Items.Add("Humility")
            .Items.Add("Husbands")
            .Items.Add("Joy")
            .Items.Add("Judgment")
            .Items.Add("Justice")
            .Items.Add("Justification")
            .Items.Add("Kindness")
            .Items.Add("Knowledge")
            .Items.Add("Liberality")
            .Items.Add("Liberty")
            .Items.Add("Life")
            .Items.Add("Longsuffering")
            .Items.Add("Love")
            .Items.Add("Marriage")
            .Items.Add("Meekness")
            .Items.Add("Mercy")
            .Items.Add("Miracles")
            .Items.Add("Money")
            .Items.Add("Obedience")
            .Items.Add("Parents")
            .Items.Add("Patience")
            .Items.Add("Peace")
            .Items.Add("Perseverance")
            .Items.Add("Praise")
            .Items.Add("Prayer")
            .Items.Add("Predestination")
            .Items.Add("Promises")
            .Items.Add("Prophecy")
            .Items.Add("Protection")
            .Items.Add("Purity")
            .Items.Add("Redemption")
            .Items.Add("Repentance")
            .Items.Add("Resurrection")
            .Items.Add("Righteousness")
            .Items.Add("Salvation")
            .Items.Add("Sanctification")
            .Items.Add("Scriptures")
            .Items.Add("Self-Control")
            .Items.Add("Sin")
            .Items.Add("Sincerity")
            .Items.Add("Sobriety")
            .Items.Add("Stewardship")
            .Items.Add("Supplication")
            .Items.Add("Temptation")
            .Items.Add("Thanksgiving")
            .Items.Add("Trials")
            .Items.Add("Tribulation")
            .Items.Add("Trinity")
            .Items.Add("Truth")
            .Items.Add("Victory")
            .Items.Add("Wisdom")
            .Items.Add("Wives")
            .Items.Add("Worship")
		End With
End Sub

	Private Sub MemoryForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		
		On Error Resume Next
		' Underlines the header strip at y = 24 scaled. At scaler 1 a one-pixel pen line is
		' enough. At higher scales a filled rectangle as tall as the scaler keeps the line
		' proportionally thick, e.g. at 2 it covers rows 48 and 49 across the full width.
		If g_nResScaler = 1 Then
			Dim penLine As New Pen(Color.Black)
			e.Graphics.DrawLine(penLine, 0, 24, Width, 24)
			penLine.Dispose()
		Else
            Dim brushLine As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Width, g_nResScaler)
            brushLine.Dispose()
		End If
	End Sub

	''' <summary>
	''' Also handles VisibleChanged, so the preview is laid out again when the form is shown, not
	''' only when its size changes.
	''' </summary>
	Private Sub MemoryForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize, MyBase.VisibleChanged
		
		On Error Resume Next
		
		' In edit mode the verse list takes a 22-unit row at the bottom, so the preview gives up
		' 24 more units. At scaler 1 with a client height of 320, the preview is 144 tall and the
		' list starts at y 296; without the list the preview is 168 tall.
		If ComboBoxMemoryVerses.Visible Then
            HtmlViewerPreview.Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 176 * g_nResScaler)
            ComboBoxMemoryVerses.Bounds = New Rectangle(4, Me.ClientSize.Height - 24 * g_nResScaler, Me.ClientSize.Width - 8 * g_nResScaler, 22 * g_nResScaler)
		Else
            HtmlViewerPreview.Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - 152 * g_nResScaler)
		End If
		
	End Sub

	''' <summary>
	''' Rebuilds the preview for the current reference and translation, adding the newly chosen
	''' category as a heading.
	''' </summary>
	Private Sub ComboBoxCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCategory.SelectedIndexChanged
		
		On Error Resume Next
		
		Dim _sMemory As String
		
		' The text is fetched with whatever TextBoxVerse and ComboBoxTranslation hold right now,
		' including an unvalidated reference.
		_sMemory = GetMemoryText(TextBoxVerse.Text, ComboBoxTranslation.Text)
		' Turns the <red> and <blue> markup in the returned text into font tags the HTML viewer
		' can render; both closing tags become </font>.
		_sMemory = _sMemory.Replace("<red>", "<font color=""#ff0000"">")
		_sMemory = _sMemory.Replace("</red>", "</font>")
		_sMemory = _sMemory.Replace("<blue>", "<font color=""#0000ff"">")
		_sMemory = _sMemory.Replace("</blue>", "</font>")
		
		HtmlViewerPreview.Clear()
		
		' With "(none)" the document starts with the teal reference-and-translation line.
		' Otherwise the category name is shown in bold above that line. The style sheet,
		' g_sBaseFont and verse text are identical in both branches.
		If ComboBoxCategory.Text = "(none)" Then
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<font color=" & """" & "#009999" & """" & ">" & TextBoxVerse.Text & " " & ComboBoxTranslation.Text & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        Else
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<b>" & ComboBoxCategory.Text & "</b>" & "<br>" & _
                          "<font color=" & """" & "#009999" & """" & ">" & TextBoxVerse.Text & " " & ComboBoxTranslation.Text & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
		End If
		
	End Sub

	''' <summary>
	''' Loads the chosen stored entry into every field and previews it. The preview is built from
	''' the MemoryClass item's own values rather than from the controls just assigned.
	''' </summary>
	Private Sub ComboBoxMemoryVerses_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxMemoryVerses.SelectedIndexChanged
		
		On Error Resume Next
		
		Dim _objMemory As MemoryClass
		Dim _sMemory As String
		
		_objMemory = ComboBoxMemoryVerses.SelectedItem
		TextBoxVerse.Text = _objMemory.Reference
		ComboBoxTranslation.Text = _objMemory.Translation
		ComboBoxCategory.Text = _objMemory.Category
		DateTimePickerMemory.Value = _objMemory.Start
		' Stored Frequency is one-based while the list index is zero-based; a Frequency of 3
		' selects Monthly.
		ComboBoxFrequency.SelectedIndex = _objMemory.Frequency - 1
		
		_sMemory = GetMemoryText(_objMemory.Reference, _objMemory.Translation)
		_sMemory = _sMemory.Replace("<red>", "<font color=""#ff0000"">")
		_sMemory = _sMemory.Replace("</red>", "</font>")
		_sMemory = _sMemory.Replace("<blue>", "<font color=""#0000ff"">")
		_sMemory = _sMemory.Replace("</blue>", "</font>")
		
		HtmlViewerPreview.Clear()
		
		' This branch tests the stored Category rather than ComboBoxCategory.Text, with the same
		' "(none)" rule as the other preview builders.
		If _objMemory.Category = "(none)" Then
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<font color=" & """" & "#009999" & """" & ">" & _objMemory.Reference & " " & _objMemory.Translation & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        Else
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<b>" & _objMemory.Category & "</b>" & "<br>" & _
                          "<font color=" & """" & "#009999" & """" & ">" & _objMemory.Reference & " " & _objMemory.Translation & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        End If
		
	End Sub

	''' <summary>
	''' Besides rebuilding the preview, this writes the chosen translation text into the global
	''' g_sBibleKey, so changing the selection here changes that shared value.
	''' </summary>
	Private Sub ComboBoxTranslation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxTranslation.SelectedIndexChanged
		
		On Error Resume Next
		
		Dim _sMemory As String
		
		g_sBibleKey = ComboBoxTranslation.Text
		_sMemory = GetMemoryText(TextBoxVerse.Text, ComboBoxTranslation.Text)
		_sMemory = _sMemory.Replace("<red>", "<font color=""#ff0000"">")
		_sMemory = _sMemory.Replace("</red>", "</font>")
		_sMemory = _sMemory.Replace("<blue>", "<font color=""#0000ff"">")
		_sMemory = _sMemory.Replace("</blue>", "</font>")
		
		HtmlViewerPreview.Clear()
		
		' Same two-branch document as the category handler; only the trigger differs.
		If ComboBoxCategory.Text = "(none)" Then
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<font color=" & """" & "#009999" & """" & ">" & TextBoxVerse.Text & " " & ComboBoxTranslation.Text & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        Else
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<b>" & ComboBoxCategory.Text & "</b>" & "<br>" & _
                          "<font color=" & """" & "#009999" & """" & ">" & TextBoxVerse.Text & " " & ComboBoxTranslation.Text & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        End If
		
	End Sub

	''' <summary>
	''' Leaves without saving. The captions of FormMemory and FormMemorize are reset the same way as
	''' on OK, and the caller sees DialogResult.Cancel.
	''' </summary>
	Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		
		On Error Resume Next
		
		FormMemory.Text = ""
		FormMemorize.Text = "Pocket e-Sword"
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()

	End Sub

	''' <summary>
	''' Validates the fields and closes with DialogResult.OK. Apart from the delete case, this
	''' handler stores nothing itself; the values stay in the form's controls.
	''' </summary>
	Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		
		On Error Resume Next
		
		Dim _objMemory As MemoryClass
		
		' An empty reference means different things by mode. When adding (list hidden) it is an
		' error. When editing (list shown) it offers to delete the selected entry.
		If TextBoxVerse.Text.Length = 0 Then
			If Not ComboBoxMemoryVerses.Visible Then
                MessageBox.Show("Please enter a reference for the Memory Verse.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                TextBoxVerse.Focus()
                Exit Sub
			Else
                ' The default button is No (Button2). A confirmed delete calls DeleteMemoryVerse
                ' with the selected item's ID, then falls through to close with OK.
                If MessageBox.Show("Are you sure you want to delete this Memory Verse?", "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    _objMemory = ComboBoxMemoryVerses.SelectedItem
                    DeleteMemoryVerse(_objMemory.ID)
                Else
                    MessageBox.Show("Please enter a reference for the Memory Verse.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TextBoxVerse.Focus()
                    Exit Sub
                End If
			End If
		Else
			' Each list must have a real selection, and SelectedIndex -1 means none. Translation,
			' category and frequency are checked in that order; the first missing one is reported
			' and focused before returning.
			If ComboBoxTranslation.SelectedIndex = -1 Then
                MessageBox.Show("Please enter a translation for the Memory Verse.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ComboBoxTranslation.Focus()
                Exit Sub
			End If
			
            If ComboBoxCategory.SelectedIndex = -1 Then
                MessageBox.Show("Please select the Memory Verse category.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ComboBoxCategory.Focus()
                Exit Sub
            End If
			
            If ComboBoxFrequency.SelectedIndex = -1 Then
                MessageBox.Show("Please select the Memory Verse frequency.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ComboBoxFrequency.Focus()
                Exit Sub
            End If
		End If
		
		' Reached only after successful validation or a confirmed delete.
		FormMemory.Text = ""
		FormMemorize.Text = "Pocket e-Sword"
		DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
	End Sub

	Private Sub TextBoxVerse_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxVerse.GotFocus
		
		On Error Resume Next
		
		' Entering the reference box swaps in MainMenuSIP and shows the soft input panel. The
		' global g_bDisplaySIP records that it is up, and TextBoxVerse_LostFocus undoes all of
		' this.
		Menu = MainMenuSIP
		g_bDisplaySIP = True
		DisplaySIP(g_bDisplaySIP)
		InputPanel1.Enabled = True
	End Sub

	''' <summary>
	''' Normalises and validates the typed reference when focus leaves the box, then refreshes the
	''' preview. A verse range is allowed only within one chapter, and both its start and its end
	''' verse are validated.
	''' </summary>
	Private Sub TextBoxVerse_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxVerse.LostFocus
		
		On Error Resume Next
		
		Dim _sReference As String
		Dim _sAdditionalVerses As String
		Dim _nDash As Integer
		
		_sAdditionalVerses = ""
		_sReference = TextBoxVerse.Text.Trim
		' Nothing typed: jump straight to hiding the input panel and leave the preview as it was.
		If Len(_sReference) = 0 Then GoTo LetsGoBabyHeadToTheDoor
		
		' For "John 3:16-18" InStr returns 10, the one-based position of the dash.
		_nDash = InStr(1, _sReference, "-")
		If _nDash > 0 Then
			' The search starts at the dash, so only a colon after it, as in "John 3:16-4:2",
			' counts as crossing chapters. This path hides the input panel without refocusing the
			' box.
			If InStr(_nDash, _sReference, ":") > 0 Then
                MessageBox.Show("Scripture references are limited to verses within a single chapter.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
				GoTo LetsGoBabyHeadToTheDoor
			Else
				' The dash stays with the tail. For the 12-character "John 3:16-18", Right by 12 -
				' 9 gives "-18" and Left by 9 gives "John 3:16".
				_sAdditionalVerses = VB.Right(_sReference, _sReference.Length - (_nDash - 1))
				_sAdditionalVerses = _sAdditionalVerses.Trim
				_sReference = VB.Left(_sReference, _nDash - 1)
			End If
		End If
		
        ' Only the start reference goes through FixReference; the tail is appended unchanged
        ' later.
        _sReference = FixReference(_sReference)
		
		' On an invalid reference focus returns to the box, and the sub exits before the label, so
		' the input panel and menu stay up for correction.
		If ValidateReference(_sReference) = ReferenceType.Invalid Then
			MessageBox.Show("Invalid reference: " & TextBoxVerse.Text, "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
			TextBoxVerse.Focus()
			Exit Sub
		Else
			If _sAdditionalVerses.Length > 0 Then
				' Builds the end verse from the book and chapter up to and including the colon,
				' plus the tail without its dash. For a start of "John 3:16" and tail "-18", "John
				' 3:" & "18" gives "John 3:18".
				If ValidateReference(VB.Left(_sReference, InStr(_sReference, ":")) & VB.Right(_sAdditionalVerses, _sAdditionalVerses.Length - 1)) = ReferenceType.Invalid Then
                    MessageBox.Show("Invalid reference: " & TextBoxVerse.Text, "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TextBoxVerse.Focus()
                    Exit Sub
				End If
			End If
		End If
		
		' The box is rewritten as the normalised start plus the original tail, e.g. "John
		' 3:16-18", and that combined text is what GetMemoryText then receives.
		If _sAdditionalVerses.Length > 0 Then
            TextBoxVerse.Text = _sReference & _sAdditionalVerses
		Else
            TextBoxVerse.Text = _sReference
		End If
		
		Dim _sMemory As String
		
		_sMemory = GetMemoryText(TextBoxVerse.Text, ComboBoxTranslation.Text)
		_sMemory = _sMemory.Replace("<red>", "<font color=""#ff0000"">")
		_sMemory = _sMemory.Replace("</red>", "</font>")
		_sMemory = _sMemory.Replace("<blue>", "<font color=""#0000ff"">")
		_sMemory = _sMemory.Replace("</blue>", "</font>")
		
		HtmlViewerPreview.Clear()
		
        ' Same two-branch document as the other preview builders, driven by the current
        ' ComboBoxCategory text.
        If ComboBoxCategory.Text = "(none)" Then
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<font color=" & """" & "#009999" & """" & ">" & TextBoxVerse.Text & " " & ComboBoxTranslation.Text & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        Else
            HtmlViewerPreview.SetText("<html>" & _
                          "<head>" & _
                          "<style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style>" & _
                          "</head>" & _
                          "<body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & _
                          "<b>" & ComboBoxCategory.Text & "</b>" & "<br>" & _
                          "<font color=" & """" & "#009999" & """" & ">" & TextBoxVerse.Text & " " & ComboBoxTranslation.Text & "</font>" & _
                          "<br>" & _
                          _sMemory & _
                          "</body>" & _
                          "</html>")
        End If
' Shared exit for the empty, cross-chapter and successful paths. When g_bDisplaySIP is already
' False, nothing is undone.
LetsGoBabyHeadToTheDoor: 
		If g_bDisplaySIP = False Then Exit Sub
		
		' Reverses the focus setup: disables InputPanel1, clears the flag, hides the panel through
		' DisplaySIP and removes the form menu.
		InputPanel1.Enabled = False
		g_bDisplaySIP = False
		DisplaySIP(g_bDisplaySIP)
		Menu = Nothing
	End Sub
	
	''' <summary>
	''' Refills the given list with the volumes from Bibles whose Language is "DEFAULT" in any
	''' letter case. Each VolumeClass item is shown by its Abbreviation. The list is hidden and
	''' disabled while it is rebuilt, and it is cleared first, so repeated calls do not duplicate
	''' entries.
	''' </summary>
	Public Sub FillMemoryBiblesComboBox(ByRef objComboBox As ComboBox)
		
		On Error Resume Next
		
		Dim _objBible As VolumeClass
		
		With objComboBox
			.Visible = False
			.Enabled = False
			
			.Items.Clear()
			.DisplayMember = "Abbreviation"
			
			For Each _objBible In Bibles
				If _objBible.Language.ToUpper = "DEFAULT" Then
					.Items.Add(_objBible)
				End If
			Next 
			
			.Enabled = True
			.Visible = True
		End With
	End Sub
	
	''' <summary>
	''' Loads every row of the Memorize table, in ID order, into ComboBoxMemoryVerses as MemoryClass
	''' items, then selects the item whose ID equals nID. Unlike the other members this sub has no
	''' On Error Resume Next, so errors outside the Try can propagate to the caller.
	''' </summary>
	Public Sub FillMemoryVersesComboBox(ByVal nID As Integer)
		
		Dim _sConnection As String
		Dim _sSQL As String
		Dim _objConnection As System.Data.SqlServerCe.SqlCeConnection
        Dim _objCommand As System.Data.SqlServerCe.SqlCeCommand
        Dim _objDataReader As System.Data.SqlServerCe.SqlCeDataReader
		Dim _objMemory As MemoryClass
		Dim _nLoop As Integer
		
		' With no memory file name, or no such file on disk, the list is left as it was: neither
		' cleared nor shown.
		If g_sMemoryFilename.Length = 0 Then Exit Sub
		If Not System.IO.File.Exists(g_sMemoryFilename) Then Exit Sub
		
		With ComboBoxMemoryVerses
			.Visible = False
			.Enabled = False
			.Items.Clear()
			.DisplayMember = "Reference"
		End With
		
		' Every attempt of the retry loop opens a new connection from this string.
		_sConnection = "Persist Security Info=False; Data Source=" & g_sMemoryFilename & ""
		
        Try
            ' Retry loop: a complete read leaves through Exit Do, and an exception either starts
            ' another full attempt or ends the loop.
            Do
                Try
                    _objConnection = New System.Data.SqlServerCe.SqlCeConnection(_sConnection)
                    _objConnection.Open()

                    _sSQL = "SELECT * FROM Memorize ORDER BY ID"
                    _objCommand = New System.Data.SqlServerCe.SqlCeCommand(_sSQL, _objConnection)
                    _objDataReader = _objCommand.ExecuteReader(CommandBehavior.SingleResult)

                    Do While _objDataReader.Read
                        ' Each row becomes a new MemoryClass, so every list item is a separate
                        ' object filled from the columns of the same names.
                        _objMemory = New MemoryClass
                        _objMemory.ID = _objDataReader.Item("ID")
                        _objMemory.Reference = _objDataReader.Item("Reference")
                        _objMemory.Translation = _objDataReader.Item("Translation")
                        _objMemory.Category = _objDataReader.Item("Category")
                        _objMemory.Start = _objDataReader.Item("Start")
                        _objMemory.Frequency = _objDataReader.Item("Frequency")

                        ComboBoxMemoryVerses.Items.Add(_objMemory)

                        ' Remembers where the requested entry landed in the list so it can be
                        ' selected after loading.
                        If _objMemory.ID = nID Then _nLoop = ComboBoxMemoryVerses.Items.IndexOf(_objMemory)
                    Loop
                    Exit Do
                Catch ex As Exception
                    ' When SqlCeExceptionTryAgain approves a retry, the reader and connection are
                    ' closed and the partly filled list is cleared, so the next pass does not add
                    ' duplicates. Any other exception ends the loop and keeps whatever items were
                    ' added before it.
                    If SqlCeExceptionTryAgain(ex) Then
                        If _objDataReader IsNot Nothing Then _objDataReader.Close()
                        If _objConnection IsNot Nothing Then _objConnection.Close()
                        ComboBoxMemoryVerses.Items.Clear()
                        ' loop again and retry the operation.
                    Else
                        Exit Do ' unknown exception. bail.
                    End If
                End Try
            Loop
        Finally
            ' Runs after either way out of the loop and closes the reader and connection, even if
            ' the Catch already closed them.
            If _objDataReader IsNot Nothing Then
                _objDataReader.Close()
            End If
            If _objConnection IsNot Nothing Then
                _objConnection.Close()
            End If
        End Try

		With ComboBoxMemoryVerses
            .Enabled = True
            .Visible = True
            ' If no row had ID nID, _nLoop keeps its default of 0 and the first entry is selected.
            ' Changing the selection raises ComboBoxMemoryVerses_SelectedIndexChanged, which loads
            ' that entry into the fields and the preview.
            .SelectedIndex = _nLoop
        End With
        ' The command, reader and connection are disposed only after the list has been shown and a
        ' selection made.
        If _objCommand IsNot Nothing Then _objCommand.Dispose()
        If _objDataReader IsNot Nothing Then _objDataReader.Dispose()
        If _objConnection IsNot Nothing Then _objConnection.Dispose()
    End Sub
End Class
