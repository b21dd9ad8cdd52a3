Partial Class ResourceForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelResourcePath As System.Windows.Forms.Label
    Friend WithEvents TreeViewExplorer As System.Windows.Forms.TreeView
    Friend WithEvents ImageListExplorer As System.Windows.Forms.ImageList

    Friend PictureButtonCancel As New PictureButton

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ResourceForm))
        Me.LabelResourcePath = New System.Windows.Forms.Label
        Me.TreeViewExplorer = New System.Windows.Forms.TreeView
        Me.ImageListExplorer = New System.Windows.Forms.ImageList
        '
        'LabelResourcePath
        '
        Me.LabelResourcePath.Parent = Me
        Me.TreeViewExplorer.Parent = Me

        Me.LabelResourcePath.Font = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Bold)
        Me.LabelResourcePath.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelResourcePath.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelResourcePath.Text = "Resource Path"
        '
        'TreeViewExplorer
        '
        Me.TreeViewExplorer.ImageList = Me.ImageListExplorer
        Me.TreeViewExplorer.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 261 * g_nResScaler)
        '
        'ImageListExplorer
        '
        Me.ImageListExplorer.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageListExplorer.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageListExplorer.ImageSize = New System.Drawing.Size(16 * g_nResScaler, 16 * g_nResScaler)
        '
        'ResourceForm
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub
End Class
