' Runs a verse search against the currently selected Bible database and shows the matching verses.
' ButtonSearch_Click cleans the typed text and splits it into 1-based word arrays. It then builds
' a SQL SELECT that filters by book range and LIKE conditions, and hands it to FillSearchListBox.
' That method reads the rows, filters them again with whole-word, phrase and exclude checks, and
' fills the global SearchList and the list box. Picking a list entry renders that one verse in the
' HTML viewer, and the view-all button renders every result in the shared popup form. The m_bSkip
' flag keeps the combo-box handlers from firing while code itself changes their text.
Imports System.Data.SqlServerCe
Imports System.Text
Imports System.Text.RegularExpressions
Imports Lantaro.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Reflection.Assembly
Imports System.IO

Public Class SearchForm

    ''' <summary>
    ''' While True, the history and start-book SelectedIndexChanged handlers return at once. Without
    ''' it, setting the start combo from a radio button would copy the start book into the end combo
    ''' and clear the radio buttons again.
    ''' </summary>
    Public m_bSkip As Boolean = False
    ''' <summary>
    ''' Set True at the start of every search and cleared only by the OK button, so Cancel leaves it
    ''' as the last search set it.
    ''' </summary>
    Public m_bSearchReset As Boolean
    ''' <summary>
    ''' Counts of filled slots in the 1-based word arrays; slot 0 is never used. A search count
    ''' below 1 stops the search before any query is built.
    ''' </summary>
    Private m_nSearchWords, m_nExcludeWords As Integer
    ''' <summary>
    ''' Exclude words in slots 1 to m_nExcludeWords (at most 100), filled by SplitExcludeText and
    ''' read row by row in FillSearchListBox.
    ''' </summary>
    Private m_sExcludeWords As String()

    ''' <summary>
    ''' Builds the cancel, OK and view-all picture buttons in code. Every position and size is
    ''' multiplied by g_nResScaler, and any scaler other than 1 loads the 32-pixel icon variants.
    ''' Because of On Error Resume Next, a failing icon load leaves a button without its image
    ''' instead of stopping construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        On Error Resume Next

        InitializeComponent()

        Dim pbCancel As New PictureButton
        Dim pbOk As New PictureButton
        Dim pbViewAll As New PictureButton

        With pbCancel
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' With g_nResScaler = 2, this gives the rectangle (396, 4, 40, 40), so the toolbar row
            ' keeps its layout at double resolution.
            .Bounds = New System.Drawing.Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            ' These buttons are created in code, not declared with WithEvents, so their Click
            ' handlers must be attached by hand here.
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        With pbOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New System.Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        With pbViewAll
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New System.Drawing.Rectangle(216 * g_nResScaler, 164 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.viewall.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.viewall32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonViewAll_Click
        End With

    End Sub

    ''' <summary>
    ''' Draws the rule under the toolbar row at y = 24 times the scaler. At scaler 1 it is a
    ''' one-pixel line. Otherwise it is a filled bar as tall as the scaler, so at scaler 2 a
    ''' two-pixel bar sits at y = 48 and the thickness grows with resolution.
    ''' </summary>
    Private Sub SearchForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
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

    Private Sub SearchForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        ' A client height under 240 scaled pixels (a landscape screen) puts the list above the
        ' viewer in the right-hand column, starting at x = 240. Otherwise both sit side by side
        ' under the search controls at y = 186. For example, a height of 320 at scaler 1 makes
        ' both 130 pixels tall.
        If Me.ClientSize.Height < 240 * g_nResScaler Then
            Me.ListBoxSearch.Bounds = New System.Drawing.Rectangle(240 * g_nResScaler, 28 * g_nResScaler, Me.ClientSize.Width - 244 * g_nResScaler, 76 * g_nResScaler)
            Me.HtmlViewerSearch.Bounds = New System.Drawing.Rectangle(240 * g_nResScaler, 106 * g_nResScaler, Me.ClientSize.Width - 244 * g_nResScaler, Me.ClientSize.Height - 110 * g_nResScaler)
        Else
            Me.ListBoxSearch.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 186 * g_nResScaler, 88 * g_nResScaler, Me.ClientSize.Height - 190 * g_nResScaler)
            Me.HtmlViewerSearch.Bounds = New System.Drawing.Rectangle(96 * g_nResScaler, 186 * g_nResScaler, 140 * g_nResScaler, Me.ClientSize.Height - 190 * g_nResScaler)
        End If

    End Sub

    ''' <summary>
    ''' Resets the previous results, cleans and records the search text, and splits the search and
    ''' exclude text into word arrays. It then builds the query, sets g_SearchType, lets
    ''' FillSearchListBox do the reading and filtering, and finally reports the count and selects
    ''' the first hit.
    ''' </summary>
    Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
        Dim nStart, nEnd, I As Integer
        Dim sSearchTerm As String
        Dim oSB As New StringBuilder(4096)

        On Error Resume Next

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        m_bSearchReset = True
        ' A new collection is made here, before anything is read, so results from an earlier
        ' search never mix with this one.
        SearchList = New SearchesCollection

        With ListBoxSearch
            .Visible = False
            .Enabled = False
            .Items.Clear()
            ' Items are SearchClass objects, so DisplayMember makes the list show each item's
            ' Reference.
            .DisplayMember = "Reference"
            .Enabled = True
            .Visible = True
        End With

        Me.HtmlViewerSearch.Clear()
        Me.LabelFound.Text = "0 verses found"
        ' Lets the cleared list and the zero label repaint before the database query blocks the UI
        ' thread.
        Windows.Forms.Application.DoEvents()

        'Process text box

        sSearchTerm = Me.TextBoxSearch.Text.Trim.Replace("  ", " ")
        ' The cleaned text is written back because, in phrase mode, FillSearchListBox reads the
        ' phrase from this text box, not from the word array.
        Me.TextBoxSearch.Text = sSearchTerm

        'Add to SearchTerm History
        m_bSkip = True
        ' Only text not already present is added, at the top of the history. The match is an exact
        ' string comparison through IsStringInComboBox.
        If IsStringInComboBox(sSearchTerm, Me.ComboBoxHistory) = False Then
            Me.ComboBoxHistory.Items.Insert(0, sSearchTerm)
            Me.ComboBoxHistory.Text = sSearchTerm
        End If
        m_bSkip = False

        'Enter data items into array
        SplitSearchText(sSearchTerm)

        ' An empty search stops here, leaving the list empty and the label at zero.
        If m_nSearchWords < 1 Then
            Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        'Process exclude text box
        sSearchTerm = Me.TextBoxExclude.Text.Trim.Replace("  ", " ")
        Me.TextBoxExclude.Text = sSearchTerm

        'Enter data items into array
        SplitExcludeText(sSearchTerm)

        'Get range
        nStart = DirectCast(Me.ComboBoxStart.SelectedItem, BookClass).ID
        nEnd = DirectCast(Me.ComboBoxEnd.SelectedItem, BookClass).ID

        'Build SQL Query
        oSB.Append("SELECT * FROM Bible WHERE ((Book BETWEEN " & nStart & " AND " & nEnd & ") AND (")
        For I = 1 To m_nSearchWords
            If I = 1 Then
                ' Single quotes are doubled so a word containing an apostrophe stays inside the
                ' SQL string literal.
                oSB.Append("(Scripture LIKE '%" & g_sSearchWords(I).Replace("'", "''") & "%')")
            Else
                If RadioButtonAny.Checked = True Then
                    oSB.Append(" OR (Scripture LIKE '%" & g_sSearchWords(I).Replace("'", "''") & "%')")
                Else
                    oSB.Append(" AND (Scripture LIKE '%" & g_sSearchWords(I).Replace("'", "''") & "%')")
                End If
            End If
        Next
        oSB.Append("))")

        'Set g_SearchType
        If RadioButtonAll.Checked = True Then
            g_SearchType = SearchTypes.stAll
        ElseIf RadioButtonAny.Checked = True Then
            g_SearchType = SearchTypes.stAny
        Else
            g_SearchType = SearchTypes.stPhrase
        End If

        With ListBoxSearch
            ' The list stays hidden and disabled while it fills, so it is not repainted after each
            ' added item.
            .Visible = False
            .Enabled = False
        End With

        FillSearchListBox(oSB.ToString)

        With ListBoxSearch
            .Enabled = True
            .Visible = True
        End With

        If SearchList.Count = 1 Then
            Me.LabelFound.Text = "1 verse found"
        Else
            Me.LabelFound.Text = SearchList.Count & " verses found"
        End If

        If ListBoxSearch.Items.Count > 0 Then
            ' Setting Text to the first reference selects that item, which fires
            ' ListBoxSearch_SelectedIndexChanged and shows the first verse at once.
            ListBoxSearch.Text = SearchList(0).Reference
        End If

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Keeps the range radio buttons in line with the chosen books. Genesis to Revelation checks
    ''' Bible, Matthew to Revelation checks New, and Genesis to Malachi checks Old. Any other end
    ''' book clears all three. An end of Revelation or Malachi with some other start book leaves the
    ''' radios as they were.
    ''' </summary>
    Private Sub ComboBoxEnd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEnd.SelectedIndexChanged
        On Error Resume Next

        If Me.ComboBoxEnd.Text = "Revelation" Then
            If Me.ComboBoxStart.Text = "Genesis" Then
                Me.RadioButtonBible.Checked = True
            ElseIf Me.ComboBoxStart.Text = "Matthew" Then
                Me.RadioButtonNew.Checked = True
            End If
        ElseIf Me.ComboBoxEnd.Text = "Malachi" Then
            If Me.ComboBoxStart.Text = "Genesis" Then
                Me.RadioButtonOld.Checked = True
            End If
        Else
            Me.RadioButtonBible.Checked = False
            Me.RadioButtonOld.Checked = False
            Me.RadioButtonNew.Checked = False
        End If

    End Sub

    Private Sub ComboBoxHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxHistory.SelectedIndexChanged

        ' Skipped while ButtonSearch_Click inserts a new entry, so its own insertion does not copy
        ' text back into the search box.
        If m_bSkip = True Then Exit Sub

        On Error Resume Next

        Me.TextBoxSearch.Text = Me.ComboBoxHistory.Text

    End Sub

    Private Sub ComboBoxStart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxStart.SelectedIndexChanged

        ' Choosing a start book resets the range to that single book and clears the radios. This
        ' is skipped while a radio handler is setting both combos, which would otherwise undo its
        ' range.
        If m_bSkip = True Then Exit Sub

        On Error Resume Next

        Me.ComboBoxEnd.Text = Me.ComboBoxStart.Text
        Me.RadioButtonBible.Checked = False
        Me.RadioButtonOld.Checked = False
        Me.RadioButtonNew.Checked = False

    End Sub

    ''' <summary>
    ''' Renders the selected result as one HTML page: the reference in teal, then the verse text in
    ''' a font chosen from the current Bible's language. The verse text's own markup tags are then
    ''' turned into font and superscript tags. It does nothing when no Bible key is set or nothing
    ''' is selected.
    ''' </summary>
    Private Sub ListBoxSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxSearch.SelectedIndexChanged
        Dim soFormat As New StringBuilder(1024)
        Dim bcBook As BookClass
        Dim vnBibleProperties As VolumeClass
        Dim sdResult As SearchClass

        On Error Resume Next

        If g_sBibleKey.Length = 0 Then Exit Sub

        vnBibleProperties = Bibles(g_sBibleKey)

        'Get verses
        sdResult = DirectCast(ListBoxSearch.SelectedItem, SearchClass)
        'Loop
        If sdResult IsNot Nothing Then

            'Add reference
            soFormat.Append("<font color=""#009999"">" & sdResult.Reference.Replace(" ", "&nbsp;") & "</font>&nbsp; ")

            'Set font
            soFormat.Append("<font face=""")

            ' The language is compared in upper case, so the case used in the volume data does not
            ' matter. Languages not listed fall back to g_sDefaultFont.
            Select Case vnBibleProperties.Language.ToUpper
                Case "CHINESE"
                    soFormat.Append(g_sChineseFont)
                Case "CYRILLIC"
                    soFormat.Append(g_sCyrillicFont)
                Case "GREEK"
                    soFormat.Append(g_sGreekFont)
                Case "HEBREW"
                    soFormat.Append(g_sHebrewFont)
                Case "KOREAN"
                    soFormat.Append(g_sKoreanFont)
                Case "THAI"
                    soFormat.Append(g_sThaiFont)
                Case Else
                    soFormat.Append(g_sDefaultFont)
            End Select
            soFormat.Append(""">" & sdResult.Scripture & "</font>")

            ' These replacements run after the scripture is appended, so they convert the tags
            ' inside the verse text. A link becomes a green superscript, and the red and blue tags
            ' become colored font tags.
            soFormat.Replace("<link>", "<sup><font color=""#009900"">")
            soFormat.Replace("</link>", "</font></sup>")
            soFormat.Replace("<red>", "<font color=""#ff0000"">")
            soFormat.Replace("</red>", "</font>")
            soFormat.Replace("<blue>", "<font color=""#0000ff"">")
            soFormat.Replace("</blue>", "</font>")

            Me.HtmlViewerSearch.Clear()

            ' The two pages are the same except for the basefont size: 1 when g_bVGA is set, 3
            ' otherwise.
            If g_bVGA = True Then
                Me.HtmlViewerSearch.SetText("<html><head><style type=""text/css"">" & _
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
                "</style></head><body link=""#009900"" vlink=""#009900""><basefont face=""" & g_sDefaultFont & """" & " size=" & """" & "1" & """" & ">" & soFormat.ToString & "</body></html>")

            Else

                Me.HtmlViewerSearch.SetText("<html><head><style type=""text/css"">" & _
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
                "</style></head><body link=""#009900"" vlink=""#009900""><basefont face=""" & g_sDefaultFont & """" & " size=" & """" & "3" & """" & ">" & soFormat.ToString & "</body></html>")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Resets the window titles and closes with Cancel, leaving m_bSearchReset as the last search
    ''' set it.
    ''' </summary>
    Private Sub PictureButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        FormSearch.Text = ""
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        ' Clearing the flag here is the only difference from Cancel apart from the DialogResult.
        m_bSearchReset = False

        FormSearch.Text = ""
        FormMain.Text = "Pocket e-Sword"

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Builds one paragraph per result, in the same font and tag conversion as the single-verse
    ''' view. It then loads the result into the shared FormPopup, creating it first if needed, and
    ''' shows it modally.
    ''' </summary>
    Private Sub PictureButtonViewAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim soText As New StringBuilder(4096)
        Dim vnBibleProperties As VolumeClass
        Dim popForm As PopupForm
        Dim sdResult As SearchClass

        On Error Resume Next

        ' There is nothing to show without results, and the font choice needs a current Bible
        ' volume.
        If SearchList.Count = 0 Then Exit Sub

        If g_sBibleKey.Length = 0 Then Exit Sub

        vnBibleProperties = Bibles(g_sBibleKey)

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'Get verses
        For Each sdResult In SearchList
            soText.Append("<p><font class=""verse"">" & sdResult.Reference & "</font>&nbsp;&nbsp;")

            'Set font
            soText.Append("<font face=""")

            Select Case vnBibleProperties.Language.ToUpper
                Case "CHINESE"
                    soText.Append(g_sChineseFont)
                Case "CYRILLIC"
                    soText.Append(g_sCyrillicFont)
                Case "GREEK"
                    soText.Append(g_sGreekFont)
                Case "HEBREW"
                    soText.Append(g_sHebrewFont)
                Case "KOREAN"
                    soText.Append(g_sKoreanFont)
                Case "THAI"
                    soText.Append(g_sThaiFont)
                Case Else
                    soText.Append(g_sDefaultFont)
            End Select

            soText.Append(""">" & sdResult.Scripture & "</font></p>")
        Next

        ' The tag replacement runs once over the whole text after the loop, not once per verse.
        soText.Replace("<link>", "<sup><font color=""#009900"">")
        soText.Replace("</link>", "</font></sup>")
        soText.Replace("<red>", "<font color=""#ff0000"">")
        soText.Replace("</red>", "</font>")
        soText.Replace("<blue>", "<font color=""#0000ff"">")
        soText.Replace("</blue>", "</font>")

        If FormPopup Is Nothing Then FormPopup = New PopupForm

        popForm = FormPopup
        With popForm
            ' The popup is shared with other views, so the controls this view does not use are
            ' hidden each time.
            .PictureButtonGo.Visible = False
            .ComboBoxResources.Visible = False
            .LabelPopup.Text = "Search Results (" & g_sBibleKey & ")"
            .HtmlViewerPopup.ClearType = g_bClearType
            .HtmlViewerPopup.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerPopup.Clear()
            ' Unlike the single-verse view, the base font comes from g_sBaseFont, and ClearType
            ' and zoom come from the global settings.
            .HtmlViewerPopup.SetText("<html><head><style type=""text/css"">" & _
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
            "</style></head><body link=""#009900"" vlink=""#009900"">" & _
            g_sBaseFont & soText.ToString & _
            "</body></html>")
        End With

        ' The popup type and parent are recorded before ShowDialog, so they hold while the popup
        ' is open.
        g_PopupType = PopupTypes.ptSearch
        g_PopupParent = PopupParents.ppSearch

        FormSearch.Text = ""
        FormPopup.Text = "Pocket e-Sword"

        FormPopup.ShowDialog()

    End Sub

    Private Sub RadioButtonAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAll.CheckedChanged
        On Error Resume Next

        ' All and Any both re-enable the partial-match box that phrase mode disables.
        Me.CheckBoxPartial.Enabled = True

    End Sub

    Private Sub RadioButtonAny_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAny.CheckedChanged
        On Error Resume Next

        Me.CheckBoxPartial.Enabled = True

    End Sub

    Private Sub RadioButtonBible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonBible.CheckedChanged
        On Error Resume Next

        ' Unchecking also raises this event, and only the newly checked button acts.
        If Me.RadioButtonBible.Checked = False Then Exit Sub

        ' Guards the combo changes below so ComboBoxStart_SelectedIndexChanged does not reset the
        ' end book and clear this radio.
        m_bSkip = True

        Me.ComboBoxStart.Text = "Genesis"
        Me.ComboBoxEnd.Text = "Revelation"

        m_bSkip = False

    End Sub

    Private Sub RadioButtonNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonNew.CheckedChanged
        On Error Resume Next

        If Me.RadioButtonNew.Checked = False Then Exit Sub

        m_bSkip = True

        Me.ComboBoxStart.Text = "Matthew"
        Me.ComboBoxEnd.Text = "Revelation"

        m_bSkip = False

    End Sub

    Private Sub RadioButtonOld_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonOld.CheckedChanged
        On Error Resume Next

        If Me.RadioButtonOld.Checked = False Then Exit Sub

        m_bSkip = True

        Me.ComboBoxStart.Text = "Genesis"
        Me.ComboBoxEnd.Text = "Malachi"

        m_bSkip = False

    End Sub

    Private Sub RadioButtonPhrase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPhrase.CheckedChanged

        On Error Resume Next

        ' Phrase mode forces whole-text checking. FillSearchListBox runs the phrase test only when
        ' this box is unchecked, so phrase adjacency is always enforced.
        With Me.CheckBoxPartial
            .Checked = False
            .Enabled = False
        End With

    End Sub

    Private Sub TextBoxExclude_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxExclude.GotFocus

        On Error Resume Next

        ' Focus in a text box swaps in the input-panel menu and shows the soft input panel.
        Menu = MainMenuSIP
        g_bDisplaySIP = True
        DisplaySIP(g_bDisplaySIP)
        InputPanel1.Enabled = True

    End Sub

    Private Sub TextBoxExclude_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxExclude.LostFocus

        On Error Resume Next

        ' Only hides the panel if it is currently flagged as shown. When focus moves from one text
        ' box to the other, this hides it and the other box's GotFocus shows it again.
        If g_bDisplaySIP = False Then Exit Sub

        InputPanel1.Enabled = False
        g_bDisplaySIP = False
        DisplaySIP(g_bDisplaySIP)
        Menu = Nothing

    End Sub

    Private Sub TextBoxSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSearch.GotFocus

        On Error Resume Next

        Menu = MainMenuSIP
        g_bDisplaySIP = True
        DisplaySIP(g_bDisplaySIP)
        InputPanel1.Enabled = True

    End Sub

    Private Sub TextBoxSearch_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSearch.LostFocus

        On Error Resume Next

        If g_bDisplaySIP = False Then Exit Sub

        InputPanel1.Enabled = False
        g_bDisplaySIP = False
        DisplaySIP(g_bDisplaySIP)
        Menu = Nothing

    End Sub

    ''' <summary>
    ''' Opens the current Bible database with its path and password and runs the query. Each row is
    ''' turned into a "book chapter:verse" reference and run through the exclude and match filters,
    ''' and the rows that pass are added to SearchList and the list box. The progress label updates
    ''' less often as the count grows, and the user is asked whether to go on once there are 100
    ''' hits. A failure that SqlCeExceptionTryAgain accepts restarts the whole read from an empty
    ''' result set.
    ''' </summary>
    Private Sub FillSearchListBox(ByVal sQuery As String)
        Dim sVerseReference As String = ""
        Dim sVerseText As String = ""
        Dim sCheck As String
        Dim sConnectionString As String
        Dim vnBibleProperties As VolumeClass
        Dim scResult As SearchClass
        Dim bFound As Boolean
        Dim nLoop, nCount As Integer
        Dim sdCommand As SqlCeCommand
        Dim scConnection As SqlCeConnection
        Dim srReader As SqlCeDataReader

        If g_sBibleKey.Length = 0 Then Exit Sub

        If g_SearchType = SearchTypes.stPhrase Then
            ' The phrase is read from the text box, which ButtonSearch_Click has already trimmed.
            sCheck = Me.TextBoxSearch.Text
        End If

        vnBibleProperties = Bibles(g_sBibleKey)

        sConnectionString = "Persist Security Info=False; Data Source=" & vnBibleProperties.Path & "; Password=" & vnBibleProperties.Password & ";"

        Try
            ' Outer retry loop: a clean read ends it through the Exit Do after the reader loop,
            ' and a retryable error sends it round again.
            Do 'Ver 3.2.0.7
                Try
                    scConnection = New SqlCeConnection(sConnectionString)
                    scConnection.Open()

                    sdCommand = New SqlCeCommand(sQuery, scConnection)
                    srReader = sdCommand.ExecuteReader(CommandBehavior.SingleResult)

                    Do While srReader.Read
                        'format book, chapter, verse
                        sVerseReference = GetBookKey(CType(srReader("Book"), Integer)) & " " & srReader("Chapter") & ":" & srReader("Verse")

                        'format scriptures
                        sVerseText = srReader("Scripture")

                        'Exclude check
                        For nLoop = 1 To m_nExcludeWords
                            ' Exclusion runs in every mode, even with partial matches allowed. It
                            ' is a whole-word test, so excluding "love" does not drop a verse that
                            ' contains only "beloved".
                            If IsWholeWordFound(sVerseText, m_sExcludeWords(nLoop)) = True Then
                                GoTo NextRecord
                            End If
                        Next

                        ' With partial matching checked, the SQL LIKE substring hits are kept as
                        ' they are. Unchecked, All needs every word as a whole word, Any needs at
                        ' least one, and Phrase needs the exact phrase.
                        If CheckBoxPartial.Checked = False Then
                            If g_SearchType = SearchTypes.stAll Then
                                For nLoop = 1 To m_nSearchWords
                                    If IsWholeWordFound(sVerseText, g_sSearchWords(nLoop)) = False Then
                                        GoTo NextRecord
                                    End If
                                Next
                            ElseIf g_SearchType = SearchTypes.stAny Then
                                bFound = False
                                For nLoop = 1 To m_nSearchWords
                                    If IsWholeWordFound(sVerseText, g_sSearchWords(nLoop)) Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                                If bFound = False Then GoTo NextRecord
                            ElseIf g_SearchType = SearchTypes.stPhrase AndAlso IsPhraseFound(StripHtmlCodes(sVerseText), sCheck) = False Then
                                GoTo NextRecord
                            End If
                        End If

                        scResult = SearchList.Add(sVerseReference, sVerseText, sVerseReference)

                        Me.ListBoxSearch.Items.Add(scResult)

                        nCount = SearchList.Count
                        ' The label updates for each of the first 20 hits, then on every fifth hit
                        ' up to 99, once at 100 with a prompt, and then on every tenth. The first
                        ' three characters of the reference show roughly which book the search has
                        ' reached.
                        If nCount >= 1 AndAlso nCount <= 20 Then
                            Me.LabelFound.Text = SearchList.Count & " verses found so far . . . (" & Mid(sVerseReference, 1, 3) & ")"
                            Me.LabelFound.Refresh()
                        ElseIf nCount >= 21 AndAlso nCount <= 99 Then
                            If SearchList.Count Mod 5 = 0 Then
                                Me.LabelFound.Text = SearchList.Count & " verses found so far . . . (" & Mid(sVerseReference, 1, 3) & ")"
                                Me.LabelFound.Refresh()
                            End If
                        ElseIf nCount = 100 Then
                            If SearchList.Count = 100 Then
                                Me.LabelFound.Text = SearchList.Count & " verses found so far . . . (" & Mid(sVerseReference, 1, 3) & ")"
                                Me.LabelFound.Refresh()

                                ' The list is shown during the prompt so the first 100 results can
                                ' be seen, then hidden again for the rest of the read.
                                With Me.ListBoxSearch
                                    .Enabled = True
                                    .Visible = True
                                End With

                                ' No is the default button. Answering No leaves the reader loop
                                ' with the 100 results kept, and the Exit Do after the loop then
                                ' ends the retry loop.
                                If MessageBox.Show("There are more than 100 search results.  Do you want to continue this search as it may take some time?  Otherwise refine your search criteria.", "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                    Exit Do
                                End If

                                Windows.Forms.Application.DoEvents()

                                With Me.ListBoxSearch
                                    .Visible = False
                                    .Enabled = False
                                End With
                            End If
                        ElseIf SearchList.Count Mod 10 = 0 Then
                            Me.LabelFound.Text = SearchList.Count & " verses found so far . . . (" & Mid(sVerseReference, 1, 3) & ")"
                            Me.LabelFound.Refresh()
                        End If

NextRecord:
                    Loop
                    Exit Do
                Catch ex As Exception

                    ' On a retryable error, the reader and connection are closed and the partial
                    ' results are dropped before the query runs again. Any other error ends the
                    ' search and keeps whatever was added so far.
                    If SqlCeExceptionTryAgain(ex) = True Then
                        If Not srReader Is Nothing Then srReader.Close()
                        If Not scConnection Is Nothing Then scConnection.Close()
                        SearchList = New SearchesCollection
                        Me.ListBoxSearch.Items.Clear()
                        Continue Do
                    Else
                        Exit Do
                    End If

                End Try
            Loop

        Finally
            ' Runs however the retry loop ended, closing the last reader and connection. Disposal
            ' follows after the Try block.
            If Not srReader Is Nothing Then
                srReader.Close()
            End If
            If Not scConnection Is Nothing Then
                scConnection.Close()
            End If
        End Try

        If Not sdCommand Is Nothing Then
            sdCommand.Dispose()
        End If

        If Not srReader Is Nothing Then
            srReader.Dispose()
        End If

        If Not scConnection Is Nothing Then
            scConnection.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Called for phrase mode with markup-stripped verse text. The phrase is matched literally and
    ''' without regard to case, so spaces inside it must match the verse's spacing exactly.
    ''' </summary>
    Public Function IsPhraseFound(ByVal sText As String, _
        ByVal sPhrase As String) As Boolean

        On Error Resume Next

        ' Padding the text with spaces lets \W match at the very start and end. "love" then
        ' matches "God is love" but not "beloved". The phrase or word is escaped before it is
        ' placed in the pattern, so its characters match literally.
        Dim oRegex As New Regex("\W" & Regex.Escape(sPhrase) & "\W", RegexOptions.IgnoreCase)
        Dim oMatch As Match = oRegex.Match(" " & sText & " ")

        Return oMatch.Success

    End Function

    ''' <summary>
    ''' A linear scan comparing each history item with the text, stopping at the first equal item.
    ''' </summary>
    Private Function IsStringInComboBox(ByVal sText As String, _
    ByVal objComboBox As ComboBox) As Boolean

        On Error Resume Next

        Dim I As Integer

        For I = 0 To objComboBox.Items.Count - 1
            If objComboBox.Items(I) = sText Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Padding with spaces lets \W match at the very start and end, and the case is ignored. "love"
    ''' matches "God is love." but not "beloved", because the "e" before it is a word character.
    ''' Escaping makes characters such as "." or "?" in the word match literally.
    ''' </summary>
    Public Function IsWholeWordFound(ByVal sText As String, _
        ByVal sWord As String) As Boolean

        On Error Resume Next

        'Use regular expressions
        Dim oRegex As New Regex("\W" & Regex.Escape(sWord) & "\W", RegexOptions.IgnoreCase)
        Dim oMatch As Match = oRegex.Match(" " & sText & " ")

        Return oMatch.Success

    End Function

    Private Sub SplitExcludeText(ByVal sData As String)
        ' The array is reallocated before anything else, so an empty exclude box also drops the
        ' previous search's words.
        m_sExcludeWords = New String(100) {}

        On Error Resume Next

        If sData.Length = 0 Then
            m_nExcludeWords = 0
            Exit Sub
        End If

        m_nExcludeWords = 1
        ' The first call passes the whole text and later calls pass an empty string. An empty
        ' token ends the loop and is not counted. If the first token equals the whole text, there
        ' is only one word. For example, "sin death" gives slot 1 "sin", slot 2 "death" and a
        ' count of 2. At most 100 words are kept.
        m_sExcludeWords(m_nExcludeWords) = GetToken(sData, " ")
        If m_sExcludeWords(m_nExcludeWords) <> sData Then
            Do While m_nExcludeWords < 100
                m_nExcludeWords = m_nExcludeWords + 1
                m_sExcludeWords(m_nExcludeWords) = GetToken("", " ")
                If m_sExcludeWords(m_nExcludeWords) = "" Then
                    m_nExcludeWords = m_nExcludeWords - 1
                    Exit Do
                End If
            Loop
        End If
    End Sub

    Private Sub SplitSearchText(ByVal sData As String)
        ' Both global arrays are replaced on every search and indexed from 1, as the word counts
        ' are. g_sSearchWords is read when the SQL is built and in FillSearchListBox.
        g_sSearchWords = New String(100) {}
        g_bStrongSearchWords = New Boolean(100) {}

        On Error Resume Next

        If sData.Length = 0 Then
            m_nSearchWords = 0
            Exit Sub
        End If

        m_nSearchWords = 1
        g_sSearchWords(m_nSearchWords) = GetToken(sData, " ")
        ' The first word is flagged in g_bStrongSearchWords when Val gives a number above zero.
        ' Later words are flagged when IsNumeric accepts them, so "3056 love" flags slot 1 only.
        g_bStrongSearchWords(m_nSearchWords) = IIf(Val(g_sSearchWords(m_nSearchWords)) > 0, True, False)
        If g_sSearchWords(m_nSearchWords) <> sData Then
            Do While m_nSearchWords < 100
                m_nSearchWords = m_nSearchWords + 1
                g_sSearchWords(m_nSearchWords) = GetToken("", " ")
                If g_sSearchWords(m_nSearchWords) = "" Then
                    m_nSearchWords = m_nSearchWords - 1
                    Exit Do
                End If
                g_bStrongSearchWords(m_nSearchWords) = IIf(IsNumeric(g_sSearchWords(m_nSearchWords)), True, False)
            Loop
        End If
    End Sub

End Class
