Partial Public Class CompareForm
  Inherits System.Windows.Forms.Form

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
  End Sub

  Friend WithEvents ListViewCompare As System.Windows.Forms.ListView
  Friend WithEvents ColumnHeaderCompare As System.Windows.Forms.ColumnHeader
  Friend WithEvents LabelCompare As System.Windows.Forms.Label

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.LabelCompare = New System.Windows.Forms.Label()
    Me.ListViewCompare = New System.Windows.Forms.ListView()
    Me.ColumnHeaderCompare = New System.Windows.Forms.ColumnHeader()
    Me.LabelCompare.Parent = Me
    Me.ListViewCompare.Parent = Me
    '
    'LabelCompare
    '
    Me.LabelCompare.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
    Me.LabelCompare.ForeColor = System.Drawing.SystemColors.Highlight
    Me.LabelCompare.Bounds = New System.Drawing.Rectangle(4, 4, 192, 20)
    Me.LabelCompare.Text = "Compare Options"
    '
    'ListViewCompare
    '
    Me.ListViewCompare.CheckBoxes = True
    Me.ListViewCompare.Columns.Add(Me.ColumnHeaderCompare)
    Me.ListViewCompare.FullRowSelect = True
    Me.ListViewCompare.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.ListViewCompare.Bounds = New System.Drawing.Rectangle(4, 28, 232, 261)
    Me.ListViewCompare.View = System.Windows.Forms.View.Details
    '
    'ColumnHeaderCompare
    '
    Me.ColumnHeaderCompare.Text = ""
    Me.ColumnHeaderCompare.Width = 212
    '
    'CompareForm
    '
    Me.ClientSize = New System.Drawing.Size(240, 293)
    Me.ControlBox = False
    Me.MaximizeBox = False
    Me.MinimizeBox = False
  End Sub

End Class
