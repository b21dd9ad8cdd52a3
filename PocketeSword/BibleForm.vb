''' <summary>
''' Builds a dialog with Compare and Parallel tabs, each given cancel and OK picture buttons whose
''' shared handlers reset the window titles, set the dialog result and close the form. Resizing
''' stretches the tab control and compare list to the client area, and the paint handlers draw a
''' black rule under the button row. Choosing "(None)" in one Bible box carries "(None)" into the
''' next box unless m_bSkip is set. All positions and sizes are multiplied by g_nResScaler.
''' </summary>
Public Class BibleForm

    ''' <summary>
    ''' When True, both combo box handlers return at once, so code filling or setting the boxes can
    ''' do so without the "(None)" cascade overwriting later boxes.
    ''' </summary>
    Public m_bSkip As Boolean = False

    Public Sub New()

        ' A failing statement, such as a missing icon resource, is skipped and construction
        ' carries on, so a button may show without an image instead of the form failing.
        On Error Resume Next

        InitializeComponent()

        '== Create
        Dim buttonClose As New PictureButton, buttonOk As New PictureButton

        '== Add Custom Controls
        With buttonClose
            .Parent = Me.TabPageCompare
            .BackColor = .Parent.BackColor
            ' At g_nResScaler 2 this gives a 40 by 40 button at (396, 4), and OK sits 40 pixels to
            ' its right; both end above the rule drawn at 24 scaled units.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' A scaler of 1 loads the small icon; any other value loads the 32 variant.
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        With buttonOk
            .Parent = Me.TabPageCompare
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        '== Create
        Dim buttonClose2 As New PictureButton, buttonOk2 As New PictureButton

        '== Add Custom Controls
        With buttonClose2
            ' The Parallel tab gets an identical pair wired to the same handlers, so both tabs
            ' close the dialog the same way.
            .Parent = Me.TabPageParallel
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        With buttonOk2
            .Parent = Me.TabPageParallel
            .BackColor = .Parent.BackColor
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

    End Sub

    Private Sub BibleForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        On Error Resume Next

        TabControlBible.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)

        ' The 32 scaled units of height taken off keep the list below the button row and rule, and
        ' the column is 20 scaled units narrower than the list, e.g. a list of client width 232 at
        ' scale 1 gets a 212-wide column.
        ListViewCompare.Size = New Size(TabPageCompare.ClientSize.Width - 8 * g_nResScaler, TabPageCompare.ClientSize.Height - 32 * g_nResScaler)
        ColumnHeaderCompare.Width = ListViewCompare.ClientSize.Width - 20 * g_nResScaler

    End Sub

    Private Sub ComboBoxBible2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxBible2.SelectedIndexChanged

        On Error Resume Next

        If m_bSkip Then
            Exit Sub
        End If
        ' Setting ComboBoxBible3 here can raise its own SelectedIndexChanged, which then clears
        ' ComboBoxBible4, so one "(None)" choice can empty both later boxes.
        If ComboBoxBible2.Text = "(None)" Then
            ComboBoxBible3.Text = "(None)"
        End If

    End Sub

    Private Sub ComboBoxBible3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxBible3.SelectedIndexChanged

        On Error Resume Next

        If m_bSkip Then
            Exit Sub
        End If
        If ComboBoxBible3.Text = "(None)" Then
            ComboBoxBible4.Text = "(None)"
        End If

    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        ' Cancel and OK run the same title reset and differ only in the DialogResult handed back
        ' to whoever showed the form.
        FormBible.Text = ""
        FormMain.Text = "Pocket " & "e-Sword"
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        FormBible.Text = ""
        FormMain.Text = "Pocket " & "e-Sword"
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub TabPageCompare_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPageCompare.Paint

        On Error Resume Next

        ' At scale 1 a one-pixel line is drawn; at higher scales a filled band g_nResScaler pixels
        ' tall at 24 times the scale keeps the rule in proportion, e.g. 2 pixels tall at y 48 for
        ' scale 2.
        If g_nResScaler = 1 Then
            Dim penLine As New Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If

    End Sub

    Private Sub TabPageParallel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabPageParallel.Paint

        On Error Resume Next

        If g_nResScaler = 1 Then
            Dim penLine As New Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, g_nResScaler)
            brushLine.Dispose()
        End If

    End Sub

End Class
