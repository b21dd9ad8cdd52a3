' Shows a dialog of ten equally tall rows below a 24-unit title strip: nine painted colour bands,
' each matched to a radio button, plus a delete row, with OK and Cancel picture buttons in the
' strip. Resize places the radio buttons, Paint draws the bands, and MouseDown maps a click back
' to a row, all from the same row formula, so the three must change together. Every pixel value is
' multiplied by g_nResScaler. Both picture buttons restore the same two window titles, set a
' DialogResult and close the form, so whoever shows it reads that result and the checked radio
' button.
Option Explicit On 

Imports System.Reflection

Public Class HighlightForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        On Error Resume Next
        InitializeComponent()

        'Create buttons.
        Dim btnCancel As New PictureButton
        Dim btnOK As New PictureButton
        'Def btncancel.
        With btnCancel
            ' Parent is assigned before BackColor so that .Parent.BackColor already refers to this
            ' form.
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' The 20-by-20 button sits at top 2, inside the strip above the separator drawn at
            ' y=24 in Paint; OK follows directly to its right at x=218.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' At scale 1 the small icon is loaded from the embedded resources, otherwise the 32
            ' variant.
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        'Def btnok.
        With btnOK
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With
    End Sub

    Private Sub HighlightForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim nButHeight As Integer

        On Error Resume Next
        ' The row height gives ten rows with nine 4-unit gaps between them, plus 32 units for the
        ' 28-unit top offset and a 4-unit bottom margin; at scale 1 and client height 268 this is
        ' (268-32-36)\10 = 20.
        nButHeight = (ClientSize.Height - 32 * g_nResScaler - 4 * g_nResScaler * 9) \ 10   '40 = height of top label + 8 line + bottom = 32

        ' Only clicks inside the painted band area count, from x=24 to 4 units short of the right
        ' edge, matching the rectangles filled in Paint.
        If e.X < 24 * g_nResScaler Then Exit Sub
        If e.X > Me.ClientSize.Width - 4 * g_nResScaler Then Exit Sub
        ' Row k spans its top to top plus the row height inclusive, with tops spaced by row height
        ' plus 4; with a height of 20, row 0 is 28-48 and row 1 is 52-72. Clicks in the gaps or in
        ' the tenth (delete) row match no case and change nothing.
        Select Case e.Y
            Case 28 * g_nResScaler To 28 * g_nResScaler + nButHeight
                RadioButtonYellow.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) + nButHeight
                RadioButtonOlive.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 2 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 2 + nButHeight
                RadioButtonGreen.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 3 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 3 + nButHeight
                RadioButtonAqua.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 4 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 4 + nButHeight
                RadioButtonBlue.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 5 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 5 + nButHeight
                RadioButtonViolet.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 6 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 6 + nButHeight
                RadioButtonPlum.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 7 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 7 + nButHeight
                RadioButtonPink.Checked = True
            Case 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 8 To 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 8 + nButHeight
                RadioButtonOrange.Checked = True
        End Select
    End Sub

    Private Sub HighlightForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim nButHeight As Integer
        Dim oPen As Pen
        Dim oBrush As SolidBrush

        On Error Resume Next
        ' At scale 1 the separator is a one-pixel line; at larger scales a filled rectangle
        ' g_nResScaler tall keeps its thickness in proportion.
        If g_nResScaler = 1 Then
            oPen = New Pen(Color.Black) : e.Graphics.DrawLine(oPen, 0, 24, Me.Width, 24) : oPen.Dispose()
        Else
            oBrush = New SolidBrush(Color.Black) : e.Graphics.FillRectangle(oBrush, 0, 24 * g_nResScaler, Me.Width, g_nResScaler) : oBrush.Dispose()
        End If
        ' Must equal the height computed in Resize and MouseDown, or the bands will drift away
        ' from their radio buttons and hit areas.
        nButHeight = (ClientSize.Height - 32 * g_nResScaler - 4 * g_nResScaler * 9) \ 10   '40 = height of top label + 8 line + bottom = 32
        ' Each statement creates a brush, fills one band of row height at the same top as the
        ' matching radio button in Resize, and disposes the brush at once; the delete row gets no
        ' band.
        oBrush = New SolidBrush(Color.FromArgb(255, 255, 153)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(204, 255, 153)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler), Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(153, 255, 204)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 2, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(153, 255, 255)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 3, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(153, 204, 225)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 4, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(204, 204, 255)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 5, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(255, 204, 255)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 6, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(255, 204, 204)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 7, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
        oBrush = New SolidBrush(Color.FromArgb(255, 204, 153)) : e.Graphics.FillRectangle(oBrush, 24 * g_nResScaler, 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 8, Me.ClientSize.Width - 28 * g_nResScaler, nButHeight) : oBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Sets every radio button to the shared row height and stacks them from top 28 in steps of row
    ''' height plus 4, so the layout follows the form size; only the delete button is also widened,
    ''' to the client width less 8 units.
    ''' </summary>
    Private Sub HighlightForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim nButHeight As Integer

        On Error Resume Next
        nButHeight = (ClientSize.Height - 32 * g_nResScaler - 4 * g_nResScaler * 9) \ 10   '40 = height of top label + 8 line + bottom = 32
        RadioButtonYellow.Height = nButHeight
        RadioButtonOlive.Height = nButHeight
        RadioButtonGreen.Height = nButHeight
        RadioButtonAqua.Height = nButHeight
        RadioButtonBlue.Height = nButHeight
        RadioButtonViolet.Height = nButHeight
        RadioButtonPlum.Height = nButHeight
        RadioButtonPink.Height = nButHeight
        RadioButtonOrange.Height = nButHeight
        RadioButtonDelete.Height = nButHeight
        RadioButtonDelete.Width = Me.ClientSize.Width - 8 * g_nResScaler
        RadioButtonYellow.Top = 28 * g_nResScaler
        RadioButtonOlive.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler)
        RadioButtonGreen.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 2
        RadioButtonAqua.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 3
        RadioButtonBlue.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 4
        RadioButtonViolet.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 5
        RadioButtonPlum.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 6
        RadioButtonPink.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 7
        RadioButtonOrange.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 8
        ' The delete button takes the tenth slot, index 9, directly below the last colour row.
        RadioButtonDelete.Top = 28 * g_nResScaler + (nButHeight + 4 * g_nResScaler) * 9
    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Clears the caption of FormHighlight and puts back the main window title; the OK handler
        ' does the same, so the only difference between them is the DialogResult.
        FormHighlight.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' The result is set before Close so it is already in place when the form closes.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormHighlight.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' OK returns DialogResult.OK, leaving whichever radio button is checked for the caller to
        ' read.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
