' Provides a dialog for editing a verse note as HTML text in a multiline text box. The toolbar
' wraps the current selection in tags, or builds a scripture link from it, by putting the result
' on the clipboard and pasting it over the selection. The preview button renders the whole note in
' the shared popup form. The text box height follows the soft input panel, which is shown while
' the box has focus. The icon order set in the constructor must match the image indices assigned
' in Load.
Imports Lantaro.Windows.Forms
Imports Microsoft.WindowsCE.Forms

Partial Public Class VerseNoteForm

    Public Sub New()
        MyBase.New()

        ' Errors in any later step are skipped, and execution continues with the next line, so a
        ' missing icon resource just leaves that image out of the list.
        On Error Resume Next

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        If g_nResScaler = 1 Then
            ' The eight icons are added in a fixed order, paragraph through preview, and become
            ' indices 0 to 7. At any scale other than 1, the "32" variants are loaded instead.
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.paragraph.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.br.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.bold.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.italic.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.underline.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.big.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.popup.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.preview.ico")))
        Else
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.paragraph32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.br32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.bold32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.italic32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.underline32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.big32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.popup32.ico")))
            Me.ImageListToolbar.Images.Add(New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.preview32.ico")))
        End If

        ' The form becomes each button's parent and keeps it alive, so no field holds a reference
        ' to it. All coordinates are multiplied by g_nResScaler; at scale 2 this button sits at
        ' (396, 4) and is 40 by 40.
        With New PictureButton
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            ' The handler is wired by hand because the button is created here at run time rather
            ' than declared in the designer.
            AddHandler .Click, AddressOf Me.PictureButtonCancel_Click
        End With

        With New PictureButton
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' This button sits 20 units to the right of the cancel button, so the two form a pair
            ' of 20-unit squares in the top-right corner.
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.[Assembly].GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf Me.PictureButtonOk_Click
        End With
    End Sub

    Private Sub VerseNoteForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' The image index values below must equal the positions at which the constructor added the
        ' matching icons, or the toolbar shows the wrong pictures.
        Me.ToolBarNote.ImageList = Me.ImageListToolbar
        Me.ToolBarButtonParagraph.ImageIndex = 0
        Me.ToolBarButtonReturn.ImageIndex = 1
        Me.ToolBarButtonBold.ImageIndex = 2
        Me.ToolBarButtonItalic.ImageIndex = 3
        Me.ToolBarButtonUnderline.ImageIndex = 4
        Me.ToolBarButtonBig.ImageIndex = 5
        Me.ToolBarButtonLink.ImageIndex = 6
        Me.ToolBarButtonPreview.ImageIndex = 7
    End Sub

    Private Sub VerseNoteForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next

        ' Draws a separator under the top button row at y = 24 scaled. At scale 1 this is a
        ' one-pixel line. Otherwise a filled band as tall as the scale factor is used, so at scale
        ' 2 it covers rows 48 and 49.
        If g_nResScaler = 1 Then
            Dim penLine As New Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If
    End Sub

    Private Sub VerseNoteForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        ' The width always leaves an 8-unit margin, so a 240-wide client area at scale 1 gives a
        ' 232-wide text box.
        If Me.InputPanel1.Enabled = True Then
            ' The extra 80 units leave room for the input panel. At scale 1 with height 293 above
            ' the toolbar docked at the bottom, the box is 181 high with the panel and 261
            ' without, ending 4 units above the toolbar since its top is 28.
            Me.TextBoxVerseNote.Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - Me.ToolBarNote.Height - 112 * g_nResScaler)
        Else
            Me.TextBoxVerseNote.Size = New Size(Me.ClientSize.Width - 8 * g_nResScaler, Me.ClientSize.Height - Me.ToolBarNote.Height - 32 * g_nResScaler)
        End If
    End Sub

    Private Sub ContextMenuPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopup.Popup
        On Error Resume Next

        ' Focusing the text box first makes its selection the one checked here, and makes it the
        ' target of the menu commands that follow.
        Me.TextBoxVerseNote.Focus()
        ' Copy and Cut are usable only with a non-empty selection. Paste, Undo and Select All are
        ' left as they are.
        If Me.TextBoxVerseNote.SelectedText.Length > 0 Then
            Me.MenuItemPopupCopy.Enabled = True
            Me.MenuItemPopupCut.Enabled = True
        Else
            Me.MenuItemPopupCopy.Enabled = False
            Me.MenuItemPopupCut.Enabled = False
        End If
    End Sub

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        On Error Resume Next

        ' Applies the same height rule as Resize, but only the height. This handler runs whenever
        ' focus changes toggle the panel.
        If Me.InputPanel1.Enabled = True Then
            Me.TextBoxVerseNote.Height = Me.ClientSize.Height - Me.ToolBarNote.Height - 112 * g_nResScaler
        Else
            Me.TextBoxVerseNote.Height = Me.ClientSize.Height - Me.ToolBarNote.Height - 32 * g_nResScaler
        End If

        ' Stores the panel state in the global g_bEnableSIP.
        g_bEnableSIP = Me.InputPanel1.Enabled
    End Sub

    Private Sub MenuItemPopupCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupCopy.Click
        On Error Resume Next

        ' Capturing the mouse briefly lets GetCapture return the native window handle of the text
        ' box. Capture is then released at once, before the message is sent.
        Me.TextBoxVerseNote.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxVerseNote.Capture = False
        ' The native edit control copies its own selection to the clipboard. The cut, paste and
        ' undo handlers below use the same pattern.
        SendMessage(hWnd, WM_COPY, 0, 0)
    End Sub

    Private Sub MenuItemPopupCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupCut.Click
        On Error Resume Next

        Me.TextBoxVerseNote.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxVerseNote.Capture = False
        SendMessage(hWnd, WM_CUT, 0, 0)
    End Sub

    Private Sub MenuItemPopupPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupPaste.Click
        On Error Resume Next

        Me.TextBoxVerseNote.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxVerseNote.Capture = False
        ' Pasting replaces the current selection, or inserts at the caret. The toolbar relies on
        ' this to swap selected text for its tagged version.
        SendMessage(hWnd, WM_PASTE, 0, 0)
    End Sub

    Private Sub MenuItemPopupSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupSelectAll.Click
        On Error Resume Next

        ' Select All uses the managed method directly, with no window message.
        Me.TextBoxVerseNote.SelectAll()
    End Sub

    Private Sub MenuItemPopupUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPopupUndo.Click
        On Error Resume Next

        Me.TextBoxVerseNote.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxVerseNote.Capture = False
        SendMessage(hWnd, WM_UNDO, 0, 0)
    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next

        ' Clears this form's caption and restores the main window's caption before closing.
        FormVerseNote.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' The dialog result is set before Close, so the code that showed this form can tell Cancel
        ' from OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error Resume Next

        FormVerseNote.Text = ""
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub TextBoxVerseNote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxVerseNote.GotFocus
        On Error Resume Next

        ' Showing the input panel raises EnabledChanged, which shrinks the text box. Losing focus
        ' reverses this.
        Me.InputPanel1.Enabled = True
    End Sub

    Private Sub TextBoxVerseNote_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxVerseNote.LostFocus
        On Error Resume Next

        Me.InputPanel1.Enabled = False
    End Sub

    Private Sub ToolBarNote_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBarNote.ButtonClick
        Dim i As Integer
        Dim sRef As String
        Dim sOsis As String
        Dim sSuffix As String = ""

        ' Any failure below is skipped. For example, a failed paste leaves the tagged text on the
        ' clipboard and the note unchanged.
        On Error Resume Next

        If e.Button.Equals(Me.ToolBarButtonParagraph) Then
            ' Each formatting button overwrites the clipboard with the tagged selection and then
            ' pastes it over the selection. Selected "grace" becomes "<b>grace</b>"; an empty
            ' selection inserts an empty tag pair at the caret. Paragraph and line-break tags also
            ' append CRLF.
            CopyToClipboard("<p>" & Me.TextBoxVerseNote.SelectedText & "</p>" & vbCrLf)
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonReturn) Then
            CopyToClipboard(Me.TextBoxVerseNote.SelectedText & "<br>" & vbCrLf)
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonBold) Then
            CopyToClipboard("<b>" & Me.TextBoxVerseNote.SelectedText & "</b>")
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonItalic) Then
            CopyToClipboard("<i>" & Me.TextBoxVerseNote.SelectedText & "</i>")
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonUnderline) Then
            CopyToClipboard("<u>" & Me.TextBoxVerseNote.SelectedText & "</u>")
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonBig) Then
            CopyToClipboard("<big>" & Me.TextBoxVerseNote.SelectedText & "</big>")
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonLink) Then
            ' A blank selection falls back to the reference "John 3:16", which is also used as the
            ' link text further down.
            sRef = Me.TextBoxVerseNote.SelectedText.Trim
            If sRef.Length = 0 Then sRef = "John 3:16"
            ' A range such as "John 3:16-18" is split at the hyphen at position 10. Because no
            ' colon follows it, the suffix is Mid(sRef, 10, 12 - 9) = "-18" and sRef becomes "John
            ' 3:16".
            i = InStr(1, sRef, "-")
            If i > 0 Then
                ' A colon after the hyphen, as in "John 3:16-4:2", means a range spanning
                ' chapters, so the link is refused.
                If InStr(i, sRef, ":") > 0 Then
                    MessageBox.Show("Scripture ToolTips are limited to verses within a single chapter.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                Else
                    sSuffix = Mid(sRef, i, sRef.Length - (i - 1))
                    sRef = Mid(sRef, 1, i - 1)
                End If
            End If

            ' Only the part before any hyphen is normalised and validated. The range suffix is
            ' reattached unchecked.
            sRef = FixReference(sRef)
            If ValidateReference(sRef) = 0 Then
                ' The message shows the raw selection, not the normalised reference.
                MessageBox.Show("Invalid reference: " & Me.TextBoxVerseNote.SelectedText, "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Spaces in the reference returned by FixReference become underscores, and the suffix
            ' is appended. If FixReference returns "John 3:16" with suffix "-18", the href is
            ' "John_3:16-18".
            sOsis = sRef.Replace(" ", "_")
            If sSuffix.Length > 0 Then
                sOsis = sOsis & sSuffix
            End If
            If Me.TextBoxVerseNote.SelectedText.Trim.Length = 0 Then
                CopyToClipboard("<a href=""" & sOsis & """" & ">John 3:16</a>")
            Else
                ' The link text is the untrimmed selection, so any surrounding spaces stay inside
                ' the anchor.
                CopyToClipboard("<a href=""" & sOsis & """" & ">" & Me.TextBoxVerseNote.SelectedText & "</a>")
            End If
            Me.MenuItemPopupPaste_Click(Nothing, Nothing)
        ElseIf e.Button.Equals(Me.ToolBarButtonPreview) Then
            ' The popup form is created on first use and then reused for later previews.
            If FormPopup Is Nothing Then
                FormPopup = New PopupForm
            End If
            With FormPopup
                ' The popup's Go button and resource list are hidden, since the preview only
                ' displays the note.
                .PictureButtonGo.Visible = False
                .ComboBoxResources.Visible = False

                ' The label, ClearType setting and zoom level come from globals, so the preview
                ' matches the rest of the program's display settings.
                .LabelPopup.Text = "Verse Note (" & g_sCurrentReference & ")"
                .HtmlViewerPopup.ClearType = g_bClearType
                .HtmlViewerPopup.ZoomLevel = CType(g_nHtmlTextSize, ZoomLevels)
                .HtmlViewerPopup.Clear()
                ' The full note text, not just the selection, is wrapped in a page with a fixed
                ' stylesheet and prefixed with g_sBaseFont. Tags typed into the note are rendered
                ' as HTML.
                .HtmlViewerPopup.SetText("<html><head><style type=""text/css""><!-- .title {text-align: center; font-weight: bold; color: #009999}-->" & _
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
                                                                            "</style></head><body link=""#009900"" vlink=""#009900"">" & g_sBaseFont & Me.TextBoxVerseNote.Text & "</body></html>")
            End With
            ' These globals are set before ShowDialog so the popup can tell it is showing a note
            ' opened from this form.
            g_PopupType = PopupTypes.ptNote
            g_PopupParent = PopupParents.ppVerseNote
            FormVerseNote.Text = ""
            FormPopup.Text = "Pocket e-Sword"
            ' ShowDialog blocks until the popup closes; the note text is not changed by the
            ' preview.
            FormPopup.ShowDialog()
        End If
    End Sub
End Class
