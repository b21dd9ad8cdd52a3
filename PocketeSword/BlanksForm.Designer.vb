Partial Class BlanksForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents RadioButtonBlanks3 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelBlanks As System.Windows.Forms.Label
    Friend WithEvents HtmlViewerBlanks As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents RadioButtonBlanks6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBlanks5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBlanks2 As System.Windows.Forms.RadioButton
    Friend WithEvents PanelBlanks As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonBlanks1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBlanks4 As System.Windows.Forms.RadioButton

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelBlanks = New System.Windows.Forms.Label()
        Me.HtmlViewerBlanks = New Lantaro.Windows.Forms.HTMLViewer()
        Me.PanelBlanks = New System.Windows.Forms.Panel()
        Me.RadioButtonBlanks1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBlanks2 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBlanks3 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBlanks4 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBlanks5 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBlanks6 = New System.Windows.Forms.RadioButton()
        Me.LabelBlanks.Parent = Me
        Me.HtmlViewerBlanks.Parent = Me
        Me.PanelBlanks.Parent = Me
        Me.RadioButtonBlanks1.Parent = Me.PanelBlanks
        Me.RadioButtonBlanks2.Parent = Me.PanelBlanks
        Me.RadioButtonBlanks3.Parent = Me.PanelBlanks
        Me.RadioButtonBlanks4.Parent = Me.PanelBlanks
        Me.RadioButtonBlanks5.Parent = Me.PanelBlanks
        Me.RadioButtonBlanks6.Parent = Me.PanelBlanks
        '
        'LabelBlanks
        '
        Me.LabelBlanks.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelBlanks.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelBlanks.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelBlanks.Text = "Fill In The Blanks"
        '
        'HtmlViewerBlanks
        '
        Me.HtmlViewerBlanks.ClearType = True
        Me.HtmlViewerBlanks.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerBlanks.FitToWindow = True
        Me.HtmlViewerBlanks.HideScrollbar = False
        Me.HtmlViewerBlanks.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 200 * g_nResScaler)
        Me.HtmlViewerBlanks.Text = Nothing
        Me.HtmlViewerBlanks.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Normal
        '
        'PanelBlanks
        '
        Me.PanelBlanks.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 232 * g_nResScaler, 232 * g_nResScaler, 60 * g_nResScaler)
        '
        'RadioButtonBlanks1
        '
        Me.RadioButtonBlanks1.Size = New System.Drawing.Size(112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonBlanks2
        '
        Me.RadioButtonBlanks2.Bounds = New System.Drawing.Rectangle(0, 20 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonBlanks3
        '
        Me.RadioButtonBlanks3.Bounds = New System.Drawing.Rectangle(0, 40 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonBlanks4
        '
        Me.RadioButtonBlanks4.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 0, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonBlanks5
        '
        Me.RadioButtonBlanks5.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 20 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonBlanks6
        '
        Me.RadioButtonBlanks6.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 40 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'BlanksForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

End Class
