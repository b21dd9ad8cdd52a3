Partial Public Class BookmarksForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents LabelBookmarks As System.Windows.Forms.Label
	Friend WithEvents ComboBoxCollections As System.Windows.Forms.ComboBox
	Friend WithEvents TextBoxCollection As System.Windows.Forms.TextBox
	Friend WithEvents ListViewBookmarks As System.Windows.Forms.ListView
	Friend WithEvents ButtonDelete As System.Windows.Forms.Button
	Friend WithEvents ButtonReset As System.Windows.Forms.Button
	Friend WithEvents ButtonAdd As System.Windows.Forms.Button
	Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
	Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.LabelBookmarks = New System.Windows.Forms.Label
		Me.ComboBoxCollections = New System.Windows.Forms.ComboBox
		Me.ComboBoxCollections.DropDownStyle = ComboBoxStyle.DropDownList
		Me.TextBoxCollection = New System.Windows.Forms.TextBox
		Me.ListViewBookmarks = New System.Windows.Forms.ListView
		Me.ButtonDelete = New System.Windows.Forms.Button
		Me.ButtonReset = New System.Windows.Forms.Button
		Me.ButtonAdd = New System.Windows.Forms.Button
		Me.MainMenuSIP = New System.Windows.Forms.MainMenu
		Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
		Me.LabelBookmarks.Parent = Me
		Me.ComboBoxCollections.Parent = Me
		Me.TextBoxCollection.Parent = Me
		Me.ListViewBookmarks.Parent = Me
		Me.ButtonDelete.Parent = Me
		Me.ButtonReset.Parent = Me
		Me.ButtonAdd.Parent = Me
		'
		'LabelBookmarks
		'
		Me.LabelBookmarks.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
		Me.LabelBookmarks.ForeColor = System.Drawing.SystemColors.Highlight
		Me.LabelBookmarks.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
		LabelBookmarks.Text = "Bookmarks"
		'
		'ComboBoxCollections
		'
		Me.ComboBoxCollections.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 192 * g_nResScaler, 22 * g_nResScaler)
		'
		'TextBoxCollection
		'
		Me.TextBoxCollection.MaxLength = 30
		Me.TextBoxCollection.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 192 * g_nResScaler, 22 * g_nResScaler)
		TextBoxCollection.Text = ""
		TextBoxCollection.Visible = False
		'
		'ListViewBookmarks
		'
		Me.ListViewBookmarks.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 56 * g_nResScaler, 232 * g_nResScaler, 212 * g_nResScaler)
		Me.ListViewBookmarks.View = System.Windows.Forms.View.List
		'
		'ButtonDelete
		'
		Me.ButtonDelete.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 272 * g_nResScaler, 52 * g_nResScaler, 20 * g_nResScaler)
		' Mono draws a label only where a whole line fits inside the button less 4 units a side: the padding makes that room.
		Me.ButtonDelete.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.ButtonDelete.Text = "Delete"
		'
		'ButtonReset
		'
		Me.ButtonReset.Bounds = New System.Drawing.Rectangle(60 * g_nResScaler, 272 * g_nResScaler, 52 * g_nResScaler, 20 * g_nResScaler)
		Me.ButtonReset.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.ButtonReset.Text = "Reset"
		'
		'ButtonAdd
		'
		Me.ButtonAdd.Bounds = New System.Drawing.Rectangle(120 * g_nResScaler, 272 * g_nResScaler, 116 * g_nResScaler, 20 * g_nResScaler)
		Me.ButtonAdd.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
		Me.ButtonAdd.Text = "Add"
		'
		'BookmarksForm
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
