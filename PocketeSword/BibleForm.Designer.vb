Partial Class BibleForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControlBible As System.Windows.Forms.TabControl
    Friend WithEvents TabPageCompare As System.Windows.Forms.TabPage
    Friend WithEvents LabelCompare As System.Windows.Forms.Label
    Friend WithEvents ListViewCompare As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderCompare As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPageParallel As System.Windows.Forms.TabPage
    Friend WithEvents LabelParallel As System.Windows.Forms.Label
    Friend WithEvents LabelBible1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxBible1 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelBible2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxBible2 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelBible3 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxBible3 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelBible4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxBible4 As System.Windows.Forms.ComboBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControlBible = New System.Windows.Forms.TabControl
        Me.TabPageCompare = New System.Windows.Forms.TabPage
        Me.LabelCompare = New System.Windows.Forms.Label
        Me.ListViewCompare = New System.Windows.Forms.ListView
        Me.ColumnHeaderCompare = New System.Windows.Forms.ColumnHeader
        Me.TabPageParallel = New System.Windows.Forms.TabPage
        Me.LabelParallel = New System.Windows.Forms.Label
        Me.LabelBible1 = New System.Windows.Forms.Label
        Me.ComboBoxBible1 = New System.Windows.Forms.ComboBox
        Me.ComboBoxBible1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelBible2 = New System.Windows.Forms.Label
        Me.ComboBoxBible2 = New System.Windows.Forms.ComboBox
        Me.ComboBoxBible2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelBible3 = New System.Windows.Forms.Label
        Me.ComboBoxBible3 = New System.Windows.Forms.ComboBox
        Me.ComboBoxBible3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelBible4 = New System.Windows.Forms.Label
        Me.ComboBoxBible4 = New System.Windows.Forms.ComboBox
        Me.ComboBoxBible4.DropDownStyle = ComboBoxStyle.DropDownList
        Me.TabControlBible.Parent = Me
        Me.TabPageCompare.Parent = Me.TabControlBible
        Me.TabPageParallel.Parent = Me.TabControlBible
        Me.LabelCompare.Parent = Me.TabPageCompare
        Me.ListViewCompare.Parent = Me.TabPageCompare
        Me.LabelParallel.Parent = Me.TabPageParallel
        Me.LabelBible1.Parent = Me.TabPageParallel
        Me.ComboBoxBible1.Parent = Me.TabPageParallel
        Me.LabelBible2.Parent = Me.TabPageParallel
        Me.ComboBoxBible2.Parent = Me.TabPageParallel
        Me.LabelBible3.Parent = Me.TabPageParallel
        Me.ComboBoxBible3.Parent = Me.TabPageParallel
        Me.LabelBible4.Parent = Me.TabPageParallel
        Me.ComboBoxBible4.Parent = Me.TabPageParallel
        '
        'TabControlBible
        '
        Me.TabControlBible.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.TabControlBible.SelectedIndex = 0
        Me.TabControlBible.Size = New System.Drawing.Size(240 * g_nResScaler, 292 * g_nResScaler)
        '
        'TabPageCompare
        '
        Me.TabPageCompare.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 232 * g_nResScaler, 265 * g_nResScaler)
        Me.TabPageCompare.Text = "Compare"
        '
        'LabelCompare
        '
        Me.LabelCompare.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelCompare.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelCompare.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelCompare.Text = "Bible Options"
        '
        'ListViewCompare
        '
        Me.ListViewCompare.CheckBoxes = True
        Me.ListViewCompare.Columns.Add(Me.ColumnHeaderCompare)
        Me.ListViewCompare.FullRowSelect = True
        Me.ListViewCompare.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewCompare.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 236 * g_nResScaler)
        Me.ListViewCompare.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderCompare
        '
        Me.ColumnHeaderCompare.Text = ""
        Me.ColumnHeaderCompare.Width = 212 * g_nResScaler
        '
        'TabPageParallel
        '
        Me.TabPageParallel.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 232 * g_nResScaler, 265 * g_nResScaler)
        Me.TabPageParallel.Text = "Parallel"
        '
        'LabelParallel
        '
        Me.LabelParallel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelParallel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelParallel.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelParallel.Text = "Bible Options"
        '
        'LabelBible1
        '
        Me.LabelBible1.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 32 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelBible1.Text = "Parallel Bible 1"
        '
        'ComboBoxBible1
        '
        Me.ComboBoxBible1.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 52 * g_nResScaler, 112 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelBible2
        '
        Me.LabelBible2.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 88 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelBible2.Text = "Parallel Bible 2"
        '
        'ComboBoxBible2
        '
        Me.ComboBoxBible2.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 108 * g_nResScaler, 112 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelBible3
        '
        Me.LabelBible3.Bounds = New System.Drawing.Rectangle(124 * g_nResScaler, 32 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelBible3.Text = "Parallel Bible 3"
        '
        'ComboBoxBible3
        '
        Me.ComboBoxBible3.Bounds = New System.Drawing.Rectangle(124 * g_nResScaler, 52 * g_nResScaler, 112 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelBible4
        '
        Me.LabelBible4.Bounds = New System.Drawing.Rectangle(124 * g_nResScaler, 88 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelBible4.Text = "Parallel Bible 4"
        '
        'ComboBoxBible4
        '
        Me.ComboBoxBible4.Bounds = New System.Drawing.Rectangle(124 * g_nResScaler, 108 * g_nResScaler, 112 * g_nResScaler, 22 * g_nResScaler)
        '
        'BibleForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

End Class
