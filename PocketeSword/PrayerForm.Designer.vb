Partial Class PrayerForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents LabelPrayer As System.Windows.Forms.Label
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit As System.Windows.Forms.Button
    Friend WithEvents ListBoxPrayer As System.Windows.Forms.ListBox
    Friend WithEvents TextBoxPrayer As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePickerPrayer As DateTimePickerControl.DateTimePicker

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelPrayer = New System.Windows.Forms.Label()
        Me.ButtonAdd = New Button()
        Me.ButtonEdit = New Button()
        Me.ListBoxPrayer = New ListBox()
        Me.TextBoxPrayer = New TextBox()
        Me.LabelPrayer.Parent = Me
        Me.ButtonAdd.Parent = Me
        Me.ButtonEdit.Parent = Me
        Me.ListBoxPrayer.Parent = Me
        Me.TextBoxPrayer.Parent = Me
        Me.LabelPrayer.Font = New Font("Tahoma", 9, FontStyle.Bold)
        Me.LabelPrayer.ForeColor = SystemColors.Highlight
        Me.LabelPrayer.Bounds = New Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelPrayer.Text = "Prayer Requests"
        Me.ButtonAdd.Bounds = New Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 48 * g_nResScaler, 20 * g_nResScaler)
        ' Mono draws a label only where a whole line fits inside the button less 4 units a side: the padding makes that room.
        Me.ButtonAdd.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonAdd.Text = "Add"
        Me.ButtonEdit.Bounds = New Rectangle(56 * g_nResScaler, 28 * g_nResScaler, 48 * g_nResScaler, 20 * g_nResScaler)
        Me.ButtonEdit.Padding = New System.Windows.Forms.Padding(0, -2, 0, -2)
        Me.ButtonEdit.Text = "Edit"
        Me.ListBoxPrayer.Bounds = New Rectangle(4 * g_nResScaler, 52 * g_nResScaler, 232 * g_nResScaler, 76 * g_nResScaler)
        Me.TextBoxPrayer.Multiline = True
        Me.TextBoxPrayer.ReadOnly = True
        Me.TextBoxPrayer.ScrollBars = ScrollBars.Vertical
        Me.TextBoxPrayer.Bounds = New Rectangle(4 * g_nResScaler, 130 * g_nResScaler, 232 * g_nResScaler, 162 * g_nResScaler)
        Me.TextBoxPrayer.Text = ""
        Me.ClientSize = New Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub

End Class
