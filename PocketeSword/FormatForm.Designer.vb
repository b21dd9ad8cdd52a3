<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelFormat As System.Windows.Forms.Label
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFont As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSize As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSize As System.Windows.Forms.ComboBox
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents ComboBoxColor As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxBold As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxItalic As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHighlight As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxStrikethrough As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelFormat = New System.Windows.Forms.Label
        Me.LabelFont = New System.Windows.Forms.Label
        Me.ComboBoxFont = New System.Windows.Forms.ComboBox
        Me.ComboBoxFont.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelSize = New System.Windows.Forms.Label
        Me.ComboBoxSize = New System.Windows.Forms.ComboBox
        Me.ComboBoxSize.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelColor = New System.Windows.Forms.Label
        Me.ComboBoxColor = New System.Windows.Forms.ComboBox
        Me.ComboBoxColor.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CheckBoxBold = New System.Windows.Forms.CheckBox
        Me.CheckBoxItalic = New System.Windows.Forms.CheckBox
        Me.CheckBoxUnderline = New System.Windows.Forms.CheckBox
        Me.CheckBoxHighlight = New System.Windows.Forms.CheckBox
        Me.CheckBoxStrikethrough = New System.Windows.Forms.CheckBox
        Me.LabelFormat.Parent = Me
        Me.LabelFont.Parent = Me
        Me.ComboBoxFont.Parent = Me
        Me.LabelSize.Parent = Me
        Me.ComboBoxSize.Parent = Me
        Me.LabelColor.Parent = Me
        Me.ComboBoxColor.Parent = Me
        Me.CheckBoxBold.Parent = Me
        Me.CheckBoxItalic.Parent = Me
        Me.CheckBoxUnderline.Parent = Me
        Me.CheckBoxHighlight.Parent = Me
        Me.CheckBoxStrikethrough.Parent = Me
        '
        'LabelFormat
        '
        Me.LabelFormat.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelFormat.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelFormat.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelFormat.Text = "Format"
        '
        'LabelFont
        '
        Me.LabelFont.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 32 * g_nResScaler, 148 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelFont.Text = "Font:"
        '
        'ComboBoxFont
        '
        Me.ComboBoxFont.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 52 * g_nResScaler, 148 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelSize
        '
        Me.LabelSize.Bounds = New System.Drawing.Rectangle(160 * g_nResScaler, 32 * g_nResScaler, 72 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelSize.Text = "Size:"
        '
        'ComboBoxSize
        '
        Me.ComboBoxSize.Bounds = New System.Drawing.Rectangle(160 * g_nResScaler, 52 * g_nResScaler, 72 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelColor
        '
        Me.LabelColor.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 84 * g_nResScaler, 148 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelColor.Text = "Color:"
        '
        'ComboBoxColor
        '
        Me.ComboBoxColor.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 104 * g_nResScaler, 148 * g_nResScaler, 22 * g_nResScaler)
        '
        'CheckBoxBold
        '
        Me.CheckBoxBold.Checked = True
        Me.CheckBoxBold.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxBold.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 136 * g_nResScaler, 108 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxBold.Text = "Bold"
        Me.CheckBoxBold.ThreeState = True
        '
        'CheckBoxItalic
        '
        Me.CheckBoxItalic.Checked = True
        Me.CheckBoxItalic.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxItalic.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 160 * g_nResScaler, 108 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxItalic.Text = "Italic"
        Me.CheckBoxItalic.ThreeState = True
        '
        'CheckBoxUnderline
        '
        Me.CheckBoxUnderline.Checked = True
        Me.CheckBoxUnderline.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxUnderline.Bounds = New System.Drawing.Rectangle(8 * g_nResScaler, 184 * g_nResScaler, 108 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxUnderline.Text = "Underline"
        Me.CheckBoxUnderline.ThreeState = True
        '
        'CheckBoxHighlight
        '
        Me.CheckBoxHighlight.Checked = True
        Me.CheckBoxHighlight.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxHighlight.Bounds = New System.Drawing.Rectangle(124 * g_nResScaler, 136 * g_nResScaler, 108 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxHighlight.Text = "Highlight"
        Me.CheckBoxHighlight.ThreeState = True
        Me.CheckBoxHighlight.Visible = False
        '
        'CheckBoxStrikethrough
        '
        Me.CheckBoxStrikethrough.Checked = True
        Me.CheckBoxStrikethrough.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxStrikethrough.Bounds = New System.Drawing.Rectangle(124 * g_nResScaler, 160 * g_nResScaler, 108 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxStrikethrough.Text = "Strikethrough"
        Me.CheckBoxStrikethrough.ThreeState = True
        Me.CheckBoxStrikethrough.Visible = False
        '
        'FormatForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

End Class
