Partial Class RequestForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelRequest As System.Windows.Forms.Label
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents LabelType As System.Windows.Forms.Label
    Friend WithEvents ComboBoxType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelStartDate As System.Windows.Forms.Label
    Friend WithEvents LabelFrequency As System.Windows.Forms.Label
    Friend WithEvents ComboBoxFrequency As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxPrayer As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSep As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupCut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents ComboBoxRequests As System.Windows.Forms.ComboBox
    Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents DateTimePickerRequest As DateTimePickerControl.DateTimePicker

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelRequest = New System.Windows.Forms.Label
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.TextBoxTitle = New System.Windows.Forms.TextBox
        Me.LabelType = New System.Windows.Forms.Label
        Me.ComboBoxType = New System.Windows.Forms.ComboBox
        Me.ComboBoxType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelStartDate = New System.Windows.Forms.Label
        Me.LabelFrequency = New System.Windows.Forms.Label
        Me.ComboBoxFrequency = New System.Windows.Forms.ComboBox
        Me.ComboBoxFrequency.DropDownStyle = ComboBoxStyle.DropDownList
        Me.TextBoxPrayer = New System.Windows.Forms.TextBox
        Me.ContextMenuPopup = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupUndo = New System.Windows.Forms.MenuItem
        Me.MenuItemSep = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupCut = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupPaste = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupSelectAll = New System.Windows.Forms.MenuItem
        Me.ComboBoxRequests = New System.Windows.Forms.ComboBox
        Me.ComboBoxRequests.DropDownStyle = ComboBoxStyle.DropDownList
        Me.MainMenuSIP = New System.Windows.Forms.MainMenu
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.LabelRequest.Parent = Me
        Me.LabelTitle.Parent = Me
        Me.TextBoxTitle.Parent = Me
        Me.LabelType.Parent = Me
        Me.ComboBoxType.Parent = Me
        Me.LabelStartDate.Parent = Me
        Me.LabelFrequency.Parent = Me
        Me.ComboBoxFrequency.Parent = Me
        Me.TextBoxPrayer.Parent = Me
        Me.ComboBoxRequests.Parent = Me
        '
        'LabelRequest
        '
        Me.LabelRequest.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelRequest.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelRequest.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelRequest.Text = "Prayer Request"
        '
        'LabelTitle
        '
        Me.LabelTitle.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 32 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelTitle.Text = "Request Title"
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.MaxLength = 50
        Me.TextBoxTitle.Bounds = New System.Drawing.Rectangle(108 * g_nResScaler, 28 * g_nResScaler, 128 * g_nResScaler, 22 * g_nResScaler)
        Me.TextBoxTitle.Text = ""
        '
        'LabelType
        '
        Me.LabelType.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 58 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelType.Text = "Category"
        '
        'ComboBoxType
        '
        Me.ComboBoxType.Bounds = New System.Drawing.Rectangle(108 * g_nResScaler, 54 * g_nResScaler, 128 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelStartDate
        '
        Me.LabelStartDate.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 82 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelStartDate.Text = "Start Date"
        '
        'LabelFrequency
        '
        Me.LabelFrequency.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 106 * g_nResScaler, 96 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelFrequency.Text = "Frequency"
        '
        'ComboBoxFrequency
        '
        Me.ComboBoxFrequency.Bounds = New System.Drawing.Rectangle(108 * g_nResScaler, 102 * g_nResScaler, 128 * g_nResScaler, 22 * g_nResScaler)
        '
        'TextBoxPrayer
        '
        Me.TextBoxPrayer.ContextMenu = Me.ContextMenuPopup
        Me.TextBoxPrayer.Multiline = True
        Me.TextBoxPrayer.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxPrayer.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 126 * g_nResScaler, 232 * g_nResScaler, 138 * g_nResScaler)
        Me.TextBoxPrayer.Text = ""
        '
        'MenuItemSep
        '
        Me.MenuItemSep.Text = "-"
        '
        'ContextMenuPopup
        '
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupUndo)
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemSep)
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupCut)
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupCopy)
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupPaste)
        Me.ContextMenuPopup.MenuItems.Add(Me.MenuItemPopupSelectAll)
        '
        'MenuItemPopupUndo
        '
        Me.MenuItemPopupUndo.Text = "Undo"
        '
        'MenuItemPopupCut
        '
        Me.MenuItemPopupCut.Text = "Cut"
        '
        'MenuItemPopupCopy
        '
        Me.MenuItemPopupCopy.Text = "Copy"
        '
        'MenuItemPopupPaste
        '
        Me.MenuItemPopupPaste.Text = "Paste"
        '
        'MenuItemPopupSelectAll
        '
        Me.MenuItemPopupSelectAll.Text = "Select All"
        '
        'ComboBoxRequests
        '
        Me.ComboBoxRequests.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 268 * g_nResScaler, 232 * g_nResScaler, 22 * g_nResScaler)
        Me.ComboBoxRequests.Visible = False
        '
        'RequestForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenuSIP
        Me.MinimizeBox = False

    End Sub

End Class
