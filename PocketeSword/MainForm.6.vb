' Handles main-form events that open modal dialogs (reference popup, About, reading plan, Bible
' options, devotional, text format) and the commands of the RichInkEditor menu. Each dialog
' handler follows the same order: create the shared form once, fill its combo boxes, seed them
' from the g_ globals, clear FormMain.Text, set the dialog caption, call ShowDialog, then call
' SetForegroundWindow(hMainWnd). Only an OK result copies choices back into the globals or moves
' the main view. Because the form instances are reused between calls, each handler sets every
' control it depends on again, instead of relying on what a previous handler left behind. The
' editor handlers pass straight through to RichInkEditor, and the zoom items keep exactly one of
' the four checked.
Option Strict Off
Option Explicit On

Imports Lantaro.Windows.Forms
Imports System.IO

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

	'*********************************************************
	' HotSpotClick Event
	'*********************************************************
    Private Sub HtmlViewerDictionary_HotSpotClick(ByRef Data As HTMLData) Handles HtmlViewerDictionary.HotSpotClick
		' On Error Resume Next makes any runtime error in this handler skip to the following
		' statement rather than propagate, so a failing step leaves later steps to run with
		' whatever state exists.
		On Error Resume Next

		Dim szTarget As String
        Dim nResult As Integer
		With Data

            ' Get the HotSpotTarget
            szTarget = .szTarget
            ' An empty hotspot target ends the handler before any form is created or any global is
            ' changed.
            If szTarget.Length = 0 Then Exit Sub

            ' Exit if no active Bible
            If Bibles.Count = 0 Then Exit Sub

            ' Create a frmPopup form if necessary
            If FormPopup Is Nothing Then FormPopup = New PopupForm

            ' Show the PopupForm with the results
            With FormPopup
                ' Load the Bibles into the ComboBoxResources
                .PictureButtonGo.Visible = True
                ' FormPopup is shared with the About handler, which hides these two controls, so
                ' they are made visible again here on every call.
                .ComboBoxResources.Visible = True

                ' Set the caption
                .LabelPopup.Text = szTarget.Replace("_", " ")

                ' Load and select the active Bible
                .m_bSkip = True
                ' The fill and the selection below happen while m_bSkip is True, and it goes back
                ' to False only after g_sPopupBibleKey and the combo agree.
                FillBiblesComboBox(.ComboBoxResources, False, False)
                ' After this assignment, an empty Text is treated as "saved key not found". The
                ' first item is then selected and written back to g_sPopupBibleKey. The
                ' Bibles.Count check above is the only guard in this handler before that index 0.
                .ComboBoxResources.Text = g_sPopupBibleKey
                If .ComboBoxResources.Text.Length = 0 Then
                    .ComboBoxResources.SelectedIndex = 0
                    g_sPopupBibleKey = .ComboBoxResources.Text
                End If
                .m_bSkip = False

                ' Populate the HtmlViewerPopup
                .HtmlViewerPopup.ClearType = g_bClearType
                ' Viewer display options are read from the globals on each open, so a change to
                ' g_bClearType or g_nHtmlTextSize takes effect the next time the popup is shown.
                .HtmlViewerPopup.ZoomLevel = g_nHtmlTextSize
                .HtmlViewerPopup.Clear()

                ' The page is a fixed style block, a body with link colours, then g_sBaseFont
                ' followed by the markup from GetPopupReference(szTarget, True). The About and
                ' devotional handlers repeat the same style block as separate literals, so editing
                ' one does not change the others.
                .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head>" & _
                 "<body link=""#009900"" vlink=""#009900"">" & _
                 g_sBaseFont & GetPopupReference(szTarget, True) & "</body></html>")

            End With

            ' Set the popup type
            g_PopupType = PopupTypes.ptReference
            ' Both globals are assigned before ShowDialog, so code that reads them while the
            ' dialog is open sees a reference popup opened from the main form.
            g_PopupParent = PopupParents.ppMain

            ' Enable the SIP
            FormMain.Text = ""

            FormPopup.Text = "Pocket e-Sword"
            ' ShowDialog blocks until the popup closes. Its result decides whether the main view
            ' navigates.
            nResult = FormPopup.ShowDialog

            ' Bring this window to the front for WM5+
            SetForegroundWindow(hMainWnd)

            ' This handler never assigns g_sPopupReference. Navigation uses whatever value it
            ' holds once the dialog has closed.
            If nResult = DialogResult.OK Then
                With FormPopup

                    ' Select the Reference in the Main form
                    TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageBible)
                    ' The Bible tab is selected first, so the move to the reference happens with
                    ' that tab showing.
                    MoveToReference(g_sPopupReference, False)

                End With
            End If
		End With
	End Sub

    ''' <summary>
    ''' The editor is resized only while its tab is selected. g_bEnableSIP is updated on every call.
    ''' With a scaler of 1 and a client height of 240, the editor gets 160 when the panel is enabled
    ''' and 216 when it is not. With a scaler of 2 and a height of 480, it gets 320 and 432.
    ''' </summary>
    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InputPanel1.EnabledChanged
		On Error Resume Next

		' Resize the editor
		If TabControlResources.SelectedIndex = TabControlResources.TabPages.IndexOf(TabPageEditor) Then
			If InputPanel1.Enabled Then
				RichInkEditor.Height = (TabPageEditor.ClientSize.Height - 80 * g_nResScaler)
			Else
				RichInkEditor.Height = (TabPageEditor.ClientSize.Height - 24 * g_nResScaler)
			End If
		End If

		' Update the SIP settings
		g_bEnableSIP = InputPanel1.Enabled
	End Sub

    ''' <summary>
    ''' The About page reuses FormPopup but hides the Bible controls, because the hotspot handler
    ''' left them visible. The dialog result is ignored.
    ''' </summary>
    Private Sub MenuItemAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemAbout.Click
		On Error Resume Next

		' Create a frmPopup form if necessary
		If FormPopup Is Nothing Then FormPopup = New PopupForm

		' Show the PopupForm with the results
        With FormPopup
            ' Hide the Bible selection controls
            .PictureButtonGo.Visible = False
            .ComboBoxResources.Visible = False

            ' Set the caption
            .LabelPopup.Text = "About Pocket e-Sword"

            ' Populate the HtmlViewerPopup
            .HtmlViewerPopup.ClearType = g_bClearType
            .HtmlViewerPopup.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerPopup.Clear()
            ' The About body is built the same way as the reference popup, with GetAboutText() in
            ' place of the reference markup.
            .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head>" & _
             "<body link=""#009900"" vlink=""#009900"">" & _
             g_sBaseFont & GetAboutText() & "</body></html>")
        End With

		' Set the popup type
		g_PopupType = PopupTypes.ptAbout
		' Marks the popup as the About page opened from the main form, before the dialog is shown.
		g_PopupParent = PopupParents.ppMain

		' Enable the SIP
		FormMain.Text = ""

        FormPopup.Text = "Pocket e-Sword"
        FormPopup.ShowDialog()

        ' Bring this window to the front for WM5+
        SetForegroundWindow(hMainWnd)
	End Sub

    ''' <summary>
    ''' Opens the reading-plan dialog. The Bible combo is refreshed on every open, but the readings
    ''' combo is filled only while it is empty.
    ''' </summary>
    Private Sub MenuItemBibleReading_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemBibleReading.Click
		On Error Resume Next

		' Create a frmReading form if necessary
		If FormReading Is Nothing Then FormReading = New ReadingForm

        ' Load and select the active Bible
        With FormReading
            ' The Bible combo is filled and selected while m_bSkip is True. If the saved
            ' g_sReadingBibleKey matches no item, the first Bible is chosen and stored back into
            ' the global.
            .m_bSkip = True
            FillBiblesComboBox(.ComboBoxBibles, False, False)
            .ComboBoxBibles.Text = g_sReadingBibleKey
            If .ComboBoxBibles.Text.Length = 0 Then
                .ComboBoxBibles.SelectedIndex = 0
                g_sReadingBibleKey = .ComboBoxBibles.Text
            End If
            .m_bSkip = False

            ' Fill the readings combobox if necessary
            If .ComboBoxReadings.Items.Count = 0 Then
                .m_bSkip = True
                ' On the first open, the readings list is filled under m_bSkip. Selecting the plan
                ' by name below then runs with m_bSkip already False.
                FillReadingsComboBox(.ComboBoxReadings)
                .m_bSkip = False

                ' The plan is selected by its file name without extension, so a path ending in
                ' plan.txt selects "plan".
                .ComboBoxReadings.Text = System.IO.Path.GetFileNameWithoutExtension(g_sReadingFilename)
            Else
                ' On later opens the wait cursor covers reloading the plan and redrawing the day,
                ' and is reset to Default at the end.
                Cursor.Current = Cursors.WaitCursor

                ' Load the active Reading Plan
                .LoadReadingPlan()

                ' Populate the HtmlViewerReading
                .HtmlViewerReading.ClearType = g_bClearType
                .HtmlViewerReading.ZoomLevel = g_nHtmlTextSize

                ' Display this reading
                .DisplayReading(.m_nReadingDay)

                ' Set the CheckBoxCompleted
                .m_bSkip = True
                ' The completed flag for m_nReadingDay is set while m_bSkip is True, and the flag
                ' is lowered again right after.
                .CheckBoxCompleted.Checked = .IsReadingCompleted(.m_nReadingDay)
                .m_bSkip = False

                .PictureBoxReading.Refresh()

                Cursor.Current = Cursors.Default
            End If
        End With

        ' Enable the SIP
        FormMain.Text = ""

        FormReading.Text = "Pocket e-Sword"
        ' The dialog result is not examined, so nothing is copied back here after the reading form
        ' closes.
        FormReading.ShowDialog()

        ' Bring this window to the front for WM5+
        SetForegroundWindow(hMainWnd)
	End Sub

    ''' <summary>
    ''' Prepares the Bible options dialog on its Compare tab. On OK, the Compare flags and the four
    ''' parallel Bible keys are written back to the volumes and globals.
    ''' </summary>
    Private Sub MenuItemBibleOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemBibleOptions.Click
		On Error Resume Next

		' Create a frmBible form if necessary
		If FormBible Is Nothing Then FormBible = New BibleForm

		' Load the Compare listview
        Dim nResult, i As Integer
        Dim lvi As ListViewItem
        Dim volume As VolumeClass

        With FormBible
            ' The Compare list is rebuilt from Bibles on every open, in collection order, so its
            ' item count matches Bibles.Count when the dialog closes.
            .ListViewCompare.Items.Clear()
            For Each volume In Bibles
                lvi = New ListViewItem(volume.Description)
                lvi.Checked = volume.Compare
                .ListViewCompare.Items.Add(lvi)
            Next

            .m_bSkip = True
            ' The first parallel combo is filled with False as its third argument, and the other
            ' three with True. Each combo that matches no saved key falls back to index 0 and
            ' stores that text into its g_sParallel global.
            FillBiblesComboBox(.ComboBoxBible1, False, False)
            .ComboBoxBible1.Text = g_sParallel1
            If .ComboBoxBible1.Text.Length = 0 Then
                .ComboBoxBible1.SelectedIndex = 0
                g_sParallel1 = .ComboBoxBible1.Text
            End If

            FillBiblesComboBox(.ComboBoxBible2, False, True)
            .ComboBoxBible2.Text = g_sParallel2
            If .ComboBoxBible2.Text.Length = 0 Then
                .ComboBoxBible2.SelectedIndex = 0
                g_sParallel2 = .ComboBoxBible2.Text
            End If

            FillBiblesComboBox(.ComboBoxBible3, False, True)
            .ComboBoxBible3.Text = g_sParallel3
            If .ComboBoxBible3.Text.Length = 0 Then
                .ComboBoxBible3.SelectedIndex = 0
                g_sParallel3 = .ComboBoxBible3.Text
            End If

            FillBiblesComboBox(.ComboBoxBible4, False, True)
            .ComboBoxBible4.Text = g_sParallel4
            If .ComboBoxBible4.Text.Length = 0 Then
                .ComboBoxBible4.SelectedIndex = 0
                g_sParallel4 = .ComboBoxBible4.Text
            End If
            .m_bSkip = False

            ' The Compare tab is forced to the front on every open, whichever tab was last used.
            .TabControlBible.SelectedIndex = .TabControlBible.TabPages.IndexOf(.TabPageCompare)
        End With

		' Enable the SIP
		FormMain.Text = ""

        FormBible.Text = "Pocket e-Sword"
        nResult = FormBible.ShowDialog()

        ' Bring this window to the front for WM5+
        SetForegroundWindow(hMainWnd)

        If nResult = DialogResult.OK Then
            With FormBible

                ' Each list item is matched back to a volume by Description, stopping at the first
                ' match. If two volumes share a description, only the first is updated each pass,
                ' so the second keeps its old Compare value.
                For i = 0 To Bibles.Count - 1
                    lvi = .ListViewCompare.Items(i)
                    For Each volume In Bibles
                        If (volume.Description = lvi.Text) Then
                            volume.Compare = lvi.Checked
                            Exit For
                        End If
                    Next
                Next

                ' Parallel
                g_sParallel1 = .ComboBoxBible1.Text
                g_sParallel2 = .ComboBoxBible2.Text
                g_sParallel3 = .ComboBoxBible3.Text
                g_sParallel4 = .ComboBoxBible4.Text

            End With

            ' The current reference is redrawn with True only when the active view key is
            ' "Compare" or "Parallel", because only those views use the settings changed here.
            If (g_sBibleKey = "Compare") Or (g_sBibleKey = "Parallel") Then
                MoveToReference(g_sCurrentReference, True)
            End If
        End If
	End Sub

    ''' <summary>
    ''' Opens the devotional dialog and renders the entry for today. The dialog result is ignored.
    ''' </summary>
    Private Sub MenuItemDailyDevotional_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemDailyDevotional.Click
		On Error Resume Next

		' Create a frmDevotional form if necessary
		If FormDevotional Is Nothing Then FormDevotional = New DevotionalForm

		' Load and select the active Devotional
        With FormDevotional
            ' Unlike the Bible combos, this fill is not wrapped in m_bSkip. A missing
            ' g_sDevotionalKey falls back to the first devotional and is stored.
            FillDevotionalsComboBox(.ComboBoxDevotionals)
            .ComboBoxDevotionals.Text = g_sDevotionalKey
            If .ComboBoxDevotionals.Text.Length = 0 Then
                .ComboBoxDevotionals.SelectedIndex = 0
                g_sDevotionalKey = .ComboBoxDevotionals.Text
            End If

            ' Set the date to today until it is changed by the user
            .DateTimePickerDevotional.Value = Date.Today
            .HtmlViewerDevotional.ClearType = g_bClearType
            .HtmlViewerDevotional.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerDevotional.Clear()

            ' The body text comes from GetDevotionalText for the picker's value, which was just
            ' set to today.
            .HtmlViewerDevotional.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head>" & _
                "<body link=""#009900"" vlink=""#009900"">" & _
                g_sBaseFont & _
                GetDevotionalText(.DateTimePickerDevotional.Value) & _
                "</body></html>")
        End With

        ' Enable the SIP
        FormMain.Text = ""

        FormDevotional.Text = "Pocket e-Sword"
        FormDevotional.ShowDialog()

        ' Bring this window to the front for WM5+
        SetForegroundWindow(hMainWnd)
	End Sub

    ''' <summary>
    ''' The four zoom handlers each check their own item and clear the other three. The mapping is
    ''' 75 to Small, 100 to Normal, 125 to Medium and 150 to Large. Adding a level means updating
    ''' all of these handlers.
    ''' </summary>
    Private Sub MenuItemEditor100_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditor100.Click
        On Error Resume Next

        MenuItemEditor75.Checked = False
        MenuItemEditor100.Checked = True
        MenuItemEditor125.Checked = False
        MenuItemEditor150.Checked = False

        RichInkEditor.ZoomLevel = RichInkZoomLevel.Normal
    End Sub

    Private Sub MenuItemEditor125_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditor125.Click
        On Error Resume Next

        MenuItemEditor75.Checked = False
        MenuItemEditor100.Checked = False
        MenuItemEditor125.Checked = True
        MenuItemEditor150.Checked = False

        RichInkEditor.ZoomLevel = RichInkZoomLevel.Medium
    End Sub

    Private Sub MenuItemEditor150_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditor150.Click
        On Error Resume Next

        MenuItemEditor75.Checked = False
        MenuItemEditor100.Checked = False
        MenuItemEditor125.Checked = False
        MenuItemEditor150.Checked = True

        RichInkEditor.ZoomLevel = RichInkZoomLevel.Large
    End Sub

    Private Sub MenuItemEditor75_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditor75.Click
        On Error Resume Next

        MenuItemEditor75.Checked = True
        MenuItemEditor100.Checked = False
        MenuItemEditor125.Checked = False
        MenuItemEditor150.Checked = False

        RichInkEditor.ZoomLevel = RichInkZoomLevel.Small
    End Sub

    Private Sub MenuItemEditorClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorClear.Click
        On Error Resume Next

        ' Clear empties only the editor. This handler writes nothing to g_sNoteFilename.
        RichInkEditor.Clear()
    End Sub

    Private Sub MenuItemEditorCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorCopy.Click
        On Error Resume Next

        RichInkEditor.Copy()
    End Sub

    Private Sub MenuItemEditorCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorCut.Click
        On Error Resume Next

        RichInkEditor.Cut()
    End Sub

    ''' <summary>
    ''' Copy and Cut are enabled only when the selection is non-empty. A Nothing selection and an
    ''' empty one both disable them. Paste, Undo and Redo are left as they are.
    ''' </summary>
    Private Sub MenuItemEditorEdit_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorEdit.Popup
        On Error Resume Next

        If RichInkEditor.SelectedText IsNot Nothing Then
            If RichInkEditor.SelectedText.Length > 0 Then
                MenuItemEditorCopy.Enabled = True
                MenuItemEditorCut.Enabled = True
            Else
                MenuItemEditorCopy.Enabled = False
                MenuItemEditorCut.Enabled = False
            End If
        Else
            MenuItemEditorCopy.Enabled = False
            MenuItemEditorCut.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the format dialog and applies the choices to the editor selection. In this dialog, a
    ''' blank entry or an indeterminate box means "leave unchanged".
    ''' </summary>
    Private Sub MenuItemEditorFormat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorFormat.Click
		' The buffer is declared before On Error Resume Next, and EnumerateFonts fills it with the
		' font names.
		Dim buffer As New System.Text.StringBuilder(1024)
		On Error Resume Next

		Dim szFont() As String
		Dim idx, nCount, nResult As Integer
		Dim szFontFamily As String
		Dim fontnew As Font
		Dim nSize As Single
		Dim nStyle As Integer
		Dim hdc As IntPtr

		' Disabling InputPanel1 raises its EnabledChanged event, and the handler above then
		' resizes the editor and sets g_bEnableSIP again.
		If g_bEnableSIP Then
			g_bEnableSIP = False
			InputPanel1.Enabled = g_bEnableSIP
		End If

		' Create a frmFormat form if necessary
		If FormFormat Is Nothing Then FormFormat = New FormatForm

        With FormFormat
            ' Fill the font ComboBox
            If .ComboBoxFont.Items.Count = 0 Then
                ' EnumerateFonts receives the value GetCapture returns while RichInkEditor holds
                ' the capture. The capture is released straight afterwards.
                RichInkEditor.Capture = True
                hdc = GetCapture()
                RichInkEditor.Capture = False
                nCount = EnumerateFonts(hdc, buffer)
                ' The names are split on Chr(58) and sorted. Items 1 to nCount are added, skipping
                ' index 0. For example, if the buffer held A:B: with nCount 2, the split gives A,
                ' B and an empty piece. Sorting puts the empty piece first, so A and B are added.
                szFont = buffer.ToString.Split(Chr(58))
                Array.Sort(szFont)
                With .ComboBoxFont
                    ' The leading " " item is the "no change" choice that the apply step tests
                    ' for.
                    .Items.Add(" ")
                    For idx = 1 To nCount
                        .Items.Add(szFont(idx))
                    Next
                End With
            End If
            ' The size and colour lists are built only once, the first time the shared FormFormat
            ' is used.
            If .ComboBoxSize.Items.Count = 0 Then
                With .ComboBoxSize
                    .Items.Add(" ")
                    .Items.Add("8")
                    .Items.Add("9")
                    .Items.Add("10")
                    .Items.Add("11")
                    .Items.Add("12")
                    .Items.Add("14")
                    .Items.Add("16")
                    .Items.Add("20")
                    .Items.Add("24")
                End With
            End If
            If .ComboBoxColor.Items.Count = 0 Then
                With .ComboBoxColor
                    .Items.Add(" ")
                    .Items.Add("Black")
                    .Items.Add("Maroon")
                    .Items.Add("Green")
                    .Items.Add("Olive")
                    .Items.Add("Navy")
                    .Items.Add("Purple")
                    .Items.Add("Teal")
                    .Items.Add("Gray")
                    .Items.Add("Silver")
                    .Items.Add("Red")
                    .Items.Add("Lime")
                    .Items.Add("Yellow")
                    .Items.Add("Blue")
                    .Items.Add("Fuchsia")
                    .Items.Add("Aqua")
                End With
            End If

            ' Populate the form
            .ComboBoxFont.Text = " "
            .ComboBoxSize.Text = " "
            .ComboBoxColor.Text = " "
            .CheckBoxBold.CheckState = CheckState.Indeterminate
            .CheckBoxItalic.CheckState = CheckState.Indeterminate
            .CheckBoxUnderline.CheckState = CheckState.Indeterminate
        End With

		' Enable the SIP
		FormMain.Text = ""

        FormFormat.Text = "Pocket e-Sword"
        nResult = FormFormat.ShowDialog()

        ' Bring this window to the front for WM5+
        SetForegroundWindow(hMainWnd)

		' Apply the selected format
		If nResult = DialogResult.OK Then
			With FormFormat

                ' Set the color
                If Not (.ComboBoxColor.Text = " ") Then
                    Select Case .ComboBoxColor.Text

                        Case "Black"
                            RichInkEditor.SelectionColor = Color.Black

                        Case "Maroon"
                            RichInkEditor.SelectionColor = Color.Maroon

                        Case "Green"
                            RichInkEditor.SelectionColor = Color.Green

                        Case "Olive"
                            RichInkEditor.SelectionColor = Color.Olive

                        Case "Navy"
                            RichInkEditor.SelectionColor = Color.Navy

                        Case "Purple"
                            RichInkEditor.SelectionColor = Color.Purple

                        Case "Teal"
                            RichInkEditor.SelectionColor = Color.Teal

                        Case "Gray"
                            RichInkEditor.SelectionColor = Color.Gray

                        Case "Silver"
                            RichInkEditor.SelectionColor = Color.Silver

                        Case "Red"
                            RichInkEditor.SelectionColor = Color.Red

                        Case "Lime"
                            RichInkEditor.SelectionColor = Color.Lime

                        Case "Yellow"
                            RichInkEditor.SelectionColor = Color.Yellow

                        Case "Blue"
                            RichInkEditor.SelectionColor = Color.Blue

                        Case "Fuchsia"
                            RichInkEditor.SelectionColor = Color.Fuchsia

                        Case "Aqua"
                            RichInkEditor.SelectionColor = Color.Aqua

                    End Select
                End If

				' Change the font
				If Not (.ComboBoxFont.Text = " ") Then
					szFontFamily = .ComboBoxFont.Text
				Else
					szFontFamily = RichInkEditor.SelectionFont.Name
				End If
				If Not (.ComboBoxSize.Text = " ") Then
					' CSng converts the chosen size text, such as "14", into a point size of 14.
					nSize = CSng(.ComboBoxSize.Text)
				Else
					nSize = RichInkEditor.SelectionFont.Size
				End If

				' Change the font style
				nStyle = 0
				If (.CheckBoxBold.CheckState = CheckState.Checked) Then nStyle = nStyle Or FontStyle.Bold
				If (.CheckBoxItalic.CheckState = CheckState.Checked) Then nStyle = nStyle Or FontStyle.Italic
				If .CheckBoxUnderline.CheckState = CheckState.Checked Then nStyle = nStyle Or FontStyle.Underline
				' A new font is applied only if a style bit is set or a font or size was chosen.
				' With every box unchecked and font and size left blank, the selection is not
				' changed.
				If (nStyle > 0) Or (Not (.ComboBoxFont.Text = " ")) Or (Not (.ComboBoxSize.Text = " ")) Then
					fontnew = New Font(szFontFamily, nSize, CType(nStyle, FontStyle))

					RichInkEditor.SelectionFont = fontnew
				End If
			End With
		End If
	End Sub

    ''' <summary>
    ''' Creates a new note. The chosen path becomes g_sNoteFilename and its folder becomes
    ''' g_sNotesPath, and the emptied editor is saved there at once.
    ''' </summary>
    Private Sub MenuItemEditorNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorNew.Click
        Dim dlgFile As New SaveFileDialog
		On Error Resume Next

		' Make rtf the default file extension
        With dlgFile
            .Filter = "Rich Text Files (*.rtf)|*.rtf"
            .FilterIndex = 1
        End With

        If dlgFile.ShowDialog() = DialogResult.OK Then
            g_sNoteFilename = dlgFile.FileName
            g_sNotesPath = Path.GetDirectoryName(g_sNoteFilename)
            RichInkEditor.Clear()
            ' The empty file is written with the PocketWordText stream type, even though the
            ' dialog filters on .rtf.
            RichInkEditor.SaveFile(g_sNoteFilename, RichInkStreamType.PocketWordText)

            ' The file list is refilled before the new note is selected, so that its name, without
            ' extension, is present as an item.
            FillFilesComboBox(ComboBoxFiles)
            ComboBoxFiles.Text = System.IO.Path.GetFileNameWithoutExtension(g_sNoteFilename)
        End If
        ' The dialog is disposed whether the user pressed OK or cancelled.
        dlgFile.Dispose()
    End Sub

    Private Sub MenuItemEditorPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorPaste.Click
        On Error Resume Next

        ' Paste is sent to the editor without checking clipboard contents, because no popup
        ' handler enables or disables it.
        RichInkEditor.Paste()
    End Sub

    Private Sub MenuItemEditorRedo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorRedo.Click
        On Error Resume Next

        RichInkEditor.Redo()
    End Sub

    Private Sub MenuItemEditorSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorSelectAll.Click
        On Error Resume Next

        RichInkEditor.SelectAll()
    End Sub

    ''' <summary>
    ''' Undo and Redo are forwarded without any availability check, unlike Copy and Cut, which the
    ''' Edit popup enables or disables.
    ''' </summary>
    Private Sub MenuItemEditorUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditorUndo.Click
        On Error Resume Next

        RichInkEditor.Undo()
    End Sub

End Class
