Partial Public Class VerseNoteForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LabelVerseNote As System.Windows.Forms.Label
    Friend WithEvents TextBoxVerseNote As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSep As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupCut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
    Friend WithEvents ImageListToolbar As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarNote As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButtonParagraph As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonReturn As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonBold As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonItalic As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonUnderline As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonBig As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonLink As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonPreview As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelVerseNote = New System.Windows.Forms.Label
        Me.TextBoxVerseNote = New System.Windows.Forms.TextBox
        Me.ContextMenuPopup = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupUndo = New System.Windows.Forms.MenuItem
        Me.MenuItemSep = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupCut = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupPaste = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupSelectAll = New System.Windows.Forms.MenuItem
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.MainMenuSIP = New System.Windows.Forms.MainMenu
        Me.ImageListToolbar = New System.Windows.Forms.ImageList
        Me.ToolBarNote = New System.Windows.Forms.ToolBar
        Me.ToolBarButtonParagraph = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonReturn = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSep1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonBold = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonItalic = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonUnderline = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonBig = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSep2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonLink = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSep3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonPreview = New System.Windows.Forms.ToolBarButton
        '
        'LabelVerseNote
        '
        Me.LabelVerseNote.Parent = Me
        Me.TextBoxVerseNote.Parent = Me
        Me.ToolBarNote.Parent = Me
        Me.LabelVerseNote.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelVerseNote.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelVerseNote.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelVerseNote.Text = "Verse Note"
        '
        'TextBoxVerseNote
        '
        Me.TextBoxVerseNote.ContextMenu = Me.ContextMenuPopup
        Me.TextBoxVerseNote.Multiline = True
        Me.TextBoxVerseNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxVerseNote.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 232 * g_nResScaler, 236 * g_nResScaler)
        Me.TextBoxVerseNote.Text = ""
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
        'ImageListToolbar
        '
        Me.ImageListToolbar.ImageSize = New System.Drawing.Size(16 * g_nResScaler, 16 * g_nResScaler)
        '
        'ToolBarNote
        '
        Me.ToolBarNote.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonParagraph)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonReturn)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonSep1)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonBold)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonItalic)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonUnderline)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonBig)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonSep2)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonLink)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonSep3)
        Me.ToolBarNote.Buttons.Add(Me.ToolBarButtonPreview)
        Me.ToolBarButtonSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButtonSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButtonSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'VerseNoteForm
        '
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenuSIP
        Me.MinimizeBox = False

    End Sub
End Class
