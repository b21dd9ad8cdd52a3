''' <summary>
''' Shows a picture across a maximized window: Load maximizes the form, and each resize, including
''' that one, stretches PictureBoxSplash to the client area.
''' </summary>
Public Class SplashForm

    Public Sub New()
        On Error Resume Next
        InitializeComponent()
    End Sub

    Private Sub SplashForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    End Sub

    Private Sub SplashForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        PictureBoxSplash.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
    End Sub

End Class
