' Builds a small dialog with a header strip holding Cancel and OK picture buttons, and draws
' separator lines across the form on every repaint. All placement and drawing coordinates are
' multiplied by the global g_nResScaler. At any scale other than 1, the larger "32" icon resources
' are loaded instead of the base ones. Both buttons reset the captions of FormFont and FormMain,
' then close the form with a DialogResult that tells the caller which button was pressed.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Public Class FontForm

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        On Error Resume Next
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Dim PictureBoxCancel As PictureButton
        Dim PictureBoxOK As PictureButton

        ' Assigning Parent adds each button to the form's Controls collection, so the buttons stay
        ' alive after the locals are set to Nothing at the end.
        PictureBoxCancel = New PictureButton
        PictureBoxOK = New PictureButton

        With PictureBoxCancel
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Cancel sits just left of OK, each a 20-unit square; with g_nResScaler 2, Cancel
            ' spans x 396 to 436 at y 4, and OK starts at 436.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        With PictureBoxOK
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
        PictureBoxCancel = Nothing
        PictureBoxOK = Nothing
    End Sub

    Private Sub FontForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next
        Dim penBlack As New Pen(Color.Black)
        Dim penGray As New Pen(Color.DarkGray)
        Dim brushBlack As New SolidBrush(Color.Black)
        Dim brushGray As New SolidBrush(Color.DarkGray)
        ' At scale 1 each separator is a one-pixel line; otherwise a filled band g_nResScaler
        ' pixels tall keeps the thickness proportional, so scaler 2 gives a 2-pixel band at y 48
        ' for the header line.
        If g_nResScaler = 1 Then
            e.Graphics.DrawLine(penBlack, 0, 24, Me.Width, 24)
        Else
            e.Graphics.FillRectangle(brushBlack, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
        End If
        If g_nResScaler = 1 Then
            e.Graphics.DrawLine(penGray, 0, 72, Me.Width, 72)
        Else
            e.Graphics.FillRectangle(brushGray, 0, 72 * g_nResScaler, Me.Width, g_nResScaler)
        End If
        If g_nResScaler = 1 Then
            e.Graphics.DrawLine(penGray, 0, 148, Me.Width, 148)
        Else
            e.Graphics.FillRectangle(brushGray, 0, 148 * g_nResScaler, Me.Width, g_nResScaler)
        End If
        ' The pens and brushes are created on each paint and released here, after all three
        ' separators are drawn.
        penBlack.Dispose()
        penGray.Dispose()
        brushBlack.Dispose()
        brushGray.Dispose()
    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormFont.Text = ("")
        FormMain.Text = "Pocket e-Sword"
        ' Only this DialogResult differs from the OK handler; a caller using ShowDialog reads it
        ' to tell the two buttons apart.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormFont.Text = ("")
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
