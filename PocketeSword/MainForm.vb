' Builds the main window's setup: the constructor routes arrow-key events from a MessageWin
' instance to this form's key handlers, fills the toolbar image list from embedded icon resources,
' and adds four picture buttons to the Bible and editor panels. Each image and each button
' position depends on g_nResScaler: a value of 1 picks the plain icon files, and any other value
' picks the "32" files and multiplies every coordinate. The control fields at the end are declared
' WithEvents, so handler methods can be attached to them with Handles clauses. The skip flags,
' rabbit trail index and dirty file name start at False, 0 and an empty string, and the shown code
' only initializes them.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created when the field is initialized, which runs before the constructor body, so the
    ''' AddHandler calls below can attach to its arrow-key events.
    ''' </summary>
    Dim HotKeyHandler As New MessageWin
    Dim m_bSkip As Boolean = False
    Dim m_bResources As Boolean = False
    Dim m_nRabbitTrailIndex As Integer = 0
    Dim m_bRabbitTrailSkip As Boolean = False
    Dim m_sDirtyFile As String = ""

Public Sub New()
    MyBase.New()

    ' From here on, any failing statement is skipped and execution continues with the next one.
    ' For example, if a resource name is not found, GetManifestResourceStream returns Nothing and
    ' the Icon constructor throws, so that Add call is dropped and the form still opens.
    On Error Resume Next
    InitializeComponent()

    ' Each arrow-key event of HotKeyHandler goes to the form method of the same name, so key
    ' presses reach this form through that object rather than through the form's own key events.
    AddHandler HotKeyHandler.LeftKeyPress, AddressOf LeftKeyPress
    AddHandler HotKeyHandler.RightKeyPress, AddressOf RightKeyPress
    AddHandler HotKeyHandler.UpKeyPress, AddressOf UpKeyPress
    AddHandler HotKeyHandler.DownKeyPress, AddressOf DownKeyPress

    ' The position of each icon in ImageListToolbar comes from the order of these Add calls.
    ' Inserting, removing or reordering a call, or having one skipped by the error handling above,
    ' shifts the index of every later image.
    If g_nResScaler = 1 Then
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.back.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.forward.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.find.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.findprev.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.findnext.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.bookmark.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.highlight.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.note.ico")))
    Else
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.back32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.forward32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.find32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.findprev32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.findnext32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.bookmark32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.highlight32.ico")))
        ImageListToolbar.Images.Add(New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.note32.ico")))
    End If

    ' Previous and next chapter buttons sit on the Bible panel, with their click events going to
    ' the chapter navigation handlers.
    Dim pb_Prev As New PictureButton
    Dim pb_Next As New PictureButton
    With pb_Prev
        ' Parent is assigned before BackColor so that .Parent.BackColor reads the panel's colour,
        ' which blends the button into the panel.
        .Parent = PanelBible
        .BackColor = .Parent.BackColor
        ' Coordinates are written at scale 1 and multiplied by g_nResScaler. With a scaler of 2
        ' this gives a rectangle at (212, 4) sized 40 by 40.
        .Bounds = New Rectangle(106 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
        If g_nResScaler = 1 Then
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.chapterprev.ico"))
        Else
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.chapterprev32.ico"))
        End If
        AddHandler .Click, AddressOf PictureButtonChapterPrevious_Click
    End With
    With pb_Next
        .Parent = PanelBible
        .BackColor = .Parent.BackColor
        ' The next button starts at 218, and the previous button ends at 126 (106 plus its width
        ' of 20). That leaves a gap of 92 units between them, scaled the same way.
        .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
        If g_nResScaler = 1 Then
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.chapternext.ico"))
        Else
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.chapternext32.ico"))
        End If
        AddHandler .Click, AddressOf PictureButtonChapterNext_Click
    End With

    ' Open and save buttons sit on the editor panel. Open starts at 198 with a width of 20, so it
    ' ends exactly where save begins at 218, keeping the two adjacent at every scale.
    Dim pb_Open As New PictureButton
    Dim pb_Save As New PictureButton
    With pb_Open
        .Parent = PanelEditor
        .BackColor = .Parent.BackColor
        .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
        If g_nResScaler = 1 Then
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.open.ico"))
        Else
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.open32.ico"))
        End If
        ' File open and save clicks are routed to their handlers here, because these buttons are
        ' created in code and have no Handles clause.
        AddHandler .Click, AddressOf PictureButtonFileOpen_Click
    End With
    With pb_Save
        .Parent = PanelEditor
        .BackColor = .Parent.BackColor
        .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
        If g_nResScaler = 1 Then
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.save.ico"))
        Else
            .BackgroundImage = New Icon(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.save32.ico"))
        End If
        AddHandler .Click, AddressOf PictureButtonFileSave_Click
    End With
End Sub

''' <summary>
''' Passes the disposing flag straight to the base Form and does no cleanup of its own. The icons
''' and buttons created in the constructor are left to the base class and the controls' parents.
''' </summary>
Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
End Sub

    ''' <summary>
    ''' Menu, toolbar, panel and viewer controls used by the form. WithEvents lets methods declared
    ''' with Handles clauses receive their events whenever one of these fields is assigned.
    ''' </summary>
    Friend WithEvents MenuItemPrayerRequests As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemDailyDevotional As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemBibleReading As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTextSmallest As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTextSmaller As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTextMedium As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTextLarger As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTextLargest As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemTextSize As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemResourcePath As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFontOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemBibleOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemInformation As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemView As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenuBible As System.Windows.Forms.MainMenu
    Friend WithEvents ToolBarButtonVerseNote As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonHighlight As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonBookmarks As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSearchNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSearchPrevious As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSearch As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ContextMenuNext As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBarButtonNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents ContextMenuPrevious As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBarButtonPrevious As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarBible As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' Receives eight icons from the constructor in a fixed order: back, forward, find, find
    ''' previous, find next, bookmark, highlight and note.
    ''' </summary>
    Friend WithEvents ImageListToolbar As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The editor and the three HTML viewers come from the Lantaro.Windows.Forms library rather
    ''' than from System.Windows.Forms.
    ''' </summary>
    Friend WithEvents RichInkEditor As Lantaro.Windows.Forms.RichInk
    Friend WithEvents ComboBoxFiles As System.Windows.Forms.ComboBox
    Friend WithEvents PanelEditor As System.Windows.Forms.Panel
    Friend WithEvents TabPageEditor As System.Windows.Forms.TabPage
    Friend WithEvents HtmlViewerDictionary As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents TextBoxTopics As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxTopics As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxFilter As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxDictionaries As System.Windows.Forms.ComboBox
    Friend WithEvents PanelDictionary As System.Windows.Forms.Panel
    Friend WithEvents TabPageDictionary As System.Windows.Forms.TabPage
    Friend WithEvents HtmlViewerCommentary As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents ComboBoxVerse As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxChapter As System.Windows.Forms.ComboBox
    Friend WithEvents TabControlResources As System.Windows.Forms.TabControl
    Friend WithEvents ComboBoxBook As System.Windows.Forms.ComboBox
    Friend WithEvents TabPageBible As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Parent of the chapter buttons created in the constructor. Its background colour is copied
    ''' onto those buttons when they are built.
    ''' </summary>
    Friend WithEvents PanelBible As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxBibles As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonReference As System.Windows.Forms.Button
    Friend WithEvents HtmlViewerBible As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents TabPageCommentary As System.Windows.Forms.TabPage
    Friend WithEvents PanelCommentary As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxCommentaries As System.Windows.Forms.ComboBox
End Class
