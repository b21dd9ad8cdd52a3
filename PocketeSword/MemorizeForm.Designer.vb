Partial Public Class MemorizeForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelMemorize As System.Windows.Forms.Label
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit As System.Windows.Forms.Button
    Friend WithEvents ListViewMemorize As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderCategory As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderReference As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTranslation As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderID As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanelMemorize As System.Windows.Forms.Panel
    Friend WithEvents ButtonReview As System.Windows.Forms.Button
    Friend WithEvents ButtonReference As System.Windows.Forms.Button
    Friend WithEvents ButtonBlanks As System.Windows.Forms.Button
    Friend WithEvents ButtonPosition As System.Windows.Forms.Button
    Friend WithEvents ButtonLetter As System.Windows.Forms.Button
    Friend WithEvents DateTimePickerMemorize As DateTimePickerControl.DateTimePicker
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.LabelMemorize = New System.Windows.Forms.Label
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.ButtonEdit = New System.Windows.Forms.Button
        Me.ListViewMemorize = New System.Windows.Forms.ListView
        Me.ColumnHeaderCategory = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderReference = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderTranslation = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderID = New System.Windows.Forms.ColumnHeader
        Me.PanelMemorize = New System.Windows.Forms.Panel
        Me.ButtonReview = New System.Windows.Forms.Button
        Me.ButtonReference = New System.Windows.Forms.Button
        Me.ButtonBlanks = New System.Windows.Forms.Button
        Me.ButtonPosition = New System.Windows.Forms.Button
        Me.ButtonLetter = New System.Windows.Forms.Button
        '
        'LabelMemorize
        '
        Me.LabelMemorize.Parent = Me
        Me.LabelMemorize.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMemorize.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelMemorize.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelMemorize.Text = "Scripture Memory"
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Parent = Me
        Me.ButtonAdd.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 48 * g_nResScaler, 20 * g_nResScaler)
        ' Mono draws a label only where a whole line fits inside the button less 4 units a side: the padding makes that room.
        Me.ButtonAdd.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonAdd.Text = "Add"
        '
        'ButtonEdit
        '
        Me.ButtonEdit.Parent = Me
        Me.ButtonEdit.Bounds = New System.Drawing.Rectangle(56 * g_nResScaler, 28 * g_nResScaler, 48 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonEdit.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonEdit.Text = "Edit"
        '
        'ListViewMemorize
        '
        Me.ListViewMemorize.Columns.Add(Me.ColumnHeaderCategory)
        Me.ListViewMemorize.Columns.Add(Me.ColumnHeaderReference)
        Me.ListViewMemorize.Columns.Add(Me.ColumnHeaderTranslation)
        Me.ListViewMemorize.Columns.Add(Me.ColumnHeaderID)
        Me.ListViewMemorize.FullRowSelect = True
        Me.ListViewMemorize.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewMemorize.Parent = Me
        Me.ListViewMemorize.Bounds = New Rectangle(4 * g_nResScaler, 52 * g_nResScaler, 232 * g_nResScaler, 120 * g_nResScaler)
        Me.ListViewMemorize.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderCategory
        '
        Me.ColumnHeaderCategory.Text = "Category"
        Me.ColumnHeaderCategory.Width = 100 * g_nResScaler
        '
        'ColumnHeaderReference
        '
        Me.ColumnHeaderReference.Text = "Reference"
        Me.ColumnHeaderReference.Width = 112 * g_nResScaler
        '
        'ColumnHeaderTranslation
        '
        Me.ColumnHeaderTranslation.Text = "Translation"
        Me.ColumnHeaderTranslation.Width = 0 * g_nResScaler
        '
        'ColumnHeaderID
        '
        Me.ColumnHeaderID.Text = "ID"
        Me.ColumnHeaderID.Width = 0 * g_nResScaler
        '
        'PanelMemorize
        '
        Me.PanelMemorize.Parent = Me
        Me.PanelMemorize.Bounds = New Rectangle(4 * g_nResScaler, 176 * g_nResScaler, 232 * g_nResScaler, 116 * g_nResScaler)
        '
        'ButtonReview
        '
        Me.ButtonReview.Parent = PanelMemorize
        Me.ButtonReview.Bounds = New Rectangle(0, 0, 232 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonReview.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonReview.Text = "Review Memory Test Verses"
        '
        'ButtonReference
        '
        Me.ButtonReference.Parent = PanelMemorize
        Me.ButtonReference.Bounds = New Rectangle(0, 24 * g_nResScaler, 232 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonReference.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonReference.Text = "Associate Reference Test"
        '
        'ButtonBlanks
        '
        Me.ButtonBlanks.Parent = PanelMemorize
        Me.ButtonBlanks.Bounds = New Rectangle(0, 48 * g_nResScaler, 232 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonBlanks.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonBlanks.Text = "Fill In The Blanks Test"
        '
        'ButtonPosition
        '
        Me.ButtonPosition.Parent = PanelMemorize
        Me.ButtonPosition.Bounds = New Rectangle(0, 72 * g_nResScaler, 232 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonPosition.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonPosition.Text = "Word Position Test"
        '
        'ButtonLetter
        '
        Me.ButtonLetter.Parent = PanelMemorize
        Me.ButtonLetter.Bounds = New Rectangle(0, 96 * g_nResScaler, 232 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonLetter.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonLetter.Text = "First Letter Test"
        '
        'MemorizeForm
        '
        Me.ClientSize = New System.Drawing.Size(240, 293)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub

#End Region

End Class
