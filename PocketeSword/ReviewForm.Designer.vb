Partial Class ReviewForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelReview As System.Windows.Forms.Label
    Friend WithEvents HtmlViewerReview As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents ButtonPrevious As System.Windows.Forms.Button
    Friend WithEvents ButtonNext As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelReview = New System.Windows.Forms.Label
        Me.HtmlViewerReview = New Lantaro.Windows.Forms.HTMLViewer
        Me.ButtonPrevious = New System.Windows.Forms.Button
        Me.ButtonNext = New System.Windows.Forms.Button
        '
        'LabelReview
        '
        Me.LabelReview.Parent = Me
        Me.HtmlViewerReview.Parent = Me
        Me.ButtonPrevious.Parent = Me
        Me.ButtonNext.Parent = Me

        Me.LabelReview.Font = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Bold)
        Me.LabelReview.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelReview.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelReview.Text = "Review Memory Verses"
        '
        'HtmlViewerReview
        '
        Me.HtmlViewerReview.ClearType = True
        Me.HtmlViewerReview.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerReview.FitToWindow = True
        Me.HtmlViewerReview.HideScrollbar = False
        Me.HtmlViewerReview.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 240 * g_nResScaler)
        Me.HtmlViewerReview.Text = Nothing
        Me.HtmlViewerReview.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Zoom100
        '
        'ButtonPrevious
        '
        Me.ButtonPrevious.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 272 * g_nResScaler, 114 * g_nResScaler, 20 * g_nResScaler)
        ' Mono draws a label only where a whole line fits inside the button less 4 units a side: the padding makes that room.
        Me.ButtonPrevious.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonPrevious.Text = "Previous"
        '
        'ButtonNext
        '
        Me.ButtonNext.Bounds = New System.Drawing.Rectangle(122 * g_nResScaler, 272 * g_nResScaler, 114 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonNext.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonNext.Text = "Next"
        '
        'ReviewForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub
End Class
