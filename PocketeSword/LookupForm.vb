''' <summary>
''' Lets the user pick a book, chapter and verse from three cascading list boxes, then closes as a
''' dialog with OK or Cancel. Choosing a book refills the chapter list through FillChaptersListBox
''' and empties the verse list. Choosing a chapter refills the verses through FillVersesListBox,
''' using the selected book's ID and the chapter text as a number. Two icon buttons, built in code
''' at the top right, set the dialog result. Every size and position is multiplied by g_nResScaler
''' so the layout scales with the screen resolution.
''' </summary>
Public Class LookupForm

    Public Sub New()
        MyBase.New()

        ' Errors in the rest of the constructor, such as a missing icon resource, are ignored and
        ' execution continues with the next statement.
        On Error Resume Next
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim PictureButtonCancel As New PictureButton
        Dim PictureButtonOk As New PictureButton
        With PictureButtonCancel
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' At scale 1 the cancel button is a 20-pixel square at x 198, y 2. At scale 2 it
            ' becomes 40 pixels at x 396, y 4, so it stays just left of the OK button.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If (g_nResScaler = 1) Then
                ' Scale 1 uses the small icon, and any other scale loads the 32-pixel variant from
                ' the assembly's embedded resources.
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        With PictureButtonOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If (g_nResScaler = 1) Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

    End Sub

    Private m_bSkip As Boolean = False

    Private Sub LookupForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        On Error Resume Next
        ' At scale 1 a one-pixel line is drawn at y 24. At higher scales a band g_nResScaler
        ' pixels tall is filled at 24 times the scale, keeping the separator proportional, for
        ' example 2 pixels at y 48 at scale 2.
        If (g_nResScaler = 1) Then
            Dim penLine As New Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushBand As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushBand, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushBand.Dispose()
        End If
    End Sub

    Private Sub LookupForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' Each list fills the client height minus the scaled 28-unit top strip, for example 320 −
        ' 56 = 264 at scale 2.
        Me.ListBoxBook.Height = Me.ClientSize.Height - (28 * g_nResScaler)
        Me.ListBoxChapter.Height = Me.ClientSize.Height - (28 * g_nResScaler)
        Me.ListBoxVerse.Height = Me.ClientSize.Height - (28 * g_nResScaler)
    End Sub

    ' User selects a book:
    ' -- prepare the chapter listbox
    ' -- clear the verse listbox
    Private Sub ListBoxBook_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxBook.SelectedIndexChanged
        ' While m_bSkip is set, the chapter and verse lists are left unchanged.
        If (m_bSkip) Then
            Return
        End If
        On Error Resume Next
        Dim Book As BookClass = DirectCast(ListBoxBook.SelectedItem, BookClass)
        FillChaptersListBox(ListBoxChapter, Book.ID)
        ListBoxVerse.Items.Clear()
    End Sub

    ' User selects a chapter:
    '-- Prepare the verse listbox with the verses for that chapter
    Private Sub ListBoxChapter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxChapter.SelectedIndexChanged
        On Error Resume Next
        Dim Book As BookClass = DirectCast(ListBoxBook.SelectedItem, BookClass)
        ListBoxVerse.Items.Clear()
        ' The chapter text is converted to an integer. If that conversion fails or no book is
        ' selected, the error is ignored and the verse list stays empty.
        FillVersesListBox(ListBoxVerse, Book.ID, CType(ListBoxChapter.Text, Integer))
    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormLookup.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' Setting DialogResult lets a ShowDialog caller read Cancel here, while the OK handler
        ' reports OK.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormLookup.Text = ""
        FormMain.Text = "Pocket e-Sword"
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
