<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend WithEvents PictureBoxSplash As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SplashForm))
        Me.PictureBoxSplash = New System.Windows.Forms.PictureBox
        '
        'PictureBoxSplash
        '
        Me.PictureBoxSplash.Image = CType(resources.GetObject("PictureBoxSplash.Image"), System.Drawing.Image)
        Me.PictureBoxSplash.Size = New System.Drawing.Size(240 * g_nResScaler, 320 * g_nResScaler)
        Me.PictureBoxSplash.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'SplashForm
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 320 * g_nResScaler)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBoxSplash)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
