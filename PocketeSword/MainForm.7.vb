' Handles the main form's menu commands: font options, information about the current resource,
' rabbit-trail stepping, edit commands for the ink editor, and copying, defining, searching and
' selecting text in the HTML viewers, plus prayer requests. Most handlers act on whichever of the
' Bible, commentary or dictionary tabs is visible, picking the matching HTML viewer by comparing
' the selected tab index with each page's index. Dialog forms are created on first use, kept in
' shared fields, refreshed and shown modally, and the main window is brought forward again after
' each one closes. Selected HTML text reaches other controls through the clipboard: it is copied
' out of a viewer and then pasted into a text box with WM_PASTE. Every handler starts with On
' Error Resume Next, so a failing statement is skipped and the ones after it still run.
Imports System.Data.SqlServerCe
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Lantaro.Windows.Forms

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

#Region " Variables "
#End Region

#Region " MenuItemFontOptions_Click "
    ''' <summary>
    ''' Fills and shows the font dialog, and on OK stores the chosen face names in the g_s*Font
    ''' globals, rebuilds g_sBaseFont, pushes any ClearType change to the three viewers and redraws
    ''' the visible tab. Only the ClearType box is reset from its global on every opening; the eight
    ''' font boxes are set from the globals on their first fill alone.
    ''' </summary>
    Private Sub MenuItemFontOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFontOptions.Click
        ' Any runtime error in this handler is skipped and the next statement runs, so a step that
        ' fails leaves the steps after it to work with whatever state it left behind.
        On Error Resume Next

        ' Buffer that EnumerateFonts fills with face names, which are then split on colons; 1024
        ' is only the starting capacity, since a StringBuilder grows as needed.
        Dim sb As StringBuilder = New StringBuilder(1024)

        ' See if the form has been loaded
        If (FormFont Is Nothing) Then
            ' The form is created once and kept in FormFont, so its combo boxes keep their lists
            ' across openings and the fill below runs only on the first one.
            FormFont = New FontForm
        End If

        ' Set form properties
        With FormFont ' We load the form here so we have a proper handle
            .CheckBoxClearType.Checked = g_bClearType

            ' An empty default box marks the first opening; all eight boxes are filled together in
            ' this block, so testing this one box stands for all of them.
            If (.ComboBoxDefault.Items.Count = 0) Then
                ' Setting Capture makes the viewer's native window the capture window, so
                ' GetCapture returns that window's handle; capture is released straight after.
                ' That handle is what gets passed to EnumerateFonts.
                HtmlViewerBible.Capture = True
                Dim hDC As IntPtr = GetCapture()
                HtmlViewerBible.Capture = False

                ' The count n returned by EnumerateFonts, not the length of the split array,
                ' bounds every fill loop below.
                Dim n As Integer = EnumerateFonts(hDC, sb)
                Dim a As String() = sb.ToString.Split(":")
                Dim i As Integer

                ' After sorting, the loops read indexes 1 through n, so element 0 is never added
                ' and the array needs n + 1 elements. Example: if sb held "Tahoma:Arial:" and n
                ' were 2, the split gives {"Tahoma", "Arial", ""}, sorting gives {"", "Arial",
                ' "Tahoma"}, and indexes 1 and 2 add the two names.
                Array.Sort(a)

                With .ComboBoxDefault
                    ' Each of the eight boxes receives the same sorted names in the same order.
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                ' The saved face name is applied as the box's text; if that leaves the text empty,
                ' for example when g_sDefaultFont is itself empty, the first sorted name at index
                ' 0 is selected instead.
                .ComboBoxDefault.Text = g_sDefaultFont
                If (.ComboBoxDefault.Text.Length = 0) Then .ComboBoxDefault.SelectedIndex = 0

                With .ComboBoxGreek
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                ' The Greek box and every script box after it repeat the default box's pattern:
                ' the same list, then its own saved name, then a fall-back to the first entry when
                ' the text comes out empty.
                .ComboBoxGreek.Text = g_sGreekFont
                If (.ComboBoxGreek.Text.Length = 0) Then .ComboBoxGreek.SelectedIndex = 0

                With .ComboBoxHebrew
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                .ComboBoxHebrew.Text = g_sHebrewFont
                If (.ComboBoxHebrew.Text.Length = 0) Then .ComboBoxHebrew.SelectedIndex = 0

                With .ComboBoxLatin
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                .ComboBoxLatin.Text = g_sLatinFont
                If (.ComboBoxLatin.Text.Length = 0) Then .ComboBoxLatin.SelectedIndex = 0

                With .ComboBoxChinese
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                .ComboBoxChinese.Text = g_sChineseFont
                If (.ComboBoxChinese.Text.Length = 0) Then .ComboBoxChinese.SelectedIndex = 0

                With .ComboBoxCyrillic
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                .ComboBoxCyrillic.Text = g_sCyrillicFont
                If (.ComboBoxCyrillic.Text.Length = 0) Then .ComboBoxCyrillic.SelectedIndex = 0

                With .ComboBoxKorean
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                .ComboBoxKorean.Text = g_sKoreanFont
                If (.ComboBoxKorean.Text.Length = 0) Then .ComboBoxKorean.SelectedIndex = 0

                With .ComboBoxThai
                    For i = 1 To n
                        .Items.Add(a(i))
                    Next
                End With
                .ComboBoxThai.Text = g_sThaiFont
                If (.ComboBoxThai.Text.Length = 0) Then .ComboBoxThai.SelectedIndex = 0
            End If
        End With

        ' Work around for a Windows CE bug when a modal form tries to set focus
        ' to a control on the form or a control on the form is in focus and a
        ' modal form is shown.  The work around is to set the forms text property
        ' to "" before showing the modal form. (Form.ShowDialog)
        FormMain.Text = ""
        FormFont.Text = "Pocket e-Sword"

        ' Show the form
        Dim nRet As Integer = FormFont.ShowDialog()
        ' ShowDialog blocks until the dialog closes; bringing hMainWnd to the front happens before
        ' the result is acted on.
        SetForegroundWindow(hMainWnd)

        ' ShowDialog returns a DialogResult, held here as an Integer; any result other than OK
        ' leaves every font global and the ClearType global unchanged.
        If (nRet = DialogResult.OK) Then ' Update temp variables incase of a cancel
            With FormFont
                g_sDefaultFont = .ComboBoxDefault.Text
                ' Example: with "Tahoma" chosen and g_bVGA False, g_sBaseFont becomes <basefont
                ' face="Tahoma" size="4">; with g_bVGA True the size attribute is "1" instead.
                ' This string opens the body of every HTML page built in this file, so the new
                ' face reaches the pages built from here on.
                If (g_bVGA = True) Then
                    g_sBaseFont = "<basefont face=" + ControlChars.Quote + _
                    g_sDefaultFont + ControlChars.Quote + _
                    " size=" + ControlChars.Quote + _
                    "1" + _
                    ControlChars.Quote + ">"
                Else
                    g_sBaseFont = "<basefont face=" + ControlChars.Quote + _
                    g_sDefaultFont + ControlChars.Quote + _
                    " size=" + ControlChars.Quote + _
                    "4" + _
                    ControlChars.Quote + ">"
                End If
                g_sGreekFont = .ComboBoxGreek.Text
                g_sHebrewFont = .ComboBoxHebrew.Text
                g_sLatinFont = .ComboBoxLatin.Text
                g_sChineseFont = .ComboBoxChinese.Text
                g_sCyrillicFont = .ComboBoxCyrillic.Text
                g_sKoreanFont = .ComboBoxKorean.Text
                g_sThaiFont = .ComboBoxThai.Text

                ' ClearType setting changed
                If (.CheckBoxClearType.Checked <> g_bClearType) Then
                    g_bClearType = .CheckBoxClearType.Checked
                    HtmlViewerBible.ClearType = g_bClearType
                    HtmlViewerCommentary.ClearType = g_bClearType
                    HtmlViewerDictionary.ClearType = g_bClearType
                End If
            End With

            ' Fire browse event to change fonts
            Select Case (TabControlResources.SelectedIndex)
                ' Only the visible tab is redrawn, by calling its selection handler directly with
                ' Nothing for sender and arguments, so those handlers must not depend on either.
                ' The dictionary key is set to a non-empty placeholder rather than blanked,
                ' because an empty g_sDictionaryKey is what MenuItemPopupHtmlDefinition_Click
                ' reads as no dictionaries installed.
                Case TabControlResources.TabPages.IndexOf(TabPageBible)
                    g_sBibleKey = ""
                    ComboBoxBibles_SelectedIndexChanged(Nothing, Nothing)
                Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                    g_sCommentaryKey = ""
                    ComboBoxCommentaries_SelectedIndexChanged(Nothing, Nothing)
                Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                    g_sDictionaryKey = "foo"
                    ComboBoxDictionaries_SelectedIndexChanged(Nothing, Nothing)
            End Select
        End If
    End Sub
