Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuItemPopupHtmlSearch As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuPopupEdit As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupEditSep As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupEditSelectAll As System.Windows.Forms.MenuItem

End Class
