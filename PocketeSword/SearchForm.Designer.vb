Partial Class SearchForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelSearch As System.Windows.Forms.Label
    Friend WithEvents TextBoxSearch As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxHistory As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
    Friend WithEvents PanelOptions As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonAll As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAny As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPhrase As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxPartial As System.Windows.Forms.CheckBox
    Friend WithEvents LabelExclude As System.Windows.Forms.Label
    Friend WithEvents TextBoxExclude As System.Windows.Forms.TextBox
    Friend WithEvents PanelRange As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonBible As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonOld As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNew As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxStart As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxEnd As System.Windows.Forms.ComboBox
    Friend WithEvents LabelFound As System.Windows.Forms.Label
    Friend WithEvents ListBoxSearch As System.Windows.Forms.ListBox
    Friend WithEvents HtmlViewerSearch As Lantaro.Windows.Forms.HTMLViewer
    Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub 'Dispose

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelSearch = New System.Windows.Forms.Label()
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.ComboBoxHistory = New System.Windows.Forms.ComboBox()
        Me.ComboBoxHistory.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.PanelOptions = New System.Windows.Forms.Panel()
        Me.RadioButtonAll = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAny = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPhrase = New System.Windows.Forms.RadioButton()
        Me.CheckBoxPartial = New System.Windows.Forms.CheckBox()
        Me.LabelExclude = New System.Windows.Forms.Label()
        Me.TextBoxExclude = New System.Windows.Forms.TextBox()
        Me.PanelRange = New System.Windows.Forms.Panel()
        Me.RadioButtonBible = New System.Windows.Forms.RadioButton()
        Me.RadioButtonOld = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNew = New System.Windows.Forms.RadioButton()
        Me.ComboBoxStart = New System.Windows.Forms.ComboBox()
        Me.ComboBoxStart.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxEnd = New System.Windows.Forms.ComboBox()
        Me.ComboBoxEnd.DropDownStyle = ComboBoxStyle.DropDownList
        Me.LabelFound = New System.Windows.Forms.Label()
        Me.ListBoxSearch = New System.Windows.Forms.ListBox()
        Me.HtmlViewerSearch = New Lantaro.Windows.Forms.HTMLViewer()
        Me.MainMenuSIP = New System.Windows.Forms.MainMenu()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.LabelSearch.Parent = Me
        Me.TextBoxSearch.Parent = Me
        Me.ComboBoxHistory.Parent = Me
        Me.ButtonSearch.Parent = Me
        Me.PanelOptions.Parent = Me
        Me.PanelRange.Parent = Me
        Me.LabelFound.Parent = Me
        Me.ListBoxSearch.Parent = Me
        Me.HtmlViewerSearch.Parent = Me
        Me.RadioButtonAll.Parent = Me.PanelOptions
        Me.RadioButtonAny.Parent = Me.PanelOptions
        Me.RadioButtonPhrase.Parent = Me.PanelOptions
        Me.CheckBoxPartial.Parent = Me.PanelOptions
        Me.LabelExclude.Parent = Me.PanelOptions
        Me.TextBoxExclude.Parent = Me.PanelOptions
        Me.RadioButtonBible.Parent = Me.PanelRange
        Me.RadioButtonOld.Parent = Me.PanelRange
        Me.RadioButtonNew.Parent = Me.PanelRange
        Me.ComboBoxStart.Parent = Me.PanelRange
        Me.ComboBoxEnd.Parent = Me.PanelRange
        '
        'LabelSearch
        '
        Me.LabelSearch.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelSearch.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelSearch.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelSearch.Text = "Search"
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 142 * g_nResScaler, 22 * g_nResScaler)
        Me.TextBoxSearch.Text = ""
        '
        'ComboBoxHistory
        '
        Me.ComboBoxHistory.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 30 * g_nResScaler, 156 * g_nResScaler, 22 * g_nResScaler)
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Bounds = New System.Drawing.Rectangle(164 * g_nResScaler, 28 * g_nResScaler, 72 * g_nResScaler, 22 * g_nResScaler)
        Me.ButtonSearch.Text = "Search"
        '
        'PanelOptions
        '
        Me.PanelOptions.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 54 * g_nResScaler, 232 * g_nResScaler, 58 * g_nResScaler)
        '
        'RadioButtonAll
        '
        Me.RadioButtonAll.Checked = True
        Me.RadioButtonAll.Bounds = New System.Drawing.Rectangle(0, 0, 80 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButtonAll.Text = "All words"
        '
        'RadioButtonAny
        '
        Me.RadioButtonAny.Bounds = New System.Drawing.Rectangle(80 * g_nResScaler, 0, 88 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButtonAny.Text = "Any words"
        '
        'RadioButtonPhrase
        '
        Me.RadioButtonPhrase.Bounds = New System.Drawing.Rectangle(168 * g_nResScaler, 0, 64 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButtonPhrase.Text = "Phrase"
        '
        'CheckBoxPartial
        '
        Me.CheckBoxPartial.Bounds = New System.Drawing.Rectangle(0, 18 * g_nResScaler, 232 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxPartial.Text = "Include partial match"
        '
        'LabelExclude
        '
        Me.LabelExclude.Bounds = New System.Drawing.Rectangle(0, 40 * g_nResScaler, 52 * g_nResScaler, 16 * g_nResScaler)
        Me.LabelExclude.Text = "Exclude"
        '
        'TextBoxExclude
        '
        Me.TextBoxExclude.Bounds = New System.Drawing.Rectangle(52 * g_nResScaler, 36 * g_nResScaler, 180 * g_nResScaler, 22 * g_nResScaler)
        Me.TextBoxExclude.Text = ""
        '
        'PanelRange
        '
        Me.PanelRange.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 116 * g_nResScaler, 232 * g_nResScaler, 48 * g_nResScaler)
        '
        'RadioButtonBible
        '
        Me.RadioButtonBible.Bounds = New System.Drawing.Rectangle(0, 0, 112 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButtonBible.Text = "Entire Bible"
        '
        'RadioButtonOld
        '
        Me.RadioButtonOld.Bounds = New System.Drawing.Rectangle(0, 16 * g_nResScaler, 112 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButtonOld.Text = "Old Testament"
        '
        'RadioButtonNew
        '
        Me.RadioButtonNew.Bounds = New System.Drawing.Rectangle(0, 32 * g_nResScaler, 112 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButtonNew.Text = "New Testament"
        '
        'ComboBoxStart
        '
        Me.ComboBoxStart.Bounds = New System.Drawing.Rectangle(116 * g_nResScaler, 0, 116 * g_nResScaler, 22 * g_nResScaler)
        '
        'ComboBoxEnd
        '
        Me.ComboBoxEnd.Bounds = New System.Drawing.Rectangle(116 * g_nResScaler, 24 * g_nResScaler, 116 * g_nResScaler, 22 * g_nResScaler)
        '
        'LabelFound
        '
        Me.LabelFound.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 168 * g_nResScaler, 212 * g_nResScaler, 16 * g_nResScaler)
        Me.LabelFound.Text = "0 verses found"
        '
        'ListBoxSearch
        '
        Me.ListBoxSearch.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 186 * g_nResScaler, 88 * g_nResScaler, 102 * g_nResScaler)
        '
        'HtmlViewerSearch
        '
        Me.HtmlViewerSearch.ClearType = True
        Me.HtmlViewerSearch.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HtmlViewerSearch.FitToWindow = True
        Me.HtmlViewerSearch.HideScrollbar = False
        Me.HtmlViewerSearch.Bounds = New System.Drawing.Rectangle(96 * g_nResScaler, 186 * g_nResScaler, 140 * g_nResScaler, 102 * g_nResScaler)
        Me.HtmlViewerSearch.Text = Nothing
        Me.HtmlViewerSearch.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.x1
        '
        'SearchForm
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenuSIP
        Me.MinimizeBox = False
    End Sub

End Class