#End Region

#Region " MenuItemInformation_Click "
    ''' <summary>
    ''' Builds an HTML page describing the visible tab's current resource and shows it in the shared
    ''' popup form, with that resource's key in the label.
    ''' </summary>
    Private Sub MenuItemInformation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemInformation.Click
        On Error Resume Next

        ' The Compare and Parallel keys are checked only while the Bible tab is visible; the other
        ' tabs never return early.
        If (TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageBible)) Then
            If (g_sBibleKey = "Compare") Or (g_sBibleKey = "Parallel") Then
                Return ' Disable temporarily for compare and parallel bible views
            End If
        End If

        ' See if the form has been loaded
        If (FormPopup Is Nothing) Then
            ' The same PopupForm instance is reused, so its Go button and resource list are hidden
            ' again on every call rather than once.
            FormPopup = New PopupForm
        End If

        With FormPopup
            .PictureButtonGo.Visible = False
            .ComboBoxResources.Visible = False

            ' Update resource description
            Select Case (TabControlResources.SelectedIndex)
                Case TabControlResources.TabPages.IndexOf(TabPageBible)
                    ' The label reads the current key followed by " Information", taken from the
                    ' key global of the visible tab.
                    .LabelPopup.Text = g_sBibleKey + " Information"
                Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                    .LabelPopup.Text = g_sCommentaryKey + " Information"
                Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                    .LabelPopup.Text = g_sDictionaryKey + " Information"
            End Select

            ' Update resource information
            .HtmlViewerPopup.ClearType = g_bClearType
            ' g_nHtmlTextSize is cast straight to the viewer's ZoomLevels enumeration, with no
            ' range check in this handler.
            .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, Lantaro.Windows.Forms.ZoomLevels)
            ' Clearing first keeps the page of the previously shown resource from remaining in the
            ' reused viewer.
            .HtmlViewerPopup.Clear()
            Select Case (TabControlResources.SelectedIndex)
                Case TabControlResources.TabPages.IndexOf(TabPageBible)
                    ' The three branches build the same head and body wrapper and differ only in
                    ' the content call: GetBibleInformation, GetCommentaryInformation or
                    ' GetDictionaryInformation. Each style rule sits in its own comment pair
                    ' inside the style element, and g_sBaseFont comes first in the body so the
                    ' face chosen in font options applies. The same style block is repeated in
                    ' each branch and in MenuItemPopupHtmlDefinition_Click, so a style change has
                    ' to be copied into every one to keep the pages alike.
                    .HtmlViewerPopup.SetText( _
                        "<html><head>" + _
                        "<style type=" + ControlChars.Quote + "text/css" + ControlChars.Quote + ">" + _
                        "<!--" + _
                        " .title {text-align: center; font-weight: bold; color: #009999}" + _
                        "-->" + _
                        "<!--" + _
                        " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" + _
                        "-->" + _
                        "<!--" + _
                        " .greek {font-size: 150%; color: #0000ff}" + _
                        "-->" + _
                        "<!--" + _
                        " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" + _
                        "-->" + _
                        "<!--" + _
                        " .latin {font-size: 125%; color: #0000ff}" + _
                        "-->" + _
                        "<!--" + _
                        " .yellow {background: #ffff99}" + _
                        "-->" + _
                        "<!--" + _
                        " .olive {background: #ccff99}" + _
                        "-->" + _
                        "<!--" + _
                        " .green {background: #99ffcc}" + _
                        "-->" + _
                        "<!--" + _
                        " .aqua {background: #99ffff}" + _
                        "-->" + _
                        "<!--" + _
                        " .blue {background: #99ccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .violet {background: #ccccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .plum {background: #ffccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .pink {background: #ffcccc}" + _
                        "-->" + _
                        "<!--" + _
                        " .orange {background: #ffcc99}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent1 {margin-left: .125in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent2 {margin-left: .25in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent3 {margin-left: .375in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent4 {margin-left: .5in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent5 {margin-left: .625in}" + _
                        "-->" + _
                        "<!--" + _
                        " body {font-size: 8pt}" + _
                        "-->" + _
                        "<!--" + _
                        " p {font-size: 8pt}" + _
                        "-->" + _
                        "<!--" + _
                        " i {font-style: italic; color: #666666}" + _
                        "-->" + _
                        "<!--" + _
                        " sup {vertical-align: super; font-size: 75%}" + _
                        "-->" + _
                        "<!--" + _
                        " table {border: thin solid #999999}" + _
                        "-->" + _
                        "<!--" + _
                        " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" + _
                        "-->" + _
                        "<!--" + _
                        " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" + _
                        "-->" + _
                        "</style>" + _
                        "</head>" + _
                        "<body link=" + ControlChars.Quote + "#009900" + ControlChars.Quote + " vlink=" + _
                        ControlChars.Quote + "#009900" + ControlChars.Quote + ">" + _
                        g_sBaseFont + _
                        GetBibleInformation() + _
                        "</body></html>")
                ' Same wrapper as the Bible branch, with the commentary's information as the body
                ' content.
                Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                    .HtmlViewerPopup.SetText( _
                        "<html><head>" + _
                        "<style type=" + ControlChars.Quote + "text/css" + ControlChars.Quote + ">" + _
                        "<!--" + _
                        " .title {text-align: center; font-weight: bold; color: #009999}" + _
                        "-->" + _
                        "<!--" + _
                        " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" + _
                        "-->" + _
                        "<!--" + _
                        " .greek {font-size: 150%; color: #0000ff}" + _
                        "-->" + _
                        "<!--" + _
                        " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" + _
                        "-->" + _
                        "<!--" + _
                        " .latin {font-size: 125%; color: #0000ff}" + _
                        "-->" + _
                        "<!--" + _
                        " .yellow {background: #ffff99}" + _
                        "-->" + _
                        "<!--" + _
                        " .olive {background: #ccff99}" + _
                        "-->" + _
                        "<!--" + _
                        " .green {background: #99ffcc}" + _
                        "-->" + _
                        "<!--" + _
                        " .aqua {background: #99ffff}" + _
                        "-->" + _
                        "<!--" + _
                        " .blue {background: #99ccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .violet {background: #ccccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .plum {background: #ffccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .pink {background: #ffcccc}" + _
                        "-->" + _
                        "<!--" + _
                        " .orange {background: #ffcc99}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent1 {margin-left: .125in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent2 {margin-left: .25in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent3 {margin-left: .375in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent4 {margin-left: .5in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent5 {margin-left: .625in}" + _
                        "-->" + _
                        "<!--" + _
                        " body {font-size: 8pt}" + _
                        "-->" + _
                        "<!--" + _
                        " p {font-size: 8pt}" + _
                        "-->" + _
                        "<!--" + _
                        " i {font-style: italic; color: #666666}" + _
                        "-->" + _
                        "<!--" + _
                        " sup {vertical-align: super; font-size: 75%}" + _
                        "-->" + _
                        "<!--" + _
                        " table {border: thin solid #999999}" + _
                        "-->" + _
                        "<!--" + _
                        " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" + _
                        "-->" + _
                        "<!--" + _
                        " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" + _
                        "-->" + _
                        "</style>" + _
                        "</head>" + _
                        "<body link=" + ControlChars.Quote + "#009900" + ControlChars.Quote + " vlink=" + _
                        ControlChars.Quote + "#009900" + ControlChars.Quote + ">" + _
                        g_sBaseFont + _
                        GetCommentaryInformation() + _
                        "</body></html>")
                ' Same wrapper again, with the dictionary's information as the body content.
                Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                    .HtmlViewerPopup.SetText( _
                        "<html><head>" + _
                        "<style type=" + ControlChars.Quote + "text/css" + ControlChars.Quote + ">" + _
                        "<!--" + _
                        " .title {text-align: center; font-weight: bold; color: #009999}" + _
                        "-->" + _
                        "<!--" + _
                        " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" + _
                        "-->" + _
                        "<!--" + _
                        " .greek {font-size: 150%; color: #0000ff}" + _
                        "-->" + _
                        "<!--" + _
                        " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" + _
                        "-->" + _
                        "<!--" + _
                        " .latin {font-size: 125%; color: #0000ff}" + _
                        "-->" + _
                        "<!--" + _
                        " .yellow {background: #ffff99}" + _
                        "-->" + _
                        "<!--" + _
                        " .olive {background: #ccff99}" + _
                        "-->" + _
                        "<!--" + _
                        " .green {background: #99ffcc}" + _
                        "-->" + _
                        "<!--" + _
                        " .aqua {background: #99ffff}" + _
                        "-->" + _
                        "<!--" + _
                        " .blue {background: #99ccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .violet {background: #ccccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .plum {background: #ffccff}" + _
                        "-->" + _
                        "<!--" + _
                        " .pink {background: #ffcccc}" + _
                        "-->" + _
                        "<!--" + _
                        " .orange {background: #ffcc99}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent1 {margin-left: .125in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent2 {margin-left: .25in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent3 {margin-left: .375in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent4 {margin-left: .5in}" + _
                        "-->" + _
                        "<!--" + _
                        " .indent5 {margin-left: .625in}" + _
                        "-->" + _
                        "<!--" + _
                        " body {font-size: 8pt}" + _
                        "-->" + _
                        "<!--" + _
                        " p {font-size: 8pt}" + _
                        "-->" + _
                        "<!--" + _
                        " i {font-style: italic; color: #666666}" + _
                        "-->" + _
                        "<!--" + _
                        " sup {vertical-align: super; font-size: 75%}" + _
                        "-->" + _
                        "<!--" + _
                        " table {border: thin solid #999999}" + _
                        "-->" + _
                        "<!--" + _
                        " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" + _
                        "-->" + _
                        "<!--" + _
                        " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" + _
                        "-->" + _
                        "</style>" + _
                        "</head>" + _
                        "<body link=" + ControlChars.Quote + "#009900" + ControlChars.Quote + " vlink=" + _
                        ControlChars.Quote + "#009900" + ControlChars.Quote + ">" + _
                        g_sBaseFont + _
                        GetDictionaryInformation() + _
                        "</body></html>")
            End Select
        End With

        ' Show the form
        g_PopupType = PopupTypes.ptInformation
        ' g_PopupType and g_PopupParent are shared globals, set before the dialog opens so they
        ' are already in place while the popup runs; here they mark an information view opened
        ' from the main form.
        g_PopupParent = PopupParents.ppMain

        ' Work around for a Windows CE bug when a modal form tries to set focus
        ' to a control on the form or a control on the form is in focus and a
        ' modal form is shown.  The work around is to set the forms text property
        ' to "" before showing the modal form. (Form.ShowDialog)
        FormMain.Text = ""
        FormPopup.Text = "Pocket e-Sword"

        ' The popup's result is not read; closing it only returns control and brings the main
        ' window forward.
        FormPopup.ShowDialog()
        SetForegroundWindow(hMainWnd)
    End Sub
