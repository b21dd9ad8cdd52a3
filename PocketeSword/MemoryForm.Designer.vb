Partial Class MemoryForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub
	
	Friend WithEvents LabelMemory As System.Windows.Forms.Label
	Friend WithEvents LabelVerse As System.Windows.Forms.Label
	Friend WithEvents TextBoxVerse As System.Windows.Forms.TextBox

    Friend WithEvents DateTimePickerMemory As DateTimePickerControl.DateTimePicker
	Friend WithEvents LabelTranslation As System.Windows.Forms.Label
	Friend WithEvents ComboBoxTranslation As System.Windows.Forms.ComboBox
	Friend WithEvents LabelCategory As System.Windows.Forms.Label
	Friend WithEvents ComboBoxCategory As System.Windows.Forms.ComboBox
	Friend WithEvents LabelStartDate As System.Windows.Forms.Label
	Friend WithEvents LabelFrequency As System.Windows.Forms.Label
	Friend WithEvents ComboBoxFrequency As System.Windows.Forms.ComboBox
	Friend WithEvents HtmlViewerPreview As Lantaro.Windows.Forms.HTMLViewer
	Friend WithEvents ComboBoxMemoryVerses As System.Windows.Forms.ComboBox
	Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
	Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.LabelMemory = New System.Windows.Forms.Label
		Me.LabelVerse = New System.Windows.Forms.Label
		Me.TextBoxVerse = New System.Windows.Forms.TextBox
		Me.LabelTranslation = New System.Windows.Forms.Label
		Me.ComboBoxTranslation = New System.Windows.Forms.ComboBox
		Me.ComboBoxTranslation.DropDownStyle = ComboBoxStyle.DropDownList
		Me.LabelCategory = New System.Windows.Forms.Label
		Me.ComboBoxCategory = New System.Windows.Forms.ComboBox
		Me.ComboBoxCategory.DropDownStyle = ComboBoxStyle.DropDownList
		Me.LabelStartDate = New System.Windows.Forms.Label
		Me.LabelFrequency = New System.Windows.Forms.Label
		Me.ComboBoxFrequency = New System.Windows.Forms.ComboBox
		Me.ComboBoxFrequency.DropDownStyle = ComboBoxStyle.DropDownList
		Me.HtmlViewerPreview = New Lantaro.Windows.Forms.HTMLViewer
		Me.ComboBoxMemoryVerses = New System.Windows.Forms.ComboBox
		Me.ComboBoxMemoryVerses.DropDownStyle = ComboBoxStyle.DropDownList
		Me.MainMenuSIP = New System.Windows.Forms.MainMenu
		Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
		Me.LabelMemory.Parent = Me
		Me.LabelVerse.Parent = Me
		Me.TextBoxVerse.Parent = Me
		Me.LabelTranslation.Parent = Me
		Me.ComboBoxTranslation.Parent = Me
		Me.LabelCategory.Parent = Me
		Me.ComboBoxCategory.Parent = Me
		Me.LabelStartDate.Parent = Me
		Me.LabelFrequency.Parent = Me
		Me.ComboBoxFrequency.Parent = Me
		Me.HtmlViewerPreview.Parent = Me
		Me.ComboBoxMemoryVerses.Parent = Me
		Me.LabelMemory.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
		Me.LabelMemory.ForeColor = System.Drawing.SystemColors.Highlight
		Me.LabelMemory.Bounds = New Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
		Me.LabelMemory.Text = "Memory Verse"
		Me.LabelVerse.Bounds = New Rectangle(4 * g_nResScaler, 32 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
		Me.LabelVerse.Text = "Memory Verse(s)"
		Me.TextBoxVerse.MaxLength = 50
		Me.TextBoxVerse.Bounds = New Rectangle(104 * g_nResScaler, 28 * g_nResScaler, 132 * g_nResScaler, 22 * g_nResScaler)
		Me.TextBoxVerse.Text = ""
		Me.LabelTranslation.Bounds = New Rectangle(4 * g_nResScaler, 56 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
		Me.LabelTranslation.Text = "Translation"
		Me.ComboBoxTranslation.Bounds = New Rectangle(104 * g_nResScaler, 52 * g_nResScaler, 132 * g_nResScaler, 22 * g_nResScaler)
		Me.LabelCategory.Bounds = New Rectangle(4 * g_nResScaler, 80 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
		Me.LabelCategory.Text = "Category"
		Me.ComboBoxCategory.Bounds = New Rectangle(104 * g_nResScaler, 76 * g_nResScaler, 132 * g_nResScaler, 22 * g_nResScaler)
		Me.LabelStartDate.Bounds = New Rectangle(4 * g_nResScaler, 104 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
		Me.LabelStartDate.Text = "Start Date"
		Me.LabelFrequency.Bounds = New Rectangle(4 * g_nResScaler, 128 * g_nResScaler, 100 * g_nResScaler, 20 * g_nResScaler)
		Me.LabelFrequency.Text = "Frequency"
		Me.ComboBoxFrequency.Bounds = New Rectangle(104 * g_nResScaler, 124 * g_nResScaler, 132 * g_nResScaler, 22 * g_nResScaler)
		Me.HtmlViewerPreview.ClearType = True
		Me.HtmlViewerPreview.ControlBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.HtmlViewerPreview.FitToWindow = True
		Me.HtmlViewerPreview.HideScrollbar = False
		Me.HtmlViewerPreview.Bounds = New Rectangle(4 * g_nResScaler, 148 * g_nResScaler, 232 * g_nResScaler, 116 * g_nResScaler)
		Me.HtmlViewerPreview.Text = Nothing
		Me.HtmlViewerPreview.ZoomLevel = Lantaro.Windows.Forms.ZoomLevels.Auto
		Me.ComboBoxMemoryVerses.Bounds = New Rectangle(4 * g_nResScaler, 268 * g_nResScaler, 232 * g_nResScaler, 22 * g_nResScaler)
		Me.ComboBoxMemoryVerses.Visible = False
		Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.Menu = MainMenuSIP
		Me.MinimizeBox = False
	End Sub
End Class
