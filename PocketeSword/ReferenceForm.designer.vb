Partial Class ReferenceForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelReference As System.Windows.Forms.Label
    Friend WithEvents HtmlViewerReference As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents PanelReference As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonReference1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonReference2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonReference3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonReference4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonReference5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonReference6 As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        LabelReference = New Label()
        HtmlViewerReference = New Lantaro.Windows.Forms.HTMLViewer()
        PanelReference = New Panel()
        RadioButtonReference1 = New RadioButton()
        RadioButtonReference2 = New RadioButton()
        RadioButtonReference3 = New RadioButton()
        RadioButtonReference4 = New RadioButton()
        RadioButtonReference5 = New RadioButton()
        RadioButtonReference6 = New RadioButton()
        '
        'LabelReference
        '
        LabelReference.Parent = Me
        LabelReference.Font = New Drawing.Font("Tahoma", 9.0!, Drawing.FontStyle.Bold)
        LabelReference.ForeColor = SystemColors.Highlight
        LabelReference.Bounds = New Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        LabelReference.Text = "Associate Reference"
        '
        'HtmlViewerReference
        '
        Me.HtmlViewerReference.Parent = Me
        Me.HtmlViewerReference.ClearType = True
        Me.HtmlViewerReference.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerReference.FitToWindow = True
        Me.HtmlViewerReference.HideScrollbar = False
        Me.HtmlViewerReference.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 200 * g_nResScaler)
        Me.HtmlViewerReference.Text = Nothing
        Me.HtmlViewerReference.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Percent150
        '
        'PanelReference
        '
        Me.PanelReference.Parent = Me
        PanelReference.Bounds = New Rectangle(4 * g_nResScaler, 232 * g_nResScaler, 232 * g_nResScaler, 60 * g_nResScaler)
        '
        'RadioButtonReference1
        '
        Me.RadioButtonReference1.Parent = PanelReference
        Me.RadioButtonReference1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.RadioButtonReference1.Size = New System.Drawing.Size(112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonReference2
        '
        Me.RadioButtonReference2.Parent = PanelReference
        Me.RadioButtonReference2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.RadioButtonReference2.Bounds = New System.Drawing.Rectangle(0, 20 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonReference3
        '
        Me.RadioButtonReference3.Parent = PanelReference
        Me.RadioButtonReference3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.RadioButtonReference3.Bounds = New System.Drawing.Rectangle(0, 40 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonReference4
        '
        Me.RadioButtonReference4.Parent = PanelReference
        Me.RadioButtonReference4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.RadioButtonReference4.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 0, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonReference5
        '
        Me.RadioButtonReference5.Parent = PanelReference
        Me.RadioButtonReference5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.RadioButtonReference5.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 20 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'RadioButtonReference6
        '
        Me.RadioButtonReference6.Parent = PanelReference
        Me.RadioButtonReference6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.RadioButtonReference6.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 40 * g_nResScaler, 112 * g_nResScaler, 20 * g_nResScaler)
        '
        'ReferenceForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        ControlBox = False
        MaximizeBox = False
        MinimizeBox = False
    End Sub
End Class
