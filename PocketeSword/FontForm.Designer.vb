Partial Public Class FontForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents LabelDefault As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDefault As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxClearType As System.Windows.Forms.CheckBox
    Friend WithEvents LabelGreek As System.Windows.Forms.Label
    Friend WithEvents ComboBoxGreek As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHebrew As System.Windows.Forms.Label
    Friend WithEvents ComboBoxHebrew As System.Windows.Forms.ComboBox
    Friend WithEvents LabelLatin As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLatin As System.Windows.Forms.ComboBox
    Friend WithEvents LabelChinese As System.Windows.Forms.Label
    Friend WithEvents ComboBoxChinese As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCyrillic As System.Windows.Forms.Label
    Friend WithEvents ComboBoxCyrillic As System.Windows.Forms.ComboBox
    Friend WithEvents LabelKorean As System.Windows.Forms.Label
    Friend WithEvents ComboBoxKorean As System.Windows.Forms.ComboBox
    Friend WithEvents LabelThai As System.Windows.Forms.Label
    Friend WithEvents ComboBoxThai As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelFont = New System.Windows.Forms.Label
        Me.LabelDefault = New System.Windows.Forms.Label
        Me.ComboBoxDefault = New System.Windows.Forms.ComboBox
        Me.ComboBoxDefault.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CheckBoxClearType = New System.Windows.Forms.CheckBox
        Me.LabelGreek = New System.Windows.Forms.Label
        Me.ComboBoxGreek = New System.Windows.Forms.ComboBox
        Me.ComboBoxGreek.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelHebrew = New System.Windows.Forms.Label
        Me.ComboBoxHebrew = New System.Windows.Forms.ComboBox
        Me.ComboBoxHebrew.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelLatin = New System.Windows.Forms.Label
        Me.ComboBoxLatin = New System.Windows.Forms.ComboBox
        Me.ComboBoxLatin.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelChinese = New System.Windows.Forms.Label
        Me.ComboBoxChinese = New System.Windows.Forms.ComboBox
        Me.ComboBoxChinese.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelCyrillic = New System.Windows.Forms.Label
        Me.ComboBoxCyrillic = New System.Windows.Forms.ComboBox
        Me.ComboBoxCyrillic.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelKorean = New System.Windows.Forms.Label
        Me.ComboBoxKorean = New System.Windows.Forms.ComboBox
        Me.ComboBoxKorean.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelThai = New System.Windows.Forms.Label
        Me.ComboBoxThai = New System.Windows.Forms.ComboBox
        Me.ComboBoxThai.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelThai.Parent = Me
        Me.ComboBoxThai.Parent = Me
        Me.LabelFont.Parent = Me
        Me.LabelDefault.Parent = Me
        Me.ComboBoxDefault.Parent = Me
        Me.CheckBoxClearType.Parent = Me
        Me.LabelGreek.Parent = Me
        Me.ComboBoxGreek.Parent = Me
        Me.LabelHebrew.Parent = Me
        Me.ComboBoxHebrew.Parent = Me
        Me.LabelLatin.Parent = Me
        Me.ComboBoxLatin.Parent = Me
        Me.LabelChinese.Parent = Me
        Me.ComboBoxChinese.Parent = Me
        Me.LabelCyrillic.Parent = Me
        Me.ComboBoxCyrillic.Parent = Me
        Me.LabelKorean.Parent = Me
        Me.ComboBoxKorean.Parent = Me
        '
        'LabelFont
        '
        Me.LabelFont.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelFont.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelFont.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelFont.Text = "Font Options"
        '
        'LabelDefault
        '
        Me.LabelDefault.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 32 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelDefault.Text = "Default Font"
        '
        'ComboBoxDefault
        '
        Me.ComboBoxDefault.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 28 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'CheckBoxClearType
        '
        Me.CheckBoxClearType.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 52 * g_nResScaler, 136 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxClearType.Text = "Use Clear Type"
        '
        'LabelGreek
        '
        Me.LabelGreek.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 80 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelGreek.Text = "Greek Font"
        '
        'ComboBoxGreek
        '
        Me.ComboBoxGreek.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 76 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelHebrew
        '
        Me.LabelHebrew.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 104 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelHebrew.Text = "Hebrew Font"
        '
        'ComboBoxHebrew
        '
        Me.ComboBoxHebrew.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 100 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelLatin
        '
        Me.LabelLatin.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 128 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelLatin.Text = "Latin Font"
        '
        'ComboBoxLatin
        '
        Me.ComboBoxLatin.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 124 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelChinese
        '
        Me.LabelChinese.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 156 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelChinese.Text = "Chinese Font"
        '
        'ComboBoxChinese
        '
        Me.ComboBoxChinese.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 152 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelCyrillic
        '
        Me.LabelCyrillic.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 180 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelCyrillic.Text = "Cyrillic Font"
        '
        'ComboBoxCyrillic
        '
        Me.ComboBoxCyrillic.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 176 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelKorean
        '
        Me.LabelKorean.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 204 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelKorean.Text = "Korean Font"
        '
        'ComboBoxKorean
        '
        Me.ComboBoxKorean.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 200 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelThai
        '
        Me.LabelThai.Enabled = False
        Me.LabelThai.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 228 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelThai.Text = "Thai Font"
        Me.LabelThai.Visible = False
        '
        'ComboBoxThai
        '
        Me.ComboBoxThai.Enabled = False
        Me.ComboBoxThai.Bounds = New System.Drawing.Rectangle(100 * g_nResScaler, 224 * g_nResScaler, 136 * g_nResScaler, 22 * g_nResScaler)
        Me.ComboBoxThai.Visible = False
        '
        'FontForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub
End Class
