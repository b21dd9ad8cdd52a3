''' <summary>
''' A dialog form with a drawn header rule and two picture buttons: the constructor builds the
''' buttons, and the Paint handler draws the rule under them. Both button handlers clear
''' FormFormat's text, restore FormMain's caption and then close the form, so they differ only in
''' the DialogResult a ShowDialog caller receives. Every position and size is multiplied by
''' g_nResScaler, and a scaler of 1 selects the small icons and a one-pixel line.
''' </summary>
Public Class FormatForm
    Private Sub FormatForm_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Any drawing error skips to the next statement instead of leaving the paint handler.
        On Error Resume Next

        If g_nResScaler = 1 Then
            ' draw header line
            Dim linePen As New Pen(Color.Black)
            e.Graphics.DrawLine(linePen, 0, 24, Me.Width, 24)
            linePen.Dispose()
        Else
            ' draw header line
            Dim lineBrush As New SolidBrush(Color.Black)
            ' The bar's thickness grows with the scale: at a scaler of 2 it is filled at y=48 and
            ' is 2 pixels tall.
            e.Graphics.FillRectangle(lineBrush, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            lineBrush.Dispose()
        End If

    End Sub
    Public Sub New()

        ' Call the parent
        MyBase.New()

        On Error Resume Next

        ' Required by the Windows Form Designer
        InitializeComponent()

        ' These are locals, but each one is added to the form through its Parent property.
        Dim PictureButtonCancel As New PictureButton, PictureButtonOk As New PictureButton

        With PictureButtonCancel
            ' Parent is assigned first, so .Parent.BackColor on the next line reads the form's
            ' color.
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' At a scaler of 2, this 40x40 button sits at (396,4), and OK sits directly to its
            ' right at x=436.
            .Bounds = New System.Drawing.Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf Me.PictureButtonCancel_Click
        End With

        With PictureButtonOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New System.Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If

            AddHandler .Click, AddressOf Me.PictureButtonOk_Click
        End With

    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs)

        On Error Resume Next

        FormFormat.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' Setting DialogResult before Close is what a ShowDialog caller reads back.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs)

        On Error Resume Next

        FormFormat.Text = ""
        FormMain.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
End Class
