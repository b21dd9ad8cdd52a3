' Shows a small dialog with cancel and OK picture buttons in its top-right corner and a separator
' line drawn beneath them. Either button resets the Text of FormCompare and FormMain, sets the
' matching DialogResult and closes the form.
Partial Public Class CompareForm

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    Dim PictureButtonCancel As New PictureButton
    With PictureButtonCancel
      .Parent = Me
      .BackColor = .Parent.BackColor
      ' Cancel starts at x 198 and OK at 218, each 20 pixels wide, so OK ends at 238, just inside
      ' the 240-pixel separator drawn in Paint.
      .Bounds = New Rectangle(198, 2, 20, 20)
      .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
      AddHandler .Click, AddressOf PictureButtonCancel_Click
    End With

    Dim PictureButtonOk As New PictureButton
    With PictureButtonOk
      .Parent = Me
      .BackColor = .Parent.BackColor
      .Bounds = New Rectangle(218, 2, 20, 20)
      .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
      AddHandler .Click, AddressOf PictureButtonOk_Click
    End With

  End Sub

  Private Sub CompareForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    Using separatorPen As New Pen(System.Drawing.Color.Black)
      ' y 24 falls just below the buttons, which span y 2 to 22.
      e.Graphics.DrawLine(separatorPen, 0, 24, 240, 24)
    End Using
  End Sub

  Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    FormCompare.Text = ""
    FormMain.Text = "Pocket e-Sword"
    ' Setting DialogResult before Close lets a caller of ShowDialog tell which button was pressed.
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    FormCompare.Text = ""
    FormMain.Text = "Pocket e-Sword"
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

End Class
