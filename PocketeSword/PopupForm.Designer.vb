Partial Class PopupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelPopup As System.Windows.Forms.Label
    Friend WithEvents ComboBoxResources As System.Windows.Forms.ComboBox
    Friend WithEvents PanelPopup As System.Windows.Forms.Panel
    Friend WithEvents HtmlViewerPopup As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents MenuItemPopupSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupCopy As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelPopup = New System.Windows.Forms.Label
        Me.ComboBoxResources = New System.Windows.Forms.ComboBox
        Me.ComboBoxResources.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PanelPopup = New System.Windows.Forms.Panel
        Me.HtmlViewerPopup = New Lantaro.Windows.Forms.HTMLViewer
        Me.ContextMenuPopup = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupSelectAll = New System.Windows.Forms.MenuItem
        '
        'PanelPopup
        '
        Me.PanelPopup.Parent = Me
        '
        'ComboBoxResources
        '
        Me.ComboBoxResources.Parent = Me
        '
        'LabelPopup
        '
        Me.LabelPopup.Parent = Me
        '
        'HtmlViewerPopup
        '
        Me.HtmlViewerPopup.Parent = Me.PanelPopup
        '
        'LabelPopup
        '
        Me.LabelPopup.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelPopup.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelPopup.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelPopup.Text = "Popup"
        '
        'ComboBoxResources
        '
        Me.ComboBoxResources.Bounds = New System.Drawing.Rectangle(114 * g_nResScaler, 2 * g_nResScaler, 82 * g_nResScaler, 22 * g_nResScaler)
        Me.ComboBoxResources.Visible = False
        '
        'PanelPopup
        '
        Me.PanelPopup.Bounds = New System.Drawing.Rectangle(0, 24 * g_nResScaler, 240 * g_nResScaler, 269 * g_nResScaler)
        '
        'HtmlViewerPopup
        '
        Me.HtmlViewerPopup.ClearType = True
        Me.HtmlViewerPopup.ContextMenu = Me.ContextMenuPopup
        Me.HtmlViewerPopup.ControlBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HtmlViewerPopup.FitToWindow = True
        Me.HtmlViewerPopup.HideScrollbar = False
        Me.HtmlViewerPopup.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 0, 242 * g_nResScaler, 269 * g_nResScaler)
        Me.HtmlViewerPopup.Text = Nothing
        Me.HtmlViewerPopup.ZoomLevel = CType(2, Lantaro.Windows.Forms.ZoomLevels)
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
        'PopupForm
        '
        Me.ClientSize = New System.Drawing.Size(240, 293)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

End Class
