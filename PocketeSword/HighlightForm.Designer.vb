Partial Class HighlightForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents LabelHighlight As System.Windows.Forms.Label
    Friend WithEvents RadioButtonYellow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonOlive As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonGreen As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAqua As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBlue As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonViolet As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPlum As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPink As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonOrange As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDelete As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelHighlight = New System.Windows.Forms.Label
        Me.RadioButtonYellow = New System.Windows.Forms.RadioButton
        Me.RadioButtonOlive = New System.Windows.Forms.RadioButton
        Me.RadioButtonGreen = New System.Windows.Forms.RadioButton
        Me.RadioButtonAqua = New System.Windows.Forms.RadioButton
        Me.RadioButtonBlue = New System.Windows.Forms.RadioButton
        Me.RadioButtonViolet = New System.Windows.Forms.RadioButton
        Me.RadioButtonPlum = New System.Windows.Forms.RadioButton
        Me.RadioButtonPink = New System.Windows.Forms.RadioButton
        Me.RadioButtonOrange = New System.Windows.Forms.RadioButton
        Me.RadioButtonDelete = New System.Windows.Forms.RadioButton
        Me.LabelHighlight.Parent = Me
        Me.RadioButtonYellow.Parent = Me
        Me.RadioButtonOlive.Parent = Me
        Me.RadioButtonGreen.Parent = Me
        Me.RadioButtonAqua.Parent = Me
        Me.RadioButtonBlue.Parent = Me
        Me.RadioButtonViolet.Parent = Me
        Me.RadioButtonPlum.Parent = Me
        Me.RadioButtonPink.Parent = Me
        Me.RadioButtonOrange.Parent = Me
        Me.RadioButtonDelete.Parent = Me

        'LabelHighlight
        '
        Me.LabelHighlight.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelHighlight.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelHighlight.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelHighlight.Text = "Highlight"

        '
        'RadioButtonYellow
        '
        Me.RadioButtonYellow.Checked = True
        Me.RadioButtonYellow.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonOlive
        '
        Me.RadioButtonOlive.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 54 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonGreen
        '
        Me.RadioButtonGreen.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 80 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonAqua
        '
        Me.RadioButtonAqua.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 106 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonBlue
        '
        Me.RadioButtonBlue.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 132 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonViolet
        '
        Me.RadioButtonViolet.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 158 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonPlum
        '
        Me.RadioButtonPlum.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 184 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonPink
        '
        Me.RadioButtonPink.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 210 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonOrange
        '
        Me.RadioButtonOrange.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 236 * g_nResScaler, 20 * g_nResScaler, 24 * g_nResScaler)

        '
        'RadioButtonDelete
        '
        Me.RadioButtonDelete.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 262 * g_nResScaler, 232 * g_nResScaler, 24 * g_nResScaler)
        Me.RadioButtonDelete.Text = "Delete Highlight"

        '
        'HighlightForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

End Class
