Imports Microsoft.WindowsCE.Forms
Imports Lantaro.Windows.Forms
Imports System.Security.Cryptography
Imports System.Data.SqlServerCe

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControlResources = New System.Windows.Forms.TabControl
        Me.TabPageBible = New System.Windows.Forms.TabPage
        Me.PanelBible = New System.Windows.Forms.Panel
        Me.ComboBoxBibles = New System.Windows.Forms.ComboBox
        Me.ComboBoxBibles.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ButtonReference = New System.Windows.Forms.Button
        Me.HtmlViewerBible = New Lantaro.Windows.Forms.HTMLViewer
        Me.ContextMenuPopupHtml = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupHtmlCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupHtmlSelectAll = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupHtmlSep = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupHtmlDefinition = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupHtmlSearch = New System.Windows.Forms.MenuItem
        Me.TabPageCommentary = New System.Windows.Forms.TabPage
        Me.PanelCommentary = New System.Windows.Forms.Panel
        Me.ComboBoxCommentaries = New System.Windows.Forms.ComboBox
        Me.ComboBoxCommentaries.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxBook = New System.Windows.Forms.ComboBox
        Me.ComboBoxBook.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxChapter = New System.Windows.Forms.ComboBox
        Me.ComboBoxChapter.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxVerse = New System.Windows.Forms.ComboBox
        Me.ComboBoxVerse.DropDownStyle = ComboBoxStyle.DropDownList
        Me.HtmlViewerCommentary = New Lantaro.Windows.Forms.HTMLViewer
        Me.TabPageDictionary = New System.Windows.Forms.TabPage
        Me.PanelDictionary = New System.Windows.Forms.Panel
        Me.ComboBoxDictionaries = New System.Windows.Forms.ComboBox
        Me.ComboBoxDictionaries.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxFilter = New System.Windows.Forms.ComboBox
        Me.ComboBoxFilter.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxTopics = New System.Windows.Forms.ComboBox
        Me.ComboBoxTopics.DropDownStyle = ComboBoxStyle.DropDownList
        Me.TextBoxTopics = New System.Windows.Forms.TextBox
        Me.HtmlViewerDictionary = New Lantaro.Windows.Forms.HTMLViewer
        Me.TabPageEditor = New System.Windows.Forms.TabPage
        Me.PanelEditor = New System.Windows.Forms.Panel
        Me.ComboBoxFiles = New System.Windows.Forms.ComboBox
        Me.ComboBoxFiles.DropDownStyle = ComboBoxStyle.DropDownList
        Me.RichInkEditor = New Lantaro.Windows.Forms.RichInk
        Me.ImageListToolbar = New System.Windows.Forms.ImageList
        Me.ToolBarBible = New System.Windows.Forms.ToolBar
        Me.ToolBarButtonPrevious = New System.Windows.Forms.ToolBarButton
        Me.ContextMenuPrevious = New System.Windows.Forms.ContextMenu
        Me.ToolBarButtonNext = New System.Windows.Forms.ToolBarButton
        Me.ContextMenuNext = New System.Windows.Forms.ContextMenu
        Me.ToolBarButtonSep1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSearch = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSearchPrevious = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSearchNext = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonSep2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonBookmarks = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonHighlight = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButtonVerseNote = New System.Windows.Forms.ToolBarButton
        Me.MainMenuBible = New System.Windows.Forms.MainMenu
        Me.MenuItemView = New System.Windows.Forms.MenuItem
        Me.MenuItemAbout = New System.Windows.Forms.MenuItem
        Me.MenuItemInformation = New System.Windows.Forms.MenuItem
        Me.MenuItemSep1 = New System.Windows.Forms.MenuItem
        Me.MenuItemBibleOptions = New System.Windows.Forms.MenuItem
        Me.MenuItemFontOptions = New System.Windows.Forms.MenuItem
        Me.MenuItemResourcePath = New System.Windows.Forms.MenuItem
        Me.MenuItemTextSize = New System.Windows.Forms.MenuItem
        Me.MenuItemTextLargest = New System.Windows.Forms.MenuItem
        Me.MenuItemTextLarger = New System.Windows.Forms.MenuItem
        Me.MenuItemTextMedium = New System.Windows.Forms.MenuItem
        Me.MenuItemTextSmaller = New System.Windows.Forms.MenuItem
        Me.MenuItemTextSmallest = New System.Windows.Forms.MenuItem
        Me.MenuItemSep2 = New System.Windows.Forms.MenuItem
        Me.MenuItemBibleReading = New System.Windows.Forms.MenuItem
        Me.MenuItemDailyDevotional = New System.Windows.Forms.MenuItem
        Me.MenuItemPrayerRequests = New System.Windows.Forms.MenuItem
        Me.MenuItemScriptureMemory = New System.Windows.Forms.MenuItem
        Me.MainMenuSIP = New System.Windows.Forms.MainMenu
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.MainMenuEditor = New System.Windows.Forms.MainMenu
        Me.MenuItemEditorNew = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorEdit = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorUndo = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorRedo = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorSep1 = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorCut = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorPaste = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorClear = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorSelectAll = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorSep2 = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorFormat = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorView = New System.Windows.Forms.MenuItem
        Me.MenuItemEditorZoom = New System.Windows.Forms.MenuItem
        Me.MenuItemEditor75 = New System.Windows.Forms.MenuItem
        Me.MenuItemEditor100 = New System.Windows.Forms.MenuItem
        Me.MenuItemEditor125 = New System.Windows.Forms.MenuItem
        Me.MenuItemEditor150 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext1 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext2 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext3 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext4 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext5 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext6 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext7 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext8 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext9 = New System.Windows.Forms.MenuItem
        Me.MenuItemNext10 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious1 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious2 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious3 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious4 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious5 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious6 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious7 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious8 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious9 = New System.Windows.Forms.MenuItem
        Me.MenuItemPrevious10 = New System.Windows.Forms.MenuItem
        Me.ContextMenuPopupEdit = New System.Windows.Forms.ContextMenu
        Me.MenuItemPopupEditUndo = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupEditRedo = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupEditSep = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupEditCut = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupEditCopy = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupEditPaste = New System.Windows.Forms.MenuItem
        Me.MenuItemPopupEditSelectAll = New System.Windows.Forms.MenuItem
        '
        'TabControlResources
        '
        Me.TabControlResources.Parent = Me
        '
        'ToolBarBible
        '
        Me.ToolBarBible.Parent = Me
        '
        'TabPageBible
        '
        Me.TabPageBible.Parent = Me.TabControlResources
        '
        'TabPageCommentary
        '
        Me.TabPageCommentary.Parent = Me.TabControlResources
        '
        'TabPageDictionary
        '
        Me.TabPageDictionary.Parent = Me.TabControlResources
        '
        'TabPageEditor
        '
        Me.TabPageEditor.Parent = Me.TabControlResources
        '
        'PanelBible
        '
        Me.PanelBible.Parent = Me.TabPageBible
        '
        'HtmlViewerBible
        '
        Me.HtmlViewerBible.Parent = Me.TabPageBible
        '
        'PanelCommentary
        '
        Me.PanelCommentary.Parent = Me.TabPageCommentary
        '
        'HtmlViewerCommentary
        '
        Me.HtmlViewerCommentary.Parent = Me.TabPageCommentary
        '
        'PanelDictionary
        '
        Me.PanelDictionary.Parent = Me.TabPageDictionary
        '
        'HtmlViewerDictionary
        '
        Me.HtmlViewerDictionary.Parent = Me.TabPageDictionary
        '
        'PanelEditor
        '
        Me.PanelEditor.Parent = Me.TabPageEditor
        '
        'RichInkEditor
        '
        Me.RichInkEditor.Parent = Me.TabPageEditor
        '
        'ComboBoxBibles
        '
        Me.ComboBoxBibles.Parent = Me.PanelBible
        '
        'ButtonReference
        '
        Me.ButtonReference.Parent = Me.PanelBible
        '
        'ComboBoxCommentaries
        '
        Me.ComboBoxCommentaries.Parent = Me.PanelCommentary
        '
        'ComboBoxBook
        '
        Me.ComboBoxBook.Parent = Me.PanelCommentary
        '
        'ComboBoxChapter
        '
        Me.ComboBoxChapter.Parent = Me.PanelCommentary
        '
        'ComboBoxVerse
        '
        Me.ComboBoxVerse.Parent = Me.PanelCommentary
        '
        'ComboBoxDictionaries
        '
        Me.ComboBoxDictionaries.Parent = Me.PanelDictionary
        '
        'ComboBoxFilter
        '
        Me.ComboBoxFilter.Parent = Me.PanelDictionary
        '
        'ComboBoxTopics
        '
        Me.ComboBoxTopics.Parent = Me.PanelDictionary
        '
        'TextBoxTopics
        '
        Me.TextBoxTopics.Parent = Me.PanelDictionary
        '
        'ComboBoxFiles
        '
        Me.ComboBoxFiles.Parent = Me.PanelEditor
        '
        'TabControlResources
        '
        If ComboBoxBibles.Height < 40 Then
            g_nResScaler = 1
        End If

        Me.TabControlResources.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.TabControlResources.SelectedIndex = 0

        Me.TabControlResources.Size = New System.Drawing.Size(240 * g_nResScaler, 268 * g_nResScaler)

        '
        'TabPageBible
        '
        Me.TabPageBible.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 232 * g_nResScaler, 241 * g_nResScaler)

        Me.TabPageBible.Text = "Bible"
        '
        'PanelBible
        '
        Me.PanelBible.BackColor = System.Drawing.SystemColors.Control
        Me.PanelBible.Size = New System.Drawing.Size(240 * g_nResScaler, 24 * g_nResScaler)
        '
        'ComboBoxBibles
        '
        Me.ComboBoxBibles.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 2 * g_nResScaler, 96 * g_nResScaler, 22 * g_nResScaler)
        '
        'ButtonReference
        '
        Me.ButtonReference.Bounds = New System.Drawing.Rectangle(128 * g_nResScaler, 2 * g_nResScaler, 88 * g_nResScaler, 20 * g_nResScaler)
        ' Mono draws a label only where a whole line fits inside the button less 4 units a side: the padding makes that room.
        Me.ButtonReference.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        '
        'HtmlViewerBible
        '
        Me.HtmlViewerBible.ClearType = True
        Me.HtmlViewerBible.ContextMenu = Me.ContextMenuPopupHtml
        Me.HtmlViewerBible.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerBible.FitToWindow = True
        Me.HtmlViewerBible.HideScrollbar = False
        Me.HtmlViewerBible.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 24 * g_nResScaler, 242 * g_nResScaler, 220 * g_nResScaler)
        Me.HtmlViewerBible.Text = Nothing
        Me.HtmlViewerBible.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Level_100
        '
        'MenuItemPopupHtmlSep
        '
        Me.MenuItemPopupHtmlSep.Text = "-"
        '
        'ContextMenuPopupHtml
        '
        Me.ContextMenuPopupHtml.MenuItems.Add(Me.MenuItemPopupHtmlCopy)
        Me.ContextMenuPopupHtml.MenuItems.Add(Me.MenuItemPopupHtmlSelectAll)
        Me.ContextMenuPopupHtml.MenuItems.Add(Me.MenuItemPopupHtmlSep)
        Me.ContextMenuPopupHtml.MenuItems.Add(Me.MenuItemPopupHtmlDefinition)
        Me.ContextMenuPopupHtml.MenuItems.Add(Me.MenuItemPopupHtmlSearch)
        '
        'MenuItemPopupHtmlCopy
        '
        Me.MenuItemPopupHtmlCopy.Text = "Copy"
        '
        'MenuItemPopupHtmlSelectAll
        '
        Me.MenuItemPopupHtmlSelectAll.Text = "Select All"
        '
        'MenuItemPopupHtmlDefinition
        '
        Me.MenuItemPopupHtmlDefinition.Text = "Definition"
        '
        'MenuItemPopupHtmlSearch
        '
        Me.MenuItemPopupHtmlSearch.Text = "Search"
        '
        'TabPageCommentary
        '
        Me.TabPageCommentary.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 232 * g_nResScaler, 241 * g_nResScaler)
        Me.TabPageCommentary.Text = "Commentary"
        '
        'PanelCommentary
        '
        Me.PanelCommentary.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCommentary.Size = New System.Drawing.Size(240 * g_nResScaler, 24 * g_nResScaler)

        '
        'ComboBoxCommentaries
        '
        Me.ComboBoxCommentaries.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 2 * g_nResScaler, 86 * g_nResScaler, 22 * g_nResScaler)
        '
        'ComboBoxBook
        '
        Me.ComboBoxBook.Bounds = New System.Drawing.Rectangle(98 * g_nResScaler, 2 * g_nResScaler, 46 * g_nResScaler, 22 * g_nResScaler)

        '
        'ComboBoxChapter
        '
        Me.ComboBoxChapter.Bounds = New System.Drawing.Rectangle(148 * g_nResScaler, 2 * g_nResScaler, 42 * g_nResScaler, 22 * g_nResScaler)

        '
        'ComboBoxVerse
        '
        Me.ComboBoxVerse.Bounds = New System.Drawing.Rectangle(194 * g_nResScaler, 2 * g_nResScaler, 42 * g_nResScaler, 22 * g_nResScaler)
        '
        'HtmlViewerCommentary
        '
        Me.HtmlViewerCommentary.ClearType = True
        Me.HtmlViewerCommentary.ContextMenu = Me.ContextMenuPopupHtml
        Me.HtmlViewerCommentary.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerCommentary.FitToWindow = True
        Me.HtmlViewerCommentary.HideScrollbar = False
        Me.HtmlViewerCommentary.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 24 * g_nResScaler, 242 * g_nResScaler, 220 * g_nResScaler)
        Me.HtmlViewerCommentary.Text = Nothing
        Me.HtmlViewerCommentary.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Level_100
        '
        'TabPageDictionary
        '
        Me.TabPageDictionary.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 232 * g_nResScaler, 241 * g_nResScaler)

        Me.TabPageDictionary.Text = "Dictionary"
        '
        'PanelDictionary
        '
        Me.PanelDictionary.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDictionary.Size = New System.Drawing.Size(240 * g_nResScaler, 24 * g_nResScaler)
        '
        'ComboBoxDictionaries
        '
        Me.ComboBoxDictionaries.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 2 * g_nResScaler, 86 * g_nResScaler, 22 * g_nResScaler)

        '
        'ComboBoxFilter
        '
        Me.ComboBoxFilter.Bounds = New System.Drawing.Rectangle(98 * g_nResScaler, 2 * g_nResScaler, 34 * g_nResScaler, 22 * g_nResScaler)

        '
        'ComboBoxTopics
        '
        Me.ComboBoxTopics.Bounds = New System.Drawing.Rectangle(136 * g_nResScaler, 2 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
        '
        'TextBoxTopics
        '
        Me.TextBoxTopics.Location = New System.Drawing.Point(136 * g_nResScaler, 2 * g_nResScaler)
        Me.TextBoxTopics.Text = ""
        Me.TextBoxTopics.Visible = False
        '
        'HtmlViewerDictionary
        '
        Me.HtmlViewerDictionary.ClearType = True
        Me.HtmlViewerDictionary.ContextMenu = Me.ContextMenuPopupHtml
        Me.HtmlViewerDictionary.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerDictionary.FitToWindow = True
        Me.HtmlViewerDictionary.HideScrollbar = False
        Me.HtmlViewerDictionary.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 24 * g_nResScaler, 242 * g_nResScaler, 220 * g_nResScaler)

        Me.HtmlViewerDictionary.Text = Nothing
        Me.HtmlViewerDictionary.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Level_100
        '
        'TabPageEditor
        '
        Me.TabPageEditor.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 232 * g_nResScaler, 241 * g_nResScaler)

        Me.TabPageEditor.Text = "Editor"
        '
        'PanelEditor
        '
        Me.PanelEditor.BackColor = System.Drawing.SystemColors.Control
        Me.PanelEditor.Size = New System.Drawing.Size(240 * g_nResScaler, 24 * g_nResScaler)

        '
        'ComboBoxFiles
        '
        Me.ComboBoxFiles.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 2 * g_nResScaler, 190 * g_nResScaler, 22 * g_nResScaler)

        '
        'RichInkEditor
        '
        Me.RichInkEditor.ContextMenu = Me.ContextMenuPopupEdit
        Me.RichInkEditor.Enabled = False
        Me.RichInkEditor.InkLayer = Lantaro.Windows.Forms.RichInkLayer.DrawingLayer
        Me.RichInkEditor.PageStyle = Lantaro.Windows.Forms.RichInkPageStyle.Emphasized
        Me.RichInkEditor.PenMode = Lantaro.Windows.Forms.RichInkPenMode.Draw
        Me.RichInkEditor.Bounds = New System.Drawing.Rectangle(-1 * g_nResScaler, 24 * g_nResScaler, 242 * g_nResScaler, 220 * g_nResScaler)
        Me.RichInkEditor.ViewMode = Lantaro.Windows.Forms.RichInkViewMode.PageLayout
        Me.RichInkEditor.VoiceBarPosition = Lantaro.Windows.Forms.VoiceBarPositions.Top
        Me.RichInkEditor.VoiceBarVisible = False
        Me.RichInkEditor.WrapMode = Lantaro.Windows.Forms.RichInkWrapMode.WordWrap
        Me.RichInkEditor.ZoomLevel = Lantaro.Windows.Forms.RichInkZoomLevel.Level_100
        '
        'ImageListToolbar
        '
        Me.ImageListToolbar.ImageSize = New System.Drawing.Size(16 * g_nResScaler, 16 * g_nResScaler)
        '
        'ToolBarBible
        '
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonPrevious)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonNext)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonSep1)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonSearch)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonSearchPrevious)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonSearchNext)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonSep2)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonBookmarks)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonHighlight)
        Me.ToolBarBible.Buttons.Add(Me.ToolBarButtonVerseNote)
        '
        'ToolBarButtonPrevious
        '
        Me.ToolBarButtonPrevious.DropDownMenu = Me.ContextMenuPrevious
        Me.ToolBarButtonPrevious.Enabled = False
        Me.ToolBarButtonPrevious.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'ToolBarButtonNext
        '
        Me.ToolBarButtonNext.DropDownMenu = Me.ContextMenuNext
        Me.ToolBarButtonNext.Enabled = False
        Me.ToolBarButtonNext.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'ToolBarButtonSep1
        '
        Me.ToolBarButtonSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButtonSearchPrevious
        '
        Me.ToolBarButtonSearchPrevious.Enabled = False
        '
        'ToolBarButtonSearchNext
        '
        Me.ToolBarButtonSearchNext.Enabled = False
        '
        'ToolBarButtonSep2
        '
        Me.ToolBarButtonSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'MainMenuBible
        '
        Me.MainMenuBible.MenuItems.Add(Me.MenuItemView)
        '
        'MenuItemSep1
        '
        Me.MenuItemSep1.Text = "-"
        '
        'MenuItemSep2
        '
        Me.MenuItemSep2.Text = "-"
        '
        'MenuItemView
        '
        Me.MenuItemView.MenuItems.Add(Me.MenuItemAbout)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemInformation)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemSep1)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemBibleOptions)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemFontOptions)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemResourcePath)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemTextSize)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemSep2)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemBibleReading)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemDailyDevotional)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemPrayerRequests)
        Me.MenuItemView.MenuItems.Add(Me.MenuItemScriptureMemory)
        Me.MenuItemView.Text = "View"
        '
        'MenuItemAbout
        '
        Me.MenuItemAbout.Text = "About"
        '
        'MenuItemInformation
        '
        Me.MenuItemInformation.Text = "Information"
        '
        'MenuItemBibleOptions
        '
        Me.MenuItemBibleOptions.Text = "Bible Options"
        '
        'MenuItemFontOptions
        '
        Me.MenuItemFontOptions.Text = "Font Options"
        '
        'MenuItemResourcePath
        '
        Me.MenuItemResourcePath.Text = "Resource Location"
        '
        'MenuItemTextSize
        '
        Me.MenuItemTextSize.MenuItems.Add(Me.MenuItemTextLargest)
        Me.MenuItemTextSize.MenuItems.Add(Me.MenuItemTextLarger)
        Me.MenuItemTextSize.MenuItems.Add(Me.MenuItemTextMedium)
        Me.MenuItemTextSize.MenuItems.Add(Me.MenuItemTextSmaller)
        Me.MenuItemTextSize.MenuItems.Add(Me.MenuItemTextSmallest)
        Me.MenuItemTextSize.Text = "Text Size"
        '
        'MenuItemTextLargest
        '
        Me.MenuItemTextLargest.Text = "Largest"
        '
        'MenuItemTextLarger
        '
        Me.MenuItemTextLarger.Text = "Larger"
        '
        'MenuItemTextMedium
        '
        Me.MenuItemTextMedium.Text = "Medium"
        '
        'MenuItemTextSmaller
        '
        Me.MenuItemTextSmaller.Text = "Smaller"
        '
        'MenuItemTextSmallest
        '
        Me.MenuItemTextSmallest.Text = "Smallest"
        '
        'MenuItemBibleReading
        '
        Me.MenuItemBibleReading.Text = "Bible Reading"
        '
        'MenuItemDailyDevotional
        '
        Me.MenuItemDailyDevotional.Text = "Daily Devotional"
        '
        'MenuItemPrayerRequests
        '
        Me.MenuItemPrayerRequests.Text = "Prayer Requests"
        '
        'MenuItemScriptureMemory
        '
        Me.MenuItemScriptureMemory.Text = "Scripture Memory"
        '
        'MainMenuEditor
        '
        Me.MainMenuEditor.MenuItems.Add(Me.MenuItemEditorNew)
        Me.MainMenuEditor.MenuItems.Add(Me.MenuItemEditorEdit)
        Me.MainMenuEditor.MenuItems.Add(Me.MenuItemEditorView)
        '
        'MenuItemEditorNew
        '
        Me.MenuItemEditorNew.Text = "New"
        '
        'MenuItemEditorSep1
        '
        Me.MenuItemEditorSep1.Text = "-"
        '
        'MenuItemEditorSep2
        '
        Me.MenuItemEditorSep2.Text = "-"
        '
        'MenuItemEditorEdit
        '
        Me.MenuItemEditorEdit.Enabled = False
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorUndo)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorRedo)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorSep1)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorCut)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorCopy)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorPaste)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorClear)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorSelectAll)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorSep2)
        Me.MenuItemEditorEdit.MenuItems.Add(Me.MenuItemEditorFormat)
        Me.MenuItemEditorEdit.Text = "Edit"
        '
        'MenuItemEditorUndo
        '
        Me.MenuItemEditorUndo.Text = "Undo"
        '
        'MenuItemEditorRedo
        '
        Me.MenuItemEditorRedo.Text = "Redo"
        '
        'MenuItemEditorCut
        '
        Me.MenuItemEditorCut.Text = "Cut"
        '
        'MenuItemEditorCopy
        '
        Me.MenuItemEditorCopy.Text = "Copy"
        '
        'MenuItemEditorPaste
        '
        Me.MenuItemEditorPaste.Text = "Paste"
        '
        'MenuItemEditorClear
        '
        Me.MenuItemEditorClear.Text = "Clear"
        '
        'MenuItemEditorSelectAll
        '
        Me.MenuItemEditorSelectAll.Text = "Select All"
        '
        'MenuItemEditorFormat
        '
        Me.MenuItemEditorFormat.Text = "Format"
        '
        'MenuItemEditorView
        '
        Me.MenuItemEditorView.Enabled = False
        Me.MenuItemEditorView.MenuItems.Add(Me.MenuItemEditorZoom)
        Me.MenuItemEditorView.Text = "View"
        '
        'MenuItemEditorZoom
        '
        Me.MenuItemEditorZoom.MenuItems.Add(Me.MenuItemEditor75)
        Me.MenuItemEditorZoom.MenuItems.Add(Me.MenuItemEditor100)
        Me.MenuItemEditorZoom.MenuItems.Add(Me.MenuItemEditor125)
        Me.MenuItemEditorZoom.MenuItems.Add(Me.MenuItemEditor150)
        Me.MenuItemEditorZoom.Text = "Zoom"
        '
        'MenuItemEditor75
        '
        Me.MenuItemEditor75.Text = "75%"
        '
        'MenuItemEditor100
        '
        Me.MenuItemEditor100.Checked = True
        Me.MenuItemEditor100.Text = "100%"
        '
        'MenuItemEditor125
        '
        Me.MenuItemEditor125.Text = "125%"
        '
        'MenuItemEditor150
        '
        Me.MenuItemEditor150.Text = "150%"
        '
        'MenuItemNext1
        '
        Me.MenuItemNext1.Text = ""
        '
        'MenuItemNext2
        '
        Me.MenuItemNext2.Text = ""
        '
        'MenuItemNext3
        '
        Me.MenuItemNext3.Text = ""
        '
        'MenuItemNext4
        '
        Me.MenuItemNext4.Text = ""
        '
        'MenuItemNext5
        '
        Me.MenuItemNext5.Text = ""
        '
        'MenuItemNext6
        '
        Me.MenuItemNext6.Text = ""
        '
        'MenuItemNext7
        '
        Me.MenuItemNext7.Text = ""
        '
        'MenuItemNext8
        '
        Me.MenuItemNext8.Text = ""
        '
        'MenuItemNext9
        '
        Me.MenuItemNext9.Text = ""
        '
        'MenuItemNext10
        '
        Me.MenuItemNext10.Text = ""
        '
        'MenuItemPrevious1
        '
        Me.MenuItemPrevious1.Text = ""
        '
        'MenuItemPrevious2
        '
        Me.MenuItemPrevious2.Text = ""
        '
        'MenuItemPrevious3
        '
        Me.MenuItemPrevious3.Text = ""
        '
        'MenuItemPrevious4
        '
        Me.MenuItemPrevious4.Text = ""
        '
        'MenuItemPrevious5
        '
        Me.MenuItemPrevious5.Text = ""
        '
        'MenuItemPrevious6
        '
        Me.MenuItemPrevious6.Text = ""
        '
        'MenuItemPrevious7
        '
        Me.MenuItemPrevious7.Text = ""
        '
        'MenuItemPrevious8
        '
        Me.MenuItemPrevious8.Text = ""
        '
        'MenuItemPrevious9
        '
        Me.MenuItemPrevious9.Text = ""
        '
        'MenuItemPrevious10
        '
        Me.MenuItemPrevious10.Text = ""
        '
        'MenuItemPopupEditSep
        '
        Me.MenuItemPopupEditSep.Text = "-"
        '
        'ContextMenuPopupEdit
        '
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditUndo)
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditRedo)
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditSep)
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditCut)
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditCopy)
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditPaste)
        Me.ContextMenuPopupEdit.MenuItems.Add(Me.MenuItemPopupEditSelectAll)
        '
        'MenuItemPopupEditUndo
        '
        Me.MenuItemPopupEditUndo.Text = "Undo"
        '
        'MenuItemPopupEditRedo
        '
        Me.MenuItemPopupEditRedo.Text = "Redo"
        '
        'MenuItemPopupEditCut
        '
        Me.MenuItemPopupEditCut.Text = "Cut"
        '
        'MenuItemPopupEditCopy
        '
        Me.MenuItemPopupEditCopy.Text = "Copy"
        '
        'MenuItemPopupEditPaste
        '
        Me.MenuItemPopupEditPaste.Text = "Paste"
        '
        'MenuItemPopupEditSelectAll
        '
        Me.MenuItemPopupEditSelectAll.Text = "Select All"
        '
        'MainForm
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenuBible
        Me.Text = "Pocket e-Sword"

    End Sub

#End Region

End Class
