''' <summary>
''' Provides a form for entering or editing a prayer request: a title, the request text, a category,
''' a frequency and a start date. The constructor adds two picture buttons and a date picker sized
''' by g_nResScaler, and fills the category and frequency lists in a fixed order that matches the
''' stored 1-based codes. FillRequestsComboBox loads saved requests from a SQL Server CE file into a
''' selector, and choosing one copies its fields into the editors. Focus handlers show the soft
''' input panel and its menu, and the resize handlers shrink the request text box to fit. The OK
''' handler validates the fields in order and closes with DialogResult.OK; in edit mode an empty
''' title instead offers to delete the selected request.
''' </summary>
Public Class RequestForm

    Public Sub New()
        MyBase.New()

        ' With On Error Resume Next, any failing line is skipped and the rest still runs, so a
        ' missing icon resource leaves that button without an image but the form still builds.
        On Error Resume Next

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The buttons are locals, but setting Parent adds them to the form's controls, and
        ' AddHandler ties their clicks to the handlers below.
        Dim PictureButtonCancel As New PictureButton
        Dim PictureButtonOk As New PictureButton
        DateTimePickerRequest = New DateTimePickerControl.DateTimePicker

        With PictureButtonCancel
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Every coordinate is multiplied by g_nResScaler: at a scaler of 2 this button sits at
            ' (396, 4) and is 40 by 40. A scaler of exactly 1 picks the small icon, and any other
            ' value picks the 32 variant.
            .Bounds = New Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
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
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        With DateTimePickerRequest
            .Parent = Me
            .Bounds = New Rectangle(108 * g_nResScaler, 78 * g_nResScaler, 128 * g_nResScaler, 20 * g_nResScaler)
            ' The custom format shows the full month name, the day without a leading zero, and a
            ' four-digit year.
            .CustomFormat = "MMMM d, yyyy"
            .Format = DateTimePickerControl.DateTimePickerFormat.Custom
        End With

        ' Item order is the mapping for stored codes, because
        ' ComboBoxRequests_SelectedIndexChanged selects index Frequency - 1: Once is 1 and
        ' Answered is 5. Reordering these items changes the meaning of saved data.
        With ComboBoxFrequency
            .Items.Add("Once")
            .Items.Add("Daily")
            .Items.Add("Weekly")
            .Items.Add("Monthly")
            .Items.Add("Answered")
        End With

        ' Category codes follow the same rule as frequency, index = Type - 1, so Adoration is 1
        ' and Supplication is 4.
        With ComboBoxType
            .Items.Add("Adoration")
            .Items.Add("Confession")
            .Items.Add("Thanksgiving")
            .Items.Add("Supplication")
        End With

    End Sub

    Private Sub RequestForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        On Error Resume Next

        ' Draws the separator under the button row. At scaler 1 it is a one-pixel pen line at y =
        ' 24. Otherwise it is a filled bar g_nResScaler pixels thick, e.g. 2 pixels tall at y = 48
        ' for a scaler of 2.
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

    ''' <summary>
    ''' This also runs on VisibleChanged, so the layout is set when the form first appears. The
    ''' height left over for other controls is 210 scaled units when the input panel is up, 154 when
    ''' the selector shows, and 130 otherwise. For example, a client height of 268 at scaler 1 with
    ''' the selector shown gives a text box 114 tall.
    ''' </summary>
    Private Sub RequestForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.VisibleChanged

        On Error Resume Next

        If Me.InputPanel1.Enabled Then
            Me.TextBoxPrayer.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (210 * g_nResScaler))
        ElseIf Me.ComboBoxRequests.Visible Then
            Me.TextBoxPrayer.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (154 * g_nResScaler))
            ' The selector is pinned 24 scaled units above the bottom edge and is 22 tall. Its
            ' left edge of 4 is not scaled.
            Me.ComboBoxRequests.Bounds = New Rectangle(4, Me.ClientSize.Height - (24 * g_nResScaler), Me.ClientSize.Width - (8 * g_nResScaler), 22 * g_nResScaler)
        Else
            Me.TextBoxPrayer.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (130 * g_nResScaler))
        End If

    End Sub

    Private Sub ComboBoxRequests_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxRequests.SelectedIndexChanged

        On Error Resume Next

        ' The selected item is expected to be a PrayerClass added by FillRequestsComboBox. Its
        ' Type and Frequency are 1-based, so they are decremented to get list indices.
        Dim objPrayerClass As PrayerClass = CType(Me.ComboBoxRequests.SelectedItem, PrayerClass)

        Me.TextBoxTitle.Text = objPrayerClass.Title
        Me.TextBoxPrayer.Text = objPrayerClass.Request
        Me.ComboBoxType.SelectedIndex = objPrayerClass.Type - 1
        Me.ComboBoxFrequency.SelectedIndex = objPrayerClass.Frequency - 1
        Me.DateTimePickerRequest.Value = objPrayerClass.Start

    End Sub

    Private Sub ContextMenuPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuPopup.Popup

        On Error Resume Next

        ' Focus is set first so the selection being tested belongs to the text box. Only Copy and
        ' Cut depend on a selection; the other menu items are left as they are.
        Me.TextBoxPrayer.Focus()
        If Me.TextBoxPrayer.SelectedText.Length > 0 Then
            Me.MenuItemPopupCopy.Enabled = True
            Me.MenuItemPopupCut.Enabled = True
        Else
            Me.MenuItemPopupCopy.Enabled = False
            Me.MenuItemPopupCut.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Uses the same three height rules as the resize handler but does not move the selector, then
    ''' stores the panel state in g_bEnableSIP.
    ''' </summary>
    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged

        On Error Resume Next

        If Me.InputPanel1.Enabled Then
            Me.TextBoxPrayer.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (210 * g_nResScaler))
        ElseIf Me.ComboBoxRequests.Visible Then
            Me.TextBoxPrayer.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (154 * g_nResScaler))
        Else
            Me.TextBoxPrayer.Size = New Size(Me.ClientSize.Width - (8 * g_nResScaler), Me.ClientSize.Height - (130 * g_nResScaler))
        End If

        g_bEnableSIP = Me.InputPanel1.Enabled

    End Sub

    Private Sub MenuItemPopupCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupCopy.Click

        On Error Resume Next

        ' Briefly capturing the mouse lets GetCapture return the text box's native window handle.
        ' Capture is released at once, and the clipboard message goes straight to that window.
        ' Cut, Paste and Undo use the same pattern.
        Me.TextBoxPrayer.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxPrayer.Capture = False
        SendMessage(hWnd, WM_COPY, 0, 0)

    End Sub

    Private Sub MenuItemPopupCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupCut.Click

        On Error Resume Next

        Me.TextBoxPrayer.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxPrayer.Capture = False
        SendMessage(hWnd, WM_CUT, 0, 0)

    End Sub

    Private Sub MenuItemPopupPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupPaste.Click

        On Error Resume Next

        Me.TextBoxPrayer.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxPrayer.Capture = False
        SendMessage(hWnd, WM_PASTE, 0, 0)

    End Sub

    Private Sub MenuItemPopupSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupSelectAll.Click

        On Error Resume Next

        Me.TextBoxPrayer.SelectAll()

    End Sub

    Private Sub MenuItemPopupUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPopupUndo.Click

        On Error Resume Next

        Me.TextBoxPrayer.Capture = True
        Dim hWnd As IntPtr = GetCapture()
        Me.TextBoxPrayer.Capture = False
        SendMessage(hWnd, WM_UNDO, 0, 0)

    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        ' Resets the FormRequest and FormPrayer titles before closing with Cancel, the same way
        ' the OK path does.
        FormRequest.Text = ""
        FormPrayer.Text = "Pocket e-Sword"
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        ' Validation stops at the first failure: it shows a message, focuses the offending control
        ' and leaves the form open. An empty title in edit mode, when the selector is visible, is
        ' treated as a request to delete.
        If Me.TextBoxTitle.Text.Length = 0 Then
            If Me.ComboBoxRequests.Visible = False Then
                MessageBox.Show("Please enter a title for the Prayer Request.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Me.TextBoxTitle.Focus()
                Exit Sub
            Else
                ' The question defaults to No (Button2). A Yes deletes the selected request by ID
                ' and then falls through to close the form with OK.
                If MessageBox.Show("Are you sure you want to delete this prayer request?", "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Dim objPrayerClass As PrayerClass = CType(Me.ComboBoxRequests.SelectedItem, PrayerClass)
                    DeletePrayerRequest(objPrayerClass.ID)
                Else
                    MessageBox.Show("Please enter a title for the Prayer Request.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Me.TextBoxTitle.Focus()
                    Exit Sub
                End If
            End If
        Else
            ' The details, category and frequency checks run only when a title exists, so a
            ' confirmed delete skips them.
            If Me.TextBoxPrayer.Text.Length = 0 Then
                MessageBox.Show("Please enter the details for the Prayer Request.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Me.TextBoxPrayer.Focus()
                Exit Sub
            ElseIf Me.ComboBoxType.SelectedIndex = -1 Then
                MessageBox.Show("Please select the Prayer Request category.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Me.ComboBoxType.Focus()
                Exit Sub
            ElseIf Me.ComboBoxFrequency.SelectedIndex = -1 Then
                MessageBox.Show("Please select the Prayer Request frequency.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Me.ComboBoxFrequency.Focus()
                Exit Sub
            End If
        End If

        FormRequest.Text = ""
        FormPrayer.Text = "Pocket e-Sword"
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub TextBoxPrayer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPrayer.GotFocus

        On Error Resume Next

        ' Switching to MainMenuSIP and enabling InputPanel1 raises EnabledChanged, which shrinks
        ' the request box to leave room for the panel. TextBoxTitle_GotFocus does the same.
        Me.Menu = Me.MainMenuSIP
        g_bDisplaySIP = True
        DisplaySIP(g_bDisplaySIP)
        Me.InputPanel1.Enabled = True

    End Sub

    Private Sub TextBoxPrayer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPrayer.LostFocus

        On Error Resume Next

        ' The flag guard skips the hide steps when the panel is already marked hidden. When focus
        ' moves between the two text boxes, this LostFocus runs before the other box's GotFocus
        ' shows the panel again.
        If g_bDisplaySIP = False Then Exit Sub

        Me.InputPanel1.Enabled = False
        g_bDisplaySIP = False
        DisplaySIP(g_bDisplaySIP)
        Me.Menu = Nothing

    End Sub

    Private Sub TextBoxTitle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTitle.GotFocus

        On Error Resume Next

        Me.Menu = Me.MainMenuSIP
        g_bDisplaySIP = True
        DisplaySIP(g_bDisplaySIP)
        Me.InputPanel1.Enabled = True

    End Sub

    Private Sub TextBoxTitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTitle.LostFocus

        On Error Resume Next

        If g_bDisplaySIP = False Then Exit Sub

        Me.InputPanel1.Enabled = False
        g_bDisplaySIP = False
        DisplaySIP(g_bDisplaySIP)
        Me.Menu = Nothing

    End Sub

    Public Sub FillRequestsComboBox(ByVal SelectedPrayer As PrayerClass)

        Dim sqldr As System.Data.SqlServerCe.SqlCeDataReader
        Dim sqlcmd As System.Data.SqlServerCe.SqlCeCommand
        Dim sqlcon As System.Data.SqlServerCe.SqlCeConnection
        Dim nSelectedIndex As Integer

        ' With no file name, or no file on disk, the method returns and leaves the selector
        ' exactly as it was.
        If g_sPrayerFilename.Length = 0 Then Exit Sub
        If IO.File.Exists(g_sPrayerFilename) = False Then Exit Sub

        With ComboBoxRequests
            .Visible = False
            .Enabled = False
            .Items.Clear()
            ' DisplayMember makes the list show each PrayerClass object by its Title.
            .DisplayMember = "Title"
        End With

        Dim sConnect As String = "Persist Security Info=False; Data Source=" & g_sPrayerFilename & ""

        Try

' The Catch block jumps back to this label to open a fresh connection when SqlCeExceptionTryAgain
' allows it.
ConnectionErr:   ' try to connect to the database

            sqlcon = New System.Data.SqlServerCe.SqlCeConnection(sConnect)
            sqlcon.Open()

            Dim sSQL As String = "SELECT * FROM Requests ORDER BY ID"

            sqlcmd = New System.Data.SqlServerCe.SqlCeCommand(sSQL, sqlcon)
            sqldr = sqlcmd.ExecuteReader(CommandBehavior.SingleResult)

            Dim objPrayerClass As PrayerClass

            While sqldr.Read()

                objPrayerClass = New PrayerClass
                objPrayerClass.Frequency = CInt(sqldr("Frequency"))
                objPrayerClass.ID = CInt(sqldr("ID"))
                objPrayerClass.Request = CStr(sqldr("Request"))
                objPrayerClass.Start = CDate(sqldr("Start"))
                objPrayerClass.Title = CStr(sqldr("Title"))
                objPrayerClass.Type = CInt(sqldr("Type"))
                Me.ComboBoxRequests.Items.Add(objPrayerClass)

                ' remember the index to select when the list is displayed
                If objPrayerClass.ID = SelectedPrayer.ID Then
                    ' This keeps the list position of the row whose ID matches SelectedPrayer. If
                    ' no row matches, nSelectedIndex stays 0 and the first request is selected.
                    nSelectedIndex = Me.ComboBoxRequests.Items.IndexOf(objPrayerClass)
                End If
            End While

        Catch oEx As Exception

            ' try to connect again if the exception allows it
            If SqlCeExceptionTryAgain(oEx) = True Then
                ' Before retrying, the reader and connection are closed and the items cleared, so
                ' the list is rebuilt from scratch rather than doubled. If a retry is not allowed,
                ' the exception is swallowed and whatever rows were read stay in the list.
                If Not sqldr Is Nothing Then sqldr.Close()
                If Not sqlcon Is Nothing Then sqlcon.Close()
                Me.ComboBoxRequests.Items.Clear()
                GoTo ConnectionErr
            End If

        Finally

            ' Both objects are closed whether or not the read succeeded.
            If Not sqldr Is Nothing Then sqldr.Close()
            If Not sqlcon Is Nothing Then sqlcon.Close()

        End Try

        With Me.ComboBoxRequests
            .Enabled = True
            .Visible = True
            ' The selector is shown again even after a failed load. Setting SelectedIndex raises
            ' SelectedIndexChanged, which copies the chosen request into the editors; an empty
            ' list skips this.
            If .Items.Count > 0 Then .SelectedIndex = nSelectedIndex
        End With

        ' The objects are disposed only after the Finally block has already closed the reader and
        ' the connection.
        If sqlcmd IsNot Nothing Then sqlcmd.Dispose()
        If sqldr IsNot Nothing Then sqldr.Dispose()
        If sqlcon IsNot Nothing Then sqlcon.Dispose()

    End Sub

End Class
