Partial Public Class DevotionalForm
    Inherits System.Windows.Forms.Form
    Friend WithEvents LabelDevotional As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDevotionals As System.Windows.Forms.ComboBox
    Friend WithEvents PanelDevotional As System.Windows.Forms.Panel
    Friend WithEvents HtmlViewerDevotional As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents MenuItemPopupSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupCopy As System.Windows.Forms.MenuItem

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelDevotional = New System.Windows.Forms.Label
        Me.ComboBoxDevotionals = New System.Windows.Forms.ComboBox
        Me.ComboBoxDevotionals.DropDownStyle = ComboBoxStyle.DropDownList
        Me.PanelDevotional = New System.Windows.Forms.Panel
        Me.HtmlViewerDevotional = New Lantaro.Windows.Forms.HTMLViewer
        Me.ContextMenuPopup = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupSelectAll = New System.Windows.Forms.MenuItem
        Me.LabelDevotional.Parent = Me
        Me.ComboBoxDevotionals.Parent = Me
        Me.PanelDevotional.Parent = Me
        Me.HtmlViewerDevotional.Parent = Me.PanelDevotional
        '
        'LabelDevotional
        '
        Me.LabelDevotional.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelDevotional.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelDevotional.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelDevotional.Text = "Daily Devotional"
        '
        'ComboBoxDevotionals
        '
        Me.ComboBoxDevotionals.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 96 * g_nResScaler, 22 * g_nResScaler)

        '
        'PanelDevotional
        '
        Me.PanelDevotional.Bounds = New System.Drawing.Rectangle(0, 52 * g_nResScaler, 240 * g_nResScaler, 240 * g_nResScaler)

        '
        'HtmlViewerDevotional
        '
        Me.HtmlViewerDevotional.ClearType = True
        Me.HtmlViewerDevotional.ContextMenu = Me.ContextMenuPopup
        Me.HtmlViewerDevotional.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerDevotional.FitToWindow = True
        Me.HtmlViewerDevotional.HideScrollbar = False
        Me.HtmlViewerDevotional.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 0, 242 * g_nResScaler, 240 * g_nResScaler)
        Me.HtmlViewerDevotional.Text = Nothing
        Me.HtmlViewerDevotional.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Level3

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
        'DevotionalForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub
End Class