#End Region

#Region " MenuItemNext10_Click "
    ''' <summary>
    ''' Each NextN handler adds N - 1 to m_nRabbitTrailIndex and then calls RabbitTrailNext, so
    ''' Next10 passes the index raised by 9 and Next1 passes it unchanged. The offsets line up with
    ''' the item numbers only if RabbitTrailNext itself moves one further; no bounds check is made
    ''' before the call.
    ''' </summary>
    Private Sub MenuItemNext10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext10.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 9
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext1_Click "
    ''' <summary>
    ''' Next1 adds no offset and leaves the whole step to RabbitTrailNext.
    ''' </summary>
    Private Sub MenuItemNext1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext1.Click
        On Error Resume Next

        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext2_Click "
    ''' <summary>
    ''' Next2 adds 1; for example, an index of 4 reaches RabbitTrailNext as 5.
    ''' </summary>
    Private Sub MenuItemNext2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext2.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 1
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext3_Click "
    ''' <summary>
    ''' Next3 adds 2 before the shared step.
    ''' </summary>
    Private Sub MenuItemNext3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext3.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 2
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext4_Click "
    Private Sub MenuItemNext4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext4.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 3
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext5_Click "
    Private Sub MenuItemNext5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext5.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 4
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext6_Click "
    Private Sub MenuItemNext6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext6.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 5
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext7_Click "
    Private Sub MenuItemNext7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext7.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 6
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext8_Click "
    Private Sub MenuItemNext8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext8.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 7
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemNext9_Click "
    Private Sub MenuItemNext9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNext9.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex + 8
        RabbitTrailNext()
    End Sub
#End Region

#Region " MenuItemPopupEditCopy_Click "
    ''' <summary>
    ''' The edit-popup handlers forward straight to RichInkEditor; On Error Resume Next swallows any
    ''' exception the editor raises, so a failed command gives no message.
    ''' </summary>
    Private Sub MenuItemPopupEditCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupEditCopy.Click
        On Error Resume Next

        RichInkEditor.Copy()
    End Sub
#End Region

#Region " MenuItemPopupEditCut_Click "
    Private Sub MenuItemPopupEditCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupEditCut.Click
        On Error Resume Next

        ' Cut and Copy put the editor's selection on the clipboard, the same clipboard the HTML
        ' copy, definition and search handlers write to.
        RichInkEditor.Cut()
    End Sub
#End Region

#Region " MenuItemPopupEditPaste_Click "
    Private Sub MenuItemPopupEditPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupEditPaste.Click
        On Error Resume Next

        RichInkEditor.Paste()
    End Sub
#End Region

#Region " MenuItemPopupEditRedo_Click "
    Private Sub MenuItemPopupEditRedo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupEditRedo.Click
        On Error Resume Next

        ' Undo and Redo act on the editor's own history; nothing in this form tracks it.
        RichInkEditor.Redo()
    End Sub
#End Region

#Region " MenuItemPopupEditSelectAll_Click "
    Private Sub MenuItemPopupEditSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupEditSelectAll.Click
        On Error Resume Next

        RichInkEditor.SelectAll()
    End Sub
#End Region

#Region " MenuItemPopupEditUndo_Click "
    Private Sub MenuItemPopupEditUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupEditUndo.Click
        On Error Resume Next

        RichInkEditor.Undo()
    End Sub
#End Region

#Region " MenuItemPopupHtmlCopy_Click "
    ''' <summary>
    ''' Copies the visible viewer's selection to the clipboard by one of two routes, chosen by the
    ''' operating system's major version.
    ''' </summary>
    Private Sub MenuItemPopupHtmlCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupHtmlCopy.Click
        On Error Resume Next

        Select Case (TabControlResources.SelectedIndex)
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                ' Below major version 5 the viewer's CopySelection is used. From 5 on, the
                ' viewer's native handle is taken by the capture trick, then two GetWindow
                ' GW_CHILD steps walk viewer window to its first child, the container, and from
                ' that to its first child, the content window, which SelectionToClipboard
                ' receives.
                If (System.Environment.OSVersion.Version.Major < 5) Then
                    HtmlViewerBible.CopySelection()
                Else
                    HtmlViewerBible.Capture = True
                    Dim hFocusWnd As IntPtr = GetCapture()
                    HtmlViewerBible.Capture = False
                    Dim hContentWnd As IntPtr = _
                        GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerBible.m_HtmlCtl container window
                    hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
                    ' Each GW_CHILD step takes the first child in the window order, so the walk
                    ' depends on the container and content windows each being first at their
                    ' level.
                    SelectionToClipboard(hContentWnd)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                If (System.Environment.OSVersion.Version.Major < 5) Then
                    HtmlViewerCommentary.CopySelection()
                Else
                    HtmlViewerCommentary.Capture = True
                    Dim hFocusWnd As IntPtr = GetCapture()
                    HtmlViewerCommentary.Capture = False
                    Dim hContentWnd As IntPtr = _
                        GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerCommentary.m_HtmlCtl container window
                    hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
                    SelectionToClipboard(hContentWnd)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                If (System.Environment.OSVersion.Version.Major < 5) Then
                    HtmlViewerDictionary.CopySelection()
                Else
                    HtmlViewerDictionary.Capture = True
                    Dim hFocusWnd As IntPtr = GetCapture()
                    HtmlViewerDictionary.Capture = False
                    Dim hContentWnd As IntPtr = _
                        GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerDictionary.m_HtmlCtl container window
                    hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
                    SelectionToClipboard(hContentWnd)
                End If
        End Select
    End Sub
#End Region

#Region " MenuItemPopupHtmlDefinition_Click "
    ''' <summary>
    ''' Turns the selected word in the visible viewer into a dictionary lookup: copies it to the
    ''' clipboard, pastes it into TextBoxTopics, trims it into g_sCurrentWord, switches to the
    ''' dictionary tab and fills that viewer with GetDictionaryText for the word.
    ''' </summary>
    Private Sub MenuItemPopupHtmlDefinition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupHtmlDefinition.Click
        On Error Resume Next

        If (g_sDictionaryKey.Length = 0) Then
            Return ' No Dictionaries installed
        End If

        ' Determine which HTML ActiveX control is currently running
        Select Case (TabControlResources.SelectedIndex)
            ' The copy goes by the same version-dependent route as MenuItemPopupHtmlCopy_Click,
            ' replacing whatever the clipboard held.
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                If (System.Environment.OSVersion.Version.Major < 5) Then
                    HtmlViewerBible.CopySelection()
                Else
                    HtmlViewerBible.Capture = True
                    Dim hFocusWnd As IntPtr = GetCapture()
                    HtmlViewerBible.Capture = False
                    Dim hContentWnd As IntPtr = _
                        GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerBible.m_HtmlCtl container window
                    hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
                    SelectionToClipboard(hContentWnd)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                If (System.Environment.OSVersion.Version.Major < 5) Then
                    HtmlViewerCommentary.CopySelection()
                Else
                    HtmlViewerCommentary.Capture = True
                    Dim hFocusWnd As IntPtr = GetCapture()
                    HtmlViewerCommentary.Capture = False
                    Dim hContentWnd As IntPtr = _
                        GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerCommentary.m_HtmlCtl container window
                    hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
                    SelectionToClipboard(hContentWnd)
                End If
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                If (System.Environment.OSVersion.Version.Major < 5) Then
                    HtmlViewerDictionary.CopySelection()
                Else
                    HtmlViewerDictionary.Capture = True
                    Dim hFocusWnd As IntPtr = GetCapture()
                    HtmlViewerDictionary.Capture = False
                    Dim hContentWnd As IntPtr = _
                        GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerDictionary.m_HtmlCtl container window
                    hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
                    SelectionToClipboard(hContentWnd)
                End If
        End Select

        ' The word passes from the viewer to g_sCurrentWord only through the clipboard: the box is
        ' blanked, its handle is taken by the capture trick, and WM_PASTE fills it. The copy above
        ' has to finish before this paste.
        TextBoxTopics.Text = ""
        TextBoxTopics.Capture = True
        Dim hTextBoxTopicsFocusWnd As IntPtr = GetCapture()
        TextBoxTopics.Capture = False
        ' SendMessage waits for the text box to handle WM_PASTE, so the pasted text is already in
        ' place when the next line reads it; Trim then drops surrounding spaces, turning " grace "
        ' into "grace".
        SendMessage(hTextBoxTopicsFocusWnd, WM_PASTE, 0, 0)
        g_sCurrentWord = TextBoxTopics.Text.Trim

        ' Focus to definition tab
        TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageDictionary)

        ' Fill HTML viewer
        HtmlViewerDictionary.Clear()
        ' The dictionary viewer is filled directly here with the same page wrapper, rather than
        ' through ComboBoxDictionaries_SelectedIndexChanged; the tab switch comes first so the
        ' dictionary page is the one showing.
        HtmlViewerDictionary.SetText( _
            "<html><head>" + _
            "<style type=" + ControlChars.Quote + "text/css" + ControlChars.Quote + ">" + _
            "<!--" + _
            " .title {text-align: center; font-weight: bold; color: #009999}" + _
            "-->" + _
            "<!--" + _
            " .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}" + _
            "-->" + _
            "<!--" + _
            " .greek {font-size: 150%; color: #0000ff}" + _
            "-->" + _
            "<!--" + _
            " .hebrew {font-size: 150%; color: #0000ff; text-align: right}" + _
            "-->" + _
            "<!--" + _
            " .latin {font-size: 125%; color: #0000ff}" + _
            "-->" + _
            "<!--" + _
            " .yellow {background: #ffff99}" + _
            "-->" + _
            "<!--" + _
            " .olive {background: #ccff99}" + _
            "-->" + _
            "<!--" + _
            " .green {background: #99ffcc}" + _
            "-->" + _
            "<!--" + _
            " .aqua {background: #99ffff}" + _
            "-->" + _
            "<!--" + _
            " .blue {background: #99ccff}" + _
            "-->" + _
            "<!--" + _
            " .violet {background: #ccccff}" + _
            "-->" + _
            "<!--" + _
            " .plum {background: #ffccff}" + _
            "-->" + _
            "<!--" + _
            " .pink {background: #ffcccc}" + _
            "-->" + _
            "<!--" + _
            " .orange {background: #ffcc99}" + _
            "-->" + _
            "<!--" + _
            " .indent1 {margin-left: .125in}" + _
            "-->" + _
            "<!--" + _
            " .indent2 {margin-left: .25in}" + _
            "-->" + _
            "<!--" + _
            " .indent3 {margin-left: .375in}" + _
            "-->" + _
            "<!--" + _
            " .indent4 {margin-left: .5in}" + _
            "-->" + _
            "<!--" + _
            " .indent5 {margin-left: .625in}" + _
            "-->" + _
            "<!--" + _
            " body {font-size: 8pt}" + _
            "-->" + _
            "<!--" + _
            " p {font-size: 8pt}" + _
            "-->" + _
            "<!--" + _
            " i {font-style: italic; color: #666666}" + _
            "-->" + _
            "<!--" + _
            " sup {vertical-align: super; font-size: 75%}" + _
            "-->" + _
            "<!--" + _
            " table {border: thin solid #999999}" + _
            "-->" + _
            "<!--" + _
            " th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}" + _
            "-->" + _
            "<!--" + _
            " td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}" + _
            "-->" + _
            "</style>" + _
            "</head>" + _
            "<body link=" + ControlChars.Quote + "#009900" + ControlChars.Quote + " vlink=" + _
            ControlChars.Quote + "#009900" + ControlChars.Quote + ">" + _
            g_sBaseFont + _
            GetDictionaryText(g_sCurrentWord) + _
            "</body></html>")
    End Sub
