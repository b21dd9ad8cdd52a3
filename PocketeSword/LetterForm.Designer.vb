Partial Class LetterForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form Designer generated code 
    Friend WithEvents LabelLetter As System.Windows.Forms.Label
    Friend WithEvents HtmlViewerLetter As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents PanelLetter As System.Windows.Forms.Panel
    Friend WithEvents HtmlViewerLink As Lantaro.Windows.Forms.HTMLViewer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        LabelLetter = New System.Windows.Forms.Label
        HtmlViewerLetter = New Lantaro.Windows.Forms.HTMLViewer
        PanelLetter = New System.Windows.Forms.Panel
        HtmlViewerLink = New Lantaro.Windows.Forms.HTMLViewer
        LabelLetter.Parent = Me
        HtmlViewerLetter.Parent = Me
        PanelLetter.Parent = Me
        HtmlViewerLink.Parent = PanelLetter
        'LabelLetter
        '
        LabelLetter.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        LabelLetter.ForeColor = System.Drawing.SystemColors.Highlight
        LabelLetter.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        LabelLetter.Text = "First Letter"
        '
        'HtmlViewerLetter
        '
        HtmlViewerLetter.ClearType = True
        HtmlViewerLetter.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        HtmlViewerLetter.FitToWindow = True
        HtmlViewerLetter.HideScrollbar = False
        HtmlViewerLetter.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 200 * g_nResScaler)
        HtmlViewerLetter.Text = Nothing
        HtmlViewerLetter.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.PctZoom100
        '
        'PanelLetter
        '
        PanelLetter.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 232 * g_nResScaler, 232 * g_nResScaler, 60 * g_nResScaler)
        '
        'HtmlViewerLink
        '
        HtmlViewerLink.ClearType = True
        HtmlViewerLink.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        HtmlViewerLink.FitToWindow = True
        HtmlViewerLink.HideScrollbar = True
        HtmlViewerLink.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, -1 * g_nResScaler, 234 * g_nResScaler, 62 * g_nResScaler)
        HtmlViewerLink.Text = Nothing
        HtmlViewerLink.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.PctZoom100
        '
        'LetterForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub
End Class
