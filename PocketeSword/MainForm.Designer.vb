Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents MenuItemScriptureMemory As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MainMenuEditor As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemEditorNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorCut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorClear As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorFormat As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorView As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditorZoom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditor75 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditor100 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditor125 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEditor150 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNext10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPrevious10 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuPopupHtml As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPopupHtmlCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupHtmlSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupHtmlSep As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPopupHtmlDefinition As System.Windows.Forms.MenuItem
#End Region

End Class