#End Region

#Region " MenuItemPopupHtmlSearch_Click "
    ''' <summary>
    ''' Prepares and shows the search dialog seeded with the selected text, then on OK moves to the
    ''' chosen result. The selection is always copied from HtmlViewerBible, whichever tab is
    ''' visible.
    ''' </summary>
    Private Sub MenuItemPopupHtmlSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupHtmlSearch.Click
        On Error Resume Next

        ' The version test and handle walk are the same as in MenuItemPopupHtmlCopy_Click, but
        ' without the per-tab choice.
        If (System.Environment.OSVersion.Version.Major < 5) Then
            HtmlViewerBible.CopySelection()
        Else
            HtmlViewerBible.Capture = True
            Dim hFocusWnd As IntPtr = GetCapture()
            HtmlViewerBible.Capture = False
            Dim hContentWnd As IntPtr = _
                GetWindow(hFocusWnd, GW_CHILD) ' Get HtmlViewerBible.m_HtmlCtl container window
            hContentWnd = GetWindow(hContentWnd, GW_CHILD) ' Get the HTML Content window
            SelectionToClipboard(hContentWnd)
        End If

        ' See if the form has been loaded
        If (FormSearch Is Nothing) Then
            ' Created once and reused, so its book lists and any results left from the last
            ' opening stay until reset below.
            FormSearch = New SearchForm
        End If

        With FormSearch
            ' The label names the current Bible key, the one the search is run against.
            .LabelSearch.Text = "Search " + g_sBibleKey

            ' The start and end book lists are filled on the first opening only, detected by the
            ' start box being empty.
            If (.ComboBoxStart.Items.Count = 0) Then
                FillBooksComboBox(.ComboBoxStart, False)
                FillBooksComboBox(.ComboBoxEnd, False)
            End If

            ' Paste into search textbox
            .TextBoxSearch.Text = ""
            ' Same capture-and-paste route as the definition handler, so the search box opens
            ' holding the clipboard text just copied from the viewer.
            .TextBoxSearch.Capture = True
            Dim hFocusWnd As IntPtr = GetCapture()
            .TextBoxSearch.Capture = False
            SendMessage(hFocusWnd, WM_PASTE, 0, 0)

            ' Set default options
            .RadioButtonAll.Checked = True
            .CheckBoxPartial.Checked = False
            .TextBoxExclude.Text = ""

            ' The found count and results viewer are reset before each opening, so no earlier
            ' search shows until a new one runs.
            .LabelFound.Text = "0 verses found"
            .HtmlViewerSearch.ClearType = g_bClearType
            .HtmlViewerSearch.Clear()

            ' Set default start and end book
            .m_bSkip = True
            ' m_bSkip is True only while both ends are set to the current book, from g_nBookID,
            ' and is lowered at once after the two assignments.
            .ComboBoxStart.Text = GetBookTitle(g_nBookID)
            .ComboBoxEnd.Text = GetBookTitle(g_nBookID)
            .m_bSkip = False

            ' Add All books radio button is not checked will reset the combo
            ' boxes to 1 and 1. This is done by the RadioButtonAll_CheckChanged
            ' event.

            .RadioButtonBible.Checked = False
            .RadioButtonOld.Checked = False
            .RadioButtonNew.Checked = False

            With .ListBoxSearch
                .Items.Clear()
                ' DisplayMember makes the list show each item's Reference property, the same
                ' property the OK branch navigates to.
                .DisplayMember = "Reference"
            End With

            ' SearchList is cleared and the toolbar search buttons disabled before the dialog, so
            ' they stay disabled unless it returns OK with at least one result.
            SearchList.Clear()

            ToolBarButtonSearchPrevious.Enabled = False
            ToolBarButtonSearchNext.Enabled = False

            ' Work around for a bug in Windows CE.  When a menu hides a form, if a
            ' control on the form has focus or was last used, the text box will
            ' flicker.  The work around is to use the forms Close event to remove
            ' the forms child menu.
            .Menu = Nothing
        End With

        ' Work around for a Windows CE bug when a modal form tries to set focus
        ' to a control on the form or a control on the form is in focus and a
        ' modal form is shown.  The work around is to set the forms text property
        ' to "" before showing the modal form. (Form.ShowDialog)
        FormMain.Text = ""
        FormSearch.Text = "Pocket e-Sword"

        ' Show the form
        Dim nRet As Integer = FormSearch.ShowDialog()
        SetForegroundWindow(hMainWnd)
        ' On OK with results, the selected item is used, or the first one when nothing is
        ' selected; for example, with 12 verses found and no selection, item 0 is taken. OK with
        ' an empty list changes nothing.
        If (nRet = DialogResult.OK) Then
            Dim searchThis As SearchClass
            With FormSearch
                If (.ListBoxSearch.Items.Count > 0) Then
                    searchThis = CType(.ListBoxSearch.SelectedItem, SearchClass)
                    If searchThis Is Nothing Then
                        searchThis = CType(.ListBoxSearch.Items(0), SearchClass)
                    End If
                    ' SearchList is positioned on the same reference the view then moves to, and
                    ' only after that are the previous and next toolbar buttons enabled.
                    SearchList.SetIndex(searchThis.Reference)
                    MoveToReference(searchThis.Reference, False)
                    ToolBarButtonSearchPrevious.Enabled = True
                    ToolBarButtonSearchNext.Enabled = True
                End If
            End With
        Else
            With FormSearch
                ' On any result other than OK, the form and SearchList are reset only when the
                ' form's m_bSearchReset flag is set; otherwise they stay as the dialog left them
                ' until the next opening clears them.
                If (.m_bSearchReset) Then
                    .TextBoxSearch.Text = ""

                    ' Set default options
                    .RadioButtonAll.Checked = True
                    .CheckBoxPartial.Checked = False
                    .TextBoxExclude.Text = ""

                    .LabelFound.Text = "0 verses found"
                    .HtmlViewerSearch.Clear()

                    ' Add All books radio button is not checked will reset the combo
                    ' boxes to 1 and 1. This is done by the RadioButtonAll_CheckChanged
                    ' event.

                    .RadioButtonBible.Checked = False
                    .RadioButtonOld.Checked = False
                    .RadioButtonNew.Checked = False

                    With .ListBoxSearch
                        .Items.Clear()
                        .DisplayMember = "Reference"
                    End With

                    SearchList.Clear()

                    ToolBarButtonSearchPrevious.Enabled = False
                    ToolBarButtonSearchNext.Enabled = False
                End If
            End With
        End If
    End Sub
#End Region

#Region " MenuItemPopupHtmlSelectAll_Click "
    ''' <summary>
    ''' Selects all text in the visible tab's viewer; if the selected index matches none of the
    ''' three pages, nothing happens.
    ''' </summary>
    Private Sub MenuItemPopupHtmlSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupHtmlSelectAll.Click
        On Error Resume Next

        ' Determine which HTML viewer ActiveX control is currently running
        Select Case (TabControlResources.SelectedIndex)
            Case TabControlResources.TabPages.IndexOf(TabPageBible)
                HtmlViewerBible.SelectAll()
            Case TabControlResources.TabPages.IndexOf(TabPageCommentary)
                HtmlViewerCommentary.SelectAll()
            Case TabControlResources.TabPages.IndexOf(TabPageDictionary)
                HtmlViewerDictionary.SelectAll()
        End Select
    End Sub
#End Region

#Region " MenuItemPrayerRequests_Click "
    ''' <summary>
    ''' Opens the prayer dialog on today's date with that day's list loaded; the result of the
    ''' dialog is not read.
    ''' </summary>
    Private Sub MenuItemPrayerRequests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPrayerRequests.Click
        On Error Resume Next

        ' See if the form has been loaded
        If (FormPrayer Is Nothing) Then
            FormPrayer = New PrayerForm
        End If

        ' The date is set back to today on every opening and the list refilled for it, so an
        ' earlier date chosen last time is not kept.
        With FormPrayer
            ' Set current date
            .DateTimePickerPrayer.Value = DateTime.Today

            ' Load the prayers listbox
            .FillPrayersListBox(.DateTimePickerPrayer.Value)

            ' Set edit button
            .ButtonEdit.Enabled = IIf(.ListBoxPrayer.Items.Count >= 1, True, False)

            ' Set prayer box text
            .TextBoxPrayer.Text = ""
        End With

        ' Work around for a Windows CE bug when a modal form tries to set focus
        ' to a control on the form or a control on the form is in focus and a
        ' modal form is shown.  The work around is to set the forms text property
        ' to "" before showing the modal form. (Form.ShowDialog)
        FormMain.Text = ""
        FormPrayer.Text = "Pocket e-Sword"

        ' ShowDialog blocks here; the main window is brought forward once the prayer dialog
        ' closes.
        FormPrayer.ShowDialog()
        SetForegroundWindow(hMainWnd)
    End Sub
#End Region

#Region " MenuItemPrevious10_Click "
    ''' <summary>
    ''' Each PreviousN handler mirrors the next ones, taking N - 1 from m_nRabbitTrailIndex before
    ''' calling RabbitTrailPrevious, so Previous10 takes 9. No lower bound is checked before the
    ''' call.
    ''' </summary>
    Private Sub MenuItemPrevious10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPrevious10.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex - 9
        RabbitTrailPrevious()
    End Sub
#End Region

#Region " MenuItemPrevious1_Click "
    ''' <summary>
    ''' Previous1 takes no offset and leaves the whole step to RabbitTrailPrevious.
    ''' </summary>
    Private Sub MenuItemPrevious1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPrevious1.Click
        On Error Resume Next

        RabbitTrailPrevious()
    End Sub
#End Region

#Region " MenuItemPrevious2_Click "
    ''' <summary>
    ''' Previous2 takes 1; for example, an index of 6 reaches RabbitTrailPrevious as 5.
    ''' </summary>
    Private Sub MenuItemPrevious2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPrevious2.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex - 1
        RabbitTrailPrevious()
    End Sub
#End Region

#Region " MenuItemPrevious3_Click "
    ''' <summary>
    ''' Previous3 takes 2 before the shared step.
    ''' </summary>
    Private Sub MenuItemPrevious3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPrevious3.Click
        On Error Resume Next

        m_nRabbitTrailIndex = m_nRabbitTrailIndex - 2
        RabbitTrailPrevious()
    End Sub
#End Region

End Class
