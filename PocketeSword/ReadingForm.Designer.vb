Partial Public Class ReadingForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelReading As System.Windows.Forms.Label
    Friend WithEvents ComboBoxBibles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxReadings As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxReading As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxCompleted As System.Windows.Forms.CheckBox
    Friend WithEvents PanelReading As System.Windows.Forms.Panel
    Friend WithEvents HtmlViewerReading As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents ContextMenuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupSelectAll As System.Windows.Forms.MenuItem

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelReading = New System.Windows.Forms.Label
        Me.ComboBoxBibles = New System.Windows.Forms.ComboBox
        Me.ComboBoxBibles.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxReadings = New System.Windows.Forms.ComboBox
        Me.ComboBoxReadings.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PictureBoxReading = New System.Windows.Forms.PictureBox
        Me.CheckBoxCompleted = New System.Windows.Forms.CheckBox
        Me.PanelReading = New System.Windows.Forms.Panel
        Me.HtmlViewerReading = New Lantaro.Windows.Forms.HTMLViewer
        Me.ContextMenuPopup = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupSelectAll = New System.Windows.Forms.MenuItem
        Me.LabelReading.Parent = Me
        Me.ComboBoxBibles.Parent = Me
        Me.ComboBoxReadings.Parent = Me
        Me.PictureBoxReading.Parent = Me
        Me.CheckBoxCompleted.Parent = Me
        Me.PanelReading.Parent = Me
        Me.HtmlViewerReading.Parent = Me.PanelReading
        '
        'LabelReading
        '
        Me.LabelReading.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelReading.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelReading.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 124 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelReading.Text = "Bible Reading"
        '
        'ComboBoxBibles
        '
        Me.ComboBoxBibles.Bounds = New System.Drawing.Rectangle(132 * g_nResScaler, 2 * g_nResScaler, 82 * g_nResScaler, 22 * g_nResScaler)
        '
        'ComboBoxReadings
        '
        Me.ComboBoxReadings.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 210 * g_nResScaler, 22 * g_nResScaler)
        '
        'PictureBoxReading
        '
        Me.PictureBoxReading.Bounds = New System.Drawing.Rectangle(48 * g_nResScaler, 56 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
        '
        'CheckBoxCompleted
        '
        Me.CheckBoxCompleted.Bounds = New System.Drawing.Rectangle(156 * g_nResScaler, 56 * g_nResScaler, 80 * g_nResScaler, 20 * g_nResScaler)
        Me.CheckBoxCompleted.Text = "Completed"
        '
        'PanelReading
        '
        Me.PanelReading.Bounds = New System.Drawing.Rectangle(0, 80 * g_nResScaler, 240 * g_nResScaler, 212 * g_nResScaler)
        '
        'HtmlViewerReading
        '
        Me.HtmlViewerReading.ClearType = True
        Me.HtmlViewerReading.ContextMenu = Me.ContextMenuPopup
        Me.HtmlViewerReading.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerReading.FitToWindow = True
        Me.HtmlViewerReading.HideScrollbar = False
        Me.HtmlViewerReading.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 0, 242 * g_nResScaler, 212 * g_nResScaler)
        Me.HtmlViewerReading.Text = Nothing
        Me.HtmlViewerReading.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.ZoomMedium
        '
        'ContextMenuPopup
        '
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupCopy)
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupSelectAll)
        '
        'MenuItemPopupCopy
        '
        Me.MenuItemPopupCopy.Text = "Copy"
        '
        'MenuItemPopupSelectAll
        '
        Me.MenuItemPopupSelectAll.Text = "Select All"
        '
        'ReadingForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

#End Region

End Class
