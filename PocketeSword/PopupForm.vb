''' <summary>
''' A popup dialog that shows either a scripture passage or a lexicon entry as HTML, with a combo
''' box for picking the source and a header strip holding Go and Ok picture buttons. Hotspot links
''' inside the viewer open a second instance, FormPopup2, modally; g_PopupType is saved before that
''' and restored after, since both instances read it. The chosen source keys live in globals, so
''' they are shared by every popup, and m_bSkip stops the combo box handler from reloading while the
''' list is being filled. Hot keys are registered on activation and released on deactivation, so Up
''' and Down page whichever popup is active. Every handler runs under On Error Resume Next, so
''' failing steps are skipped silently.
''' </summary>
Public Class PopupForm

    Public Sub New()
        MyBase.New()
        On Error Resume Next

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler HotKeyHandler.UpKeyPress, AddressOf Me.UpKeyPress
        AddHandler HotKeyHandler.DownKeyPress, AddressOf Me.DownKeyPress
        ' The Ok button is only a local variable, so once the handler is attached nothing in this
        ' class refers to it again.
        Dim Ok As New Pocket_e_Sword.PictureButton
        With PictureButtonGo
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Both buttons are 20 units square at y = 2 within the 24-unit header strip, placed
            ' side by side at x = 198 and x = 218; at a scaler of 2 the Go button covers (396, 4)
            ' to (436, 44).
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' A scaler of exactly 1 uses the small embedded icons; any other value uses the 32
            ' variants.
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.go.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.go32.ico"))
            End If
            AddHandler .Click, AddressOf Me.PictureButtonGo_Click
        End With

        With Ok
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf Me.PictureButtonOk_Click
        End With

    End Sub

    ''' <summary>
    ''' Each popup instance owns its own hot key window, so a nested popup registers and releases
    ''' its keys independently of this one.
    ''' </summary>
    Private HotKeyHandler As New MessageWin
    Private Sub PopupForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next
        ' Registering here and unregistering in Deactivate means only the active popup responds to
        ' the Up and Down hot keys; opening FormPopup2 deactivates this form first.
        Me.HotKeyHandler.RegisterHotKeys()
        ' Focus goes to the viewer's inner window so it receives keyboard input as soon as the
        ' popup appears.
        SetFocusOnHtmlViewer(Me.HtmlViewerPopup)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub PopupForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        On Error Resume Next
        Me.HotKeyHandler.UnregisterHotKeys()
    End Sub

    Private Sub PopupForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next

        ' At scaler 1 a one-pixel line is drawn at y = 24; otherwise a rectangle scaler pixels
        ' thick starts at 24 × scaler, e.g. y = 48 with height 2 at a scaler of 2, so the
        ' separator keeps pace with the scaled header.
        If g_nResScaler = 1 Then
            Dim penLine As New Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, 1 * g_nResScaler)
            brushLine.Dispose()
        End If

    End Sub

    Private Sub PopupForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        ' Panel and viewer take the client area below the 24-unit header; with a scaler of 2 and a
        ' 480 × 536 client, the panel becomes 480 × 488 and the viewer 484 × 488, two scaled units
        ' wider than the client.
        With Me.PanelPopup
            .Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - 24 * g_nResScaler)
        End With
        With Me.HtmlViewerPopup
            .Size = New Size(Me.ClientSize.Width + 2 * g_nResScaler, Me.ClientSize.Height - 24 * g_nResScaler)
        End With

    End Sub

    ''' <summary>
    ''' Set to True while the combo box is filled and preselected in code, so that
    ''' SelectedIndexChanged ignores those changes and nothing reloads until the user picks an
    ''' entry.
    ''' </summary>
    Public m_bSkip As Boolean = False
    Public PictureButtonGo As New Pocket_e_Sword.PictureButton
    Private Sub ComboBoxResources_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxResources.SelectedIndexChanged
        On Error Resume Next

        If Me.m_bSkip Then
            Exit Sub
        End If

        ' Each branch stops if no key has been stored yet or if the selection equals the stored
        ' key, so reselecting the current source does no work. The new key is written to the
        ' shared global before the reload, so it also becomes the default for later popups.
        If g_PopupType = PopupTypes.ptReference Then
            If g_sPopupBibleKey.Length = 0 Then Exit Sub
            If g_sPopupBibleKey = Me.ComboBoxResources.Text Then Exit Sub
            g_sPopupBibleKey = Me.ComboBoxResources.Text
            ' The viewer is cleared and DoEvents lets it repaint empty before the slower lookup
            ' fills it again.
            Me.HtmlViewerPopup.Clear()
            System.Windows.Forms.Application.DoEvents()

            ' The page is the stylesheet, then g_sBaseFont, then the lookup result for the label
            ' text; here the second argument is True, whereas the initial load from a hotspot
            ' passes False.
            Me.HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & Pocket_e_Sword.GetPopupReference(Me.LabelPopup.Text, True) & "</body></html>")

        ElseIf g_PopupType = PopupTypes.ptStrong Then
            If g_sPopupStrongKey.Length = 0 Then Exit Sub
            If g_sPopupStrongKey = Me.ComboBoxResources.Text Then Exit Sub
            g_sPopupStrongKey = Me.ComboBoxResources.Text
            Me.HtmlViewerPopup.Clear()
            System.Windows.Forms.Application.DoEvents()

            Me.HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & Pocket_e_Sword.GetPopupStrong(Me.LabelPopup.Text, True) & "</body></html>")

        End If

    End Sub

    Private Sub ContextMenuPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopup.Popup
        On Error Resume Next

        ' On older systems the clipboard is emptied first so that any CF_UNICODETEXT found after
        ' CopySelection can only come from the current selection.
        If Environment.OSVersion.Version.Major < 5 Then
            Call OpenClipboard(0)
            EmptyClipboard()
            CloseClipboard()
        End If

        Dim hCaptureWnd, hWin As IntPtr
        Dim bSelected As Boolean
        ' Below version 5 the selection is copied to the clipboard and detected there; from
        ' version 5 on the inner viewer window is located and queried directly.
        If Environment.OSVersion.Version.Major < 5 Then
            Me.HtmlViewerPopup.CopySelection()
        Else
            ' Setting Capture makes GetCapture return the viewer's window handle. GetWindow with
            ' GW_CHILD is then applied twice to step down two child levels to the inner window that
            ' holds the selection.
            Me.HtmlViewerPopup.Capture = True
            hCaptureWnd = GetCapture()
            Me.HtmlViewerPopup.Capture = False
            hWin = GetWindow(hCaptureWnd, GW_CHILD)
            hWin = GetWindow(hWin, GW_CHILD)
        End If

        If Environment.OSVersion.Version.Major < 5 Then
            OpenClipboard(0)
            Dim hClipMem As IntPtr = GetClipboardData(CF_UNICODETEXT)
            CloseClipboard()
            ' A nonzero CF_UNICODETEXT handle after the copy means the copy put text there, which
            ' is taken to mean something was selected.
            bSelected = IIf(hClipMem.ToInt32 = 0, False, True)
        Else
            bSelected = IsSelected(hWin)
        End If
        ' Copy is enabled only when a selection was detected, so the menu never offers Copy with
        ' nothing to copy.
        If Not bSelected Then
            Me.MenuItemPopupCopy.Enabled = False
        Else
            Me.MenuItemPopupCopy.Enabled = True
        End If

    End Sub

    Private Sub HtmlViewerPopup_HotSpotClick(ByRef Data As Lantaro.Windows.Forms.HTMLData) Handles HtmlViewerPopup.HotSpotClick
        On Error Resume Next

        Dim sMessage As String = Data.szTarget
        ' An empty hotspot target opens nothing; with no Bibles loaded, neither kind of popup is
        ' opened either.
        If sMessage.Length = 0 Then Exit Sub

        'lookup bible here...
        If Bibles.Count = 0 Then Exit Sub
        ' The nested popup is created once and then reused for every later hotspot click.
        If FormPopup2 Is Nothing Then FormPopup2 = New PopupForm
        ' The nested popup overwrites g_PopupType while it is shown; the saved value is put back
        ' after ShowDialog returns, so this form's combo box handler again sees its own type.
        Dim nOuterPopupType As PopupTypes = g_PopupType

        ' The target counts as a passage reference when a colon appears at character 5 or later
        ' (binary compare); for example "John_3:16" has its colon at position 7 and takes this
        ' branch, showing "John 3:16" in the label. Anything else is looked up as a lexicon entry.
        Dim nPosition2 As Integer = InStr(5, sMessage, ":", 0)
        If nPosition2 > 0 Then
            'lookup bible here...
            With FormPopup2
                ' The Go button is hidden in nested popups, so only the outer popup can end with
                ' DialogResult.OK.
                .PictureButtonGo.Visible = False
                .ComboBoxResources.Visible = True
                .LabelPopup.Text = sMessage.Replace("_", " ")

                .m_bSkip = True
                FillBiblesComboBox(.ComboBoxResources, False, False)
                ' The shared key selects the last used Bible; if that leaves Text empty, the first
                ' entry is selected and becomes the new shared key.
                .ComboBoxResources.Text = g_sPopupBibleKey
                If .ComboBoxResources.Text.Length = 0 Then
                    .ComboBoxResources.SelectedIndex = 0
                    g_sPopupBibleKey = .ComboBoxResources.Text
                End If
                .m_bSkip = False

                .HtmlViewerPopup.ClearType = g_bClearType
                .HtmlViewerPopup.ZoomLevel = g_nHtmlTextSize
                .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & Pocket_e_Sword.GetPopupReference(sMessage, False) & "</body></html>")
            End With
            g_PopupType = PopupTypes.ptReference
        Else
            With FormPopup2
                ' Same setup as the reference branch, but the label keeps the raw target and the
                ' list is filled with dictionaries, keyed by g_sPopupStrongKey.
                .PictureButtonGo.Visible = False
                .ComboBoxResources.Visible = True
                .LabelPopup.Text = sMessage

                .m_bSkip = True
                FillDictionariesComboBox(.ComboBoxResources, True)
                .ComboBoxResources.Text = g_sPopupStrongKey
                If .ComboBoxResources.Text.Length = 0 Then
                    .ComboBoxResources.SelectedIndex = 0
                    g_sPopupStrongKey = .ComboBoxResources.Text
                End If
                .m_bSkip = False

                .HtmlViewerPopup.ClearType = g_bClearType
                .HtmlViewerPopup.ZoomLevel = g_nHtmlTextSize
                .HtmlViewerPopup.Clear()
                .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & Pocket_e_Sword.GetPopupStrong(.LabelPopup.Text, False) & "</body></html>")
            End With
            g_PopupType = PopupTypes.ptStrong
        End If

        ' The title passes from the outer popup to the nested one while it is shown;
        ' PictureButtonOk_Click in the nested form passes it back.
        FormPopup.Text = ""
        FormPopup2.Text = "Pocket e-Sword"
        ' ShowDialog blocks until the nested popup closes, so the restore on the next line runs
        ' only after that.
        FormPopup2.ShowDialog()
        g_PopupType = nOuterPopupType

    End Sub

    Private Sub MenuItemPopupCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupCopy.Click
        On Error Resume Next

        ' Copying follows the same version split as the context menu check: below version 5 the
        ' viewer copies its own selection, otherwise the inner window's selection is sent to the
        ' clipboard.
        If Environment.OSVersion.Version.Major < 5 Then
            Me.HtmlViewerPopup.CopySelection()
        Else
            Me.HtmlViewerPopup.Capture = True
            Dim hCaptureWnd As IntPtr = GetCapture()
            Me.HtmlViewerPopup.Capture = False
            Dim hWin As IntPtr = GetWindow(hCaptureWnd, GW_CHILD)
            hWin = GetWindow(hWin, GW_CHILD)

            SelectionToClipboard(hWin)
        End If

    End Sub

    Private Sub MenuItemPopupSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupSelectAll.Click
        On Error Resume Next

        Me.HtmlViewerPopup.SelectAll()

    End Sub

    Private Sub PictureButtonGo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        FormPopup.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' Returns OK to whatever showed this popup and passes the title back to the main form.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        ' An empty FormPopup title means this is the nested popup closing, so the title goes back
        ' to FormPopup and the parent switch is skipped. The single-line If makes every statement
        ' after Then, including the GoTo, conditional.
        If FormPopup.Text = "" Then FormPopup2.Text = "" : FormPopup.Text = "Pocket e-Sword" : GoTo lExit
        ' Closing the outer popup hands the title back to the form recorded in g_PopupParent; any
        ' value not listed leaves every title unchanged.
        Select Case g_PopupParent
            Case PopupParents.ppMain
                FormPopup.Text = ""
                FormMain.Text = "Pocket e-Sword"
            Case PopupParents.ppDevotional
                FormPopup.Text = ""
                FormDevotional.Text = "Pocket e-Sword"
            Case PopupParents.ppReading
                FormPopup.Text = ""
                FormReading.Text = "Pocket e-Sword"
            Case PopupParents.ppSearch
                FormPopup.Text = ""
                FormSearch.Text = "Pocket e-Sword"
            Case PopupParents.ppVerseNote
                FormPopup.Text = ""
                FormVerseNote.Text = "Pocket e-Sword"
        End Select

lExit:
        ' Ok always closes with Cancel, whether the popup is nested or not, which is how it
        ' differs from Go.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub DownKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Me.HtmlViewerPopup.PageDown()

    End Sub

    Private Sub SetFocusOnHtmlViewer(ByVal objHtmlViewer As Lantaro.Windows.Forms.HTMLViewer)
        On Error Resume Next


        ' Turning Capture on and off makes GetCapture return the viewer's handle; two GW_CHILD
        ' steps then reach the inner window that is sent WM_SETFOCUS directly.
        objHtmlViewer.Capture = True
        Dim hCaptureWnd As IntPtr = GetCapture()
        objHtmlViewer.Capture = False
        Dim hWin As IntPtr = GetWindow(hCaptureWnd, GW_CHILD)
        hWin = GetWindow(hWin, GW_CHILD)
        SendMessage(hWin, WM_SETFOCUS, 0, 0)

    End Sub

    Private Sub UpKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Me.HtmlViewerPopup.PageUp()

    End Sub

End Class
