Partial Class PositionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents LabelPosition As System.Windows.Forms.Label
    Friend WithEvents HtmlViewerPosition As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents ListBoxPosition As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelPosition = New System.Windows.Forms.Label()
        Me.HtmlViewerPosition = New Lantaro.Windows.Forms.HTMLViewer()
        Me.ListBoxPosition = New System.Windows.Forms.ListBox()
        Me.LabelPosition.Parent = Me
        Me.HtmlViewerPosition.Parent = Me
        Me.ListBoxPosition.Parent = Me
        '
        'LabelPosition
        '
        Me.LabelPosition.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelPosition.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelPosition.Bounds = New System.Drawing.Rectangle(4 * MainModule.g_nResScaler, 4 * MainModule.g_nResScaler, 192 * MainModule.g_nResScaler, 20 * MainModule.g_nResScaler)
        Me.LabelPosition.Text = "Word Position"
        '
        'HtmlViewerPosition
        '
        Me.HtmlViewerPosition.ClearType = True
        Me.HtmlViewerPosition.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerPosition.FitToWindow = True
        Me.HtmlViewerPosition.HideScrollbar = False
        Me.HtmlViewerPosition.Bounds = New System.Drawing.Rectangle(4 * MainModule.g_nResScaler, 28 * MainModule.g_nResScaler, 232 * MainModule.g_nResScaler, 200 * MainModule.g_nResScaler)
        Me.HtmlViewerPosition.Text = Nothing
        Me.HtmlViewerPosition.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Normal
        '
        'ListBoxPosition
        '
        Me.ListBoxPosition.Bounds = New System.Drawing.Rectangle(4 * MainModule.g_nResScaler, 232 * MainModule.g_nResScaler, 232 * MainModule.g_nResScaler, 60 * MainModule.g_nResScaler)
        '
        'PositionForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * MainModule.g_nResScaler, 293 * MainModule.g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub
End Class
