' Shows a devotional page for the date picked on the form, inside an HTML viewer. The constructor
' builds the OK button and the date picker in code after InitializeComponent, multiplying every
' coordinate by g_nResScaler. Picking a devotional in the combo box or closing the date picker
' rebuilds the page: a fixed stylesheet, then g_sBaseFont, then GetDevotionalText for the picker's
' date. Tapping a link in the page fills the shared popup form with that reference and shows it
' modally. Up and down hot keys page the viewer, and they are registered only while the form is
' active.
Option Explicit On
Option Strict On

Imports System.Data.SqlServerCe
Imports Lantaro.Windows.Forms

Partial Public Class DevotionalForm
    ''' <summary>
    ''' Created in the constructor rather than the designer. WithEvents connects the CloseUp handler
    ''' once the field is assigned.
    ''' </summary>
    Friend WithEvents DateTimePickerDevotional As DateTimePickerControl.DateTimePicker
    ''' <summary>
    ''' While True, ComboBoxDevotionals changes are ignored, so the list can be filled or its text
    ''' set without reloading the page.
    ''' </summary>
    Public m_bSkip As Boolean = False
    Private HotKeyHandler As New MessageWin

    Public Sub New()
        MyBase.New()
        ' Any failing step below, such as loading an icon, is skipped and construction carries on.
        On Error Resume Next
        InitializeComponent()
        'Add any constructor code after InitializeComponent call
        'UpKeyPress Event
        AddHandler HotKeyHandler.UpKeyPress, AddressOf UpKeyPress
        'DownKeyPress Event
        AddHandler HotKeyHandler.DownKeyPress, AddressOf DownKeyPress


        ' Not a designer control, so its Click handler is attached by hand below.
        Dim pbOK As New PictureButton
        Me.DateTimePickerDevotional = New DateTimePickerControl.DateTimePicker

        With pbOK
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' With g_nResScaler = 2 the button sits at (436, 4) and is 40×40, ending at y = 44.
            .Bounds = New System.Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            'Set Picture
            If g_nResScaler = 1 Then
                ' A scaler of 1 uses ok.ico and any other value uses ok32.ico. The names must
                ' match the embedded resource names exactly.
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        With Me.DateTimePickerDevotional
            .Parent = Me
            ' Spans x = 108 to 236 and y = 28 to 48 in scaler-1 units, inside the 52-unit header
            ' that the resize handler reserves.
            .Bounds = New System.Drawing.Rectangle(108 * g_nResScaler, 28 * g_nResScaler, 128 * g_nResScaler, 20 * g_nResScaler)
            .CustomFormat = "MMMM d, yyyy"
            .Format = DateTimePickerControl.DateTimePickerFormat.Custom
        End With
    End Sub

    Private Sub DevotionalForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next
        ' Paired with Deactivate, so the hot keys are held only while this form is active.
        HotKeyHandler.RegisterHotKeys()
    End Sub

    Private Sub DevotionalForm_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        On Error Resume Next
        HotKeyHandler.UnregisterHotKeys()
    End Sub

    Private Sub DevotionalForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next
        ' Draws the header separator at 24 units, between the OK button (ends at 22) and the date
        ' picker (starts at 28). With a scaler of 2 it fills a 2-pixel band at y = 48, because a
        ' pen line would stay 1 pixel thick.
        If g_nResScaler = 1 Then
            Dim penLine As New System.Drawing.Pen(System.Drawing.Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If
    End Sub

    Private Sub DevotionalForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        'On Resize Event
        Me.PanelDevotional.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - 52 * g_nResScaler)
        Me.HtmlViewerDevotional.Size = New System.Drawing.Size(Me.ClientSize.Width + 2 * g_nResScaler, Me.ClientSize.Height - 52 * g_nResScaler)
    End Sub

    Private Sub ComboBoxDevotionals_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDevotionals.SelectedIndexChanged
        ' Checked before anything else, so filling the combo box never triggers a reload.
        If m_bSkip Then Exit Sub
        On Error Resume Next
        ' An empty g_sDevotionalKey means no devotional is current yet, and a selection then does
        ' nothing.
        If g_sDevotionalKey.Length = 0 Then Exit Sub

        ' Choosing the entry already shown does not reload the page.
        If g_sDevotionalKey = Me.ComboBoxDevotionals.Text Then Exit Sub
        g_sDevotionalKey = Me.ComboBoxDevotionals.Text
        ' Lets pending window messages finish before the slower clear and render.
        System.Windows.Forms.Application.DoEvents()
        Me.HtmlViewerDevotional.Clear()
        ' The date comes from the picker. The combo box only changes g_sDevotionalKey before the
        ' page is rebuilt.
        Me.HtmlViewerDevotional.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetDevotionalText(Me.DateTimePickerDevotional.Value) & "</body></html>")
    End Sub

    Private Sub ContextMenuPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopup.Popup
        On Error Resume Next
        ' Empties the clipboard first, so the later check sees only text copied from this viewer.
        Call OpenClipboard(IntPtr.Zero)
        Call EmptyClipboard()
        Call CloseClipboard()

        'Check whether there is text selected
        Dim bSelected As Boolean
        Dim htmlText As IntPtr
        Dim htmlSel As IntPtr = Nothing
        ' Below OS major version 5 the viewer's own CopySelection is used. Otherwise Capture is
        ' set briefly so GetCapture returns the viewer's window handle. Two GW_CHILD steps then
        ' reach the inner window that holds the selection.
        If Environment.OSVersion.Version.Major < 5 Then
            HtmlViewerDevotional.CopySelection()
        Else
            Me.HtmlViewerDevotional.Capture = True
            htmlText = GetCapture()
            Me.HtmlViewerDevotional.Capture = False
            htmlSel = GetWindow(htmlText, GW_CHILD)
            htmlSel = GetWindow(htmlSel, GW_CHILD)
            Call SelectionToClipboard(htmlSel)
        End If


        ' On the older path a selection counts as present when the clipboard now holds a non-zero
        ' Unicode text handle. The other path asks IsSelected about the inner window.
        If Environment.OSVersion.Version.Major < 5 Then
            bSelected = OpenClipboard(IntPtr.Zero)
            htmlSel = GetClipboardData(CF_UNICODETEXT)
            bSelected = CloseClipboard()
            bSelected = CBool(IIf(htmlSel.ToInt32 <> 0, True, False))
        Else
            bSelected = IsSelected(htmlSel)
        End If

        ' Copy is enabled only when some text is selected.
        If Not bSelected Then
            Me.MenuItemPopupCopy.Enabled = False
        Else
            Me.MenuItemPopupCopy.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reloads for the chosen date every time, with no check against the current page.
    ''' </summary>
    Private Sub DateTimePickerDevotional_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerDevotional.CloseUp
        On Error Resume Next
        System.Windows.Forms.Application.DoEvents()
        Me.HtmlViewerDevotional.Clear()
        Me.HtmlViewerDevotional.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetDevotionalText(Me.DateTimePickerDevotional.Value) & "</body></html>")

    End Sub

    Private Sub HtmlViewerDevotional_HotSpotClick(ByRef Data As Lantaro.Windows.Forms.HTMLData) Handles HtmlViewerDevotional.HotSpotClick
        'Reference
        On Error Resume Next
        Dim sTarget As String = Data.szTarget
        ' Links with no target, or no loaded Bibles, open nothing.
        If sTarget.Length = 0 Then Exit Sub
        If Bibles.Count = 0 Then Exit Sub

        ' The popup form is created once and reused.
        If FormPopup Is Nothing Then FormPopup = New PopupForm

        With FormPopup
            .PictureButtonGo.Visible = False
            .ComboBoxResources.Visible = True
            .LabelPopup.Text = sTarget.Replace("_", " ")

            ' Held True while the Bible list is filled and its text set, then cleared.
            .m_bSkip = True
            FillBiblesComboBox(.ComboBoxResources, False, False)
            .ComboBoxResources.Text = g_sPopupBibleKey
            ' If g_sPopupBibleKey is not in the list, the text stays empty. The first entry is
            ' then selected and saved back as the key.
            If .ComboBoxResources.Text.Length = 0 Then
                .ComboBoxResources.SelectedIndex = 0
                g_sPopupBibleKey = .ComboBoxResources.Text
            End If
            .m_bSkip = False

            ' The popup uses the same text rendering and zoom settings as the rest of the program.
            .HtmlViewerPopup.ClearType = g_bClearType
            .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, Lantaro.Windows.Forms.ZoomLevels)
            .HtmlViewerPopup.Clear()
            .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}--><!-- .verse {vertical-align: super; font-size: 75%; font-weight: bold; color: #009999}--><!-- .greek {font-size: 150%; color: #0000ff}--><!-- .hebrew {font-size: 150%; color: #0000ff; text-align: right}--><!-- .latin {font-size: 125%; color: #0000ff}--><!-- .yellow {background: #ffff99}--><!-- .olive {background: #ccff99}--><!-- .green {background: #99ffcc}--><!-- .aqua {background: #99ffff}--><!-- .blue {background: #99ccff}--><!-- .violet {background: #ccccff}--><!-- .plum {background: #ffccff}--><!-- .pink {background: #ffcccc}--><!-- .orange {background: #ffcc99}--><!-- .indent1 {margin-left: .125in}--><!-- .indent2 {margin-left: .25in}--><!-- .indent3 {margin-left: .375in}--><!-- .indent4 {margin-left: .5in}--><!-- .indent5 {margin-left: .625in}--><!-- body {font-size: 8pt}--><!-- p {font-size: 8pt}--><!-- i {font-style: italic; color: #666666}--><!-- sup {vertical-align: super; font-size: 75%}--><!-- table {border: thin solid #999999}--><!-- th {border: thin solid #999999; background-color: #cccccc; text-align: center; padding: .05in}--><!-- td {border: thin solid #999999; text-align: left; vertical-align: top; padding: .05in}--></style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & GetPopupReference(sTarget, True) & "</body></html>")
        End With

        ' Set before the modal ShowDialog, so they are in place while the popup is open.
        g_PopupType = PopupTypes.ptReference
        g_PopupParent = PopupParents.ppDevotional

        FormDevotional.Text = ""
        FormPopup.Text = "Pocket e-Sword"
        FormPopup.ShowDialog()
    End Sub

    ''' <summary>
    ''' Uses the same two copy paths as the context-menu check above.
    ''' </summary>
    Private Sub MenuItemPopupCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupCopy.Click
        On Error Resume Next
        If Environment.OSVersion.Version.Major < 5 Then
            HtmlViewerDevotional.CopySelection()
        Else
            Me.HtmlViewerDevotional.Capture = True
            Dim htmlText As IntPtr
            Dim htmlSel As IntPtr
            htmlText = GetCapture()
            Me.HtmlViewerDevotional.Capture = False
            htmlSel = GetWindow(htmlText, GW_CHILD)
            htmlSel = GetWindow(htmlSel, GW_CHILD)
            Call SelectionToClipboard(htmlSel)
        End If
    End Sub

    Private Sub MenuItemPopupSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupSelectAll.Click
        On Error Resume Next
        HtmlViewerDevotional.SelectAll()
    End Sub

    ''' <summary>
    ''' Clears this form's caption and restores the main form's title, then closes with
    ''' DialogResult.Cancel.
    ''' </summary>
    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormDevotional.Text = ""
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    'Down Key Event
    Private Sub DownKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Called by the down hot key, and moves the viewer one page down.
        Me.HtmlViewerDevotional.PageDown()
    End Sub

    'Up Key Event
    Private Sub UpKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Called by the up hot key, and moves the viewer one page up.
        Me.HtmlViewerDevotional.PageUp()
    End Sub
End Class
