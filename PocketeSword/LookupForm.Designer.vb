Partial Public Class LookupForm

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelLookupReference As System.Windows.Forms.Label

    Friend WithEvents ListBoxVerse As System.Windows.Forms.ListBox

    Friend WithEvents ListBoxChapter As System.Windows.Forms.ListBox

    Friend WithEvents ListBoxBook As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelLookupReference = New System.Windows.Forms.Label
        Me.ListBoxBook = New System.Windows.Forms.ListBox
        Me.ListBoxChapter = New System.Windows.Forms.ListBox
        Me.ListBoxVerse = New System.Windows.Forms.ListBox
        Me.LabelLookupReference.Parent = Me
        Me.ListBoxBook.Parent = Me
        Me.ListBoxChapter.Parent = Me
        Me.ListBoxVerse.Parent = Me
        Me.LabelLookupReference.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelLookupReference.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelLookupReference.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelLookupReference.Text = "Lookup Reference"
        Me.ListBoxBook.Bounds = New System.Drawing.Rectangle(4 * g_nResScaler, 28 * g_nResScaler, 120 * g_nResScaler, 254 * g_nResScaler)
        Me.ListBoxChapter.Bounds = New System.Drawing.Rectangle(132 * g_nResScaler, 28 * g_nResScaler, 48 * g_nResScaler, 254 * g_nResScaler)
        Me.ListBoxVerse.Bounds = New System.Drawing.Rectangle(188 * g_nResScaler, 28 * g_nResScaler, 48 * g_nResScaler, 254 * g_nResScaler)
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub
#End Region

End Class
