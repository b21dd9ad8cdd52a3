' A Windows CE dialog that collects the settings for a Bible reading plan: the books to read
' (checked in a tree), the weekdays, a target timeframe, a plan name and free-text comments. Every
' checkbox, radio button and tree change leads to ReadingPlanDetails. It recomputes chapters per
' reading day and an estimated plan length from the running chapter total that SelectChildren and
' UnselectChildren keep. The OK button only validates the inputs and the target .brp name before
' closing with DialogResult.OK. BuildReadingPlan, which nothing in this class calls, writes the
' database rows and relies on m_nDailyChapters having been set by ReadingPlanDetails first.
Imports System.Data.SqlServerCe
Imports System.Data.Common
Imports Microsoft.WindowsCE.Forms
Imports System.IO


Imports System.Runtime.InteropServices

Public Class WizardForm

    ''' <summary>
    ''' While True, ReadingPlanDetails returns at once, so a caller can change many controls without
    ''' recomputing the summary after each one.
    ''' </summary>
    Public m_bSkip As Boolean = False
    ''' <summary>
    ''' Number of checked weekday boxes, 0 to 7, recounted by ReadingPlanDays on every recompute.
    ''' </summary>
    Public m_nReadingDays As Integer
    ''' <summary>
    ''' Running sum of the chapters of checked tree nodes; only SelectChildren and UnselectChildren
    ''' change it, so it must stay in step with the tree's checked state.
    ''' </summary>
    Public m_nTotalChapters As Integer
    ''' <summary>
    ''' Holds the chosen timeframe in weeks after ReadingPlanTimeframe, then ReadingPlanDetails
    ''' overwrites it with the estimated number of weeks the plan actually takes.
    ''' </summary>
    Public m_nPlanWeeks As Integer
    ''' <summary>
    ''' Chapters per reading, at least 1 once ReadingPlanDetails has got past its early exits;
    ''' BuildReadingPlan sizes every reading with it.
    ''' </summary>
    Dim m_nDailyChapters As Integer

    Public Sub New()
        MyBase.New()

        ' Any failure below, such as a missing icon resource, skips that statement and
        ' construction carries on.
        On Error Resume Next

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim objButton As PictureButton


        ' Cancel and OK sit side by side in the header strip, with every coordinate multiplied by
        ' g_nResScaler so they keep their place at higher resolutions; any scaler other than 1
        ' loads the alternate ...32 icons.
        objButton = New PictureButton
        With objButton
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Drawing.Rectangle(198 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.cancel32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonCancel_Click
        End With

        objButton = New PictureButton
        With objButton
            .Parent = Me
            .BackColor = .Parent.BackColor
            .Bounds = New Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

    End Sub

    Private Sub WizardForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next

        ' Draws the header separator at y = 24 scaled: a one-pixel line at scaler 1, otherwise a
        ' filled rectangle g_nResScaler pixels tall so the line thickens with resolution, e.g.
        ' scaler 2 gives a 2-pixel bar at y = 48.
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

    Private Sub WizardForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        ' Below 240 scaled units the details box is hidden; otherwise it takes all the height
        ' beyond the first 214 units, e.g. a 268-pixel client area at scaler 1 leaves it 54
        ' pixels.
        If Me.ClientSize.Height < 240 * g_nResScaler Then
            TextBoxDetails.Visible = False
        Else
            TextBoxDetails.Visible = True
            TextBoxDetails.Height = Me.ClientSize.Height - 214 * g_nResScaler
        End If

    End Sub


    ''' <summary>
    ''' Each weekday box only triggers a full recompute, which recounts the checked days from
    ''' scratch.
    ''' </summary>
    Private Sub CheckBoxFriday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxFriday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub CheckBoxMonday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxMonday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub CheckBoxSaturday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSaturday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub CheckBoxSunday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxSunday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub CheckBoxThursday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxThursday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub CheckBoxTuesday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxTuesday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub CheckBoxWednesday_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxWednesday.CheckStateChanged
        ReadingPlanDetails()
    End Sub

    Private Sub PictureButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        ' The captions are reset exactly as on OK, so the titles are restored whichever button
        ' closes the dialog.
        FormWizard.Text = ""
        FormReading.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next

        ' Checks run in a fixed order and stop at the first failure: books, days, name, forbidden
        ' characters, then overwrite. Each failure leaves the dialog open with no result set, and
        ' nothing is written here.
        If m_nTotalChapters = 0 Then
            MessageBox.Show("No books of the bible have been selected to read.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If m_nReadingDays = 0 Then
            MessageBox.Show("No days of the week have been selected to read.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If TextBoxName.Text.Length = 0 Then
            MessageBox.Show("Please enter a name for the Reading Plan.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        End If

        ' InStr returns a 1-based position or 0, so any nonzero position counts as True; a name
        ' containing any of these characters, a dot included, gets the same message.
        If InStr(TextBoxName.Text, "\") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, "/") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, ":") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, "*") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, "?") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, """") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, "<") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, ">") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, "|") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        ElseIf InStr(TextBoxName.Text, ".") Then
            MessageBox.Show("Plan Name cannot contain \/:*?""<>|.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            TextBoxName.Focus()
            Exit Sub
        End If

        ' The plan file goes in the application folder as the trimmed name plus .brp, e.g.
        ' "Gospels" gives g_sAppPath\Gospels.brp; the overwrite prompt defaults to No.
        Dim sPlanFile As String = g_sAppPath & "\" & TextBoxName.Text.Trim & ".brp"
        If File.Exists(sPlanFile) Then
            If MessageBox.Show(sPlanFile & " already exists.  Do you want to overwrite it?", "Pocket e-Sword", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                TextBoxName.Focus()
                Exit Sub
            End If
        End If

        FormWizard.Text = ""
        FormReading.Text = "Pocket e-Sword"
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button being cleared and the one being set, so one choice
    ''' can recompute twice; each pass starts from the checked button, so the result is the same.
    ''' </summary>
    Private Sub RadioButton1Month_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1Month.CheckedChanged
        ReadingPlanDetails()
    End Sub

    Private Sub RadioButton1Year_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1Year.CheckedChanged
        ReadingPlanDetails()
    End Sub

    Private Sub RadioButton2Months_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2Months.CheckedChanged
        ReadingPlanDetails()
    End Sub

    Private Sub RadioButton3Months_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3Months.CheckedChanged
        ReadingPlanDetails()
    End Sub

    Private Sub RadioButton6Months_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton6Months.CheckedChanged
        ReadingPlanDetails()
    End Sub

    Private Sub RadioButton9Months_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton9Months.CheckedChanged
        ReadingPlanDetails()
    End Sub

    Private Sub TextBoxName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.GotFocus
        On Error Resume Next

        ' Showing the soft input panel swaps in the SIP menu, and the global g_bDisplaySIP records
        ' that this box turned it on.
        Menu = MainMenuSIP
        g_bDisplaySIP = True
        DisplaySIP(g_bDisplaySIP)
        InputPanel1.Enabled = True


    End Sub

    Private Sub TextBoxName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.LostFocus
        On Error Resume Next

        ' Undoes only what GotFocus set up, in reverse order, and does nothing when the panel flag
        ' is already off.
        If g_bDisplaySIP = False Then
            Exit Sub
        End If

        InputPanel1.Enabled = False
        g_bDisplaySIP = False
        DisplaySIP(g_bDisplaySIP)
        Menu = Nothing

    End Sub

    Private Sub TreeViewWizard_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewWizard.AfterCheck
        On Error Resume Next

        ' Checked changes made in code, as SelectChildren and UnselectChildren make, arrive with
        ' TreeViewAction.Unknown, so only user clicks cascade to child nodes; the recompute still
        ' runs for every change.
        If Not (e.Action = TreeViewAction.Unknown) Then
            If e.Node.Checked = True Then
                SelectChildren(e.Node)
            Else
                UnselectChildren(e.Node)
            End If
        End If
        ReadingPlanDetails()

    End Sub

    ''' <summary>
    ''' Rewrites the Readings and Details tables of the SQL Server CE database at sDatabase from the
    ''' current dialog state. m_nDailyChapters must be at least 1, as ReadingPlanDetails leaves it;
    ''' with 0 the chapter loops below would not advance.
    ''' </summary>
    Public Sub BuildReadingPlan(ByVal sDatabase As String)

        Dim sSQL As String
        Dim i As Integer
        Dim nStart, nEnd, nReadingDayCount, nCurrentReading, nTotalChapters, nReadingsChapters As Integer
        Dim objCommand As New SqlCeCommand
        Dim CurrentBook As BookClass

        Cursor.Current = Cursors.WaitCursor

        Dim sConnectionString As String
        sConnectionString = "Persist Security Info=False; Data Source=" & sDatabase & ""

        Dim objConnection As SqlCeConnection = Nothing
        Try
            ' The Do exists only for retries: when SqlCeExceptionTryAgain accepts the exception,
            ' the connection is closed and the whole build reruns; every other path leaves after
            ' one pass.
            Do
                Try
                    objConnection = New SqlCeConnection(sConnectionString)
                    objConnection.Open()

                    ' a retried attempt starts again from an empty plan
                    objCommand = New SqlCeCommand("DELETE FROM Readings", objConnection)
                    objCommand.ExecuteNonQuery()
                    objCommand.CommandText = "DELETE FROM Details"
                    objCommand.ExecuteNonQuery()

                    ' Each weekday flag is written as 1 or 0 via Convert.ToByte, while the
                    ' free-text comments go through a parameter.
                    sSQL = "INSERT INTO Details (Sunday, Monday, Tuesday, Wednesday, Thursday, Friday, Saturday, Comments) VALUES (" & Convert.ToByte(CheckBoxSunday.Checked) & ", " & Convert.ToByte(CheckBoxMonday.Checked) & ", " & Convert.ToByte(CheckBoxTuesday.Checked) & ", " & Convert.ToByte(CheckBoxWednesday.Checked) & ", " & Convert.ToByte(CheckBoxThursday.Checked) & ", " & Convert.ToByte(CheckBoxFriday.Checked) & ", " & Convert.ToByte(CheckBoxSaturday.Checked) & ", @Comments)"
                    objCommand = New SqlCeCommand(sSQL, objConnection)
                    objCommand.Parameters.Add(New SqlCeParameter("@Comments", TextBoxDetails.Text))
                    objCommand.ExecuteNonQuery()
                    objCommand.Parameters.Clear()

                    ' Day numbers count reading days from 1, not calendar dates; nReadingsChapters
                    ' carries the chapters still owed to the current day when a reading stops at a
                    ' book's end.
                    nReadingDayCount = 1
                    nCurrentReading = 0
                    nReadingsChapters = 0

                    Dim objTreeNode As TreeNode
                    ' Checked books of the first group under the root, in tree order; each node's
                    ' Tag is the key into Books.
                    For Each objTreeNode In TreeViewWizard.Nodes.Item(0).Nodes.Item(0).Nodes

                        If Not objTreeNode.Checked Then
                            Continue For
                        End If
                        CurrentBook = Books(CType(objTreeNode, TreeNode).Tag)

                        nTotalChapters = CurrentBook.Chapters
                        i = 1
                        Do Until i > nTotalChapters

                            ' A carried shortfall makes this reading just long enough to finish
                            ' the day; otherwise a full m_nDailyChapters is taken. Example at 3 a
                            ' day, a 4-chapter book then a 10-chapter book: day 1 reads 1-3, day 2
                            ' reads 4-4, and the shortfall of 2 gives book two 1-2, still on day
                            ' 2. Days 3, 4 and 5 then read 3-5, 6-8 and 9-10.
                            If nReadingsChapters > 0 Then
                                nEnd = i + nReadingsChapters - 1
                                nReadingsChapters = 0
                            Else
                                nEnd = i + (m_nDailyChapters - nReadingsChapters) - 1
                            End If

                            ' Clips the reading at the book's end and records how many chapters
                            ' the day still lacks.
                            If nEnd > nTotalChapters Then
                                nReadingsChapters = nEnd - nTotalChapters
                                nEnd = nTotalChapters
                            End If

                            nCurrentReading = nCurrentReading + 1

                            sSQL = "INSERT INTO Readings (ID, Day, Book, StartChapter, EndChapter, Completed) VALUES (" & nCurrentReading & ", " & nReadingDayCount & ", " & CurrentBook.ID & ", " & i & ", " & nEnd & ", 0)"
                            objCommand.CommandText = sSQL
                            objCommand.ExecuteNonQuery()

                            i = nEnd + 1

                            ' The day advances only when this reading filled it; a clipped reading
                            ' leaves the day open for the next book.
                            If nReadingsChapters = 0 Then nReadingDayCount = nReadingDayCount + 1
                        Loop
                    Next

                    ' The second group under the root is walked the same way, and the shortfall
                    ' and day count carry over from the first group, so one day can span both.
                    For Each objTreeNode In TreeViewWizard.Nodes.Item(0).Nodes.Item(1).Nodes

                        If Not objTreeNode.Checked Then
                            Continue For
                        End If
                        CurrentBook = Books(CType(objTreeNode, TreeNode).Tag)

                        nTotalChapters = CurrentBook.Chapters
                        i = 1
                        Do Until i > nTotalChapters

                            If nReadingsChapters > 0 Then
                                nEnd = i + nReadingsChapters - 1
                                nReadingsChapters = 0
                            Else
                                nEnd = i + (m_nDailyChapters - nReadingsChapters) - 1
                            End If

                            If nEnd > nTotalChapters Then
                                nReadingsChapters = nEnd - nTotalChapters
                                nEnd = nTotalChapters
                            End If

                            nCurrentReading = nCurrentReading + 1

                            sSQL = "INSERT INTO Readings (ID, Day, Book, StartChapter, EndChapter, Completed) VALUES (" & nCurrentReading & ", " & nReadingDayCount & ", " & CurrentBook.ID & ", " & i & ", " & nEnd & ", 0)"
                            objCommand.CommandText = sSQL
                            objCommand.ExecuteNonQuery()

                            i = nEnd + 1

                            If nReadingsChapters = 0 Then nReadingDayCount = nReadingDayCount + 1
                        Loop
                    Next

                    ' Reached only when every insert succeeded.
                    Exit Do

                Catch sqlExcept As Exception

                    ' Retryable errors rebuild from scratch; any other error shows a message and
                    ' stops, and rows inserted before the failure stay in the tables.
                    If SqlCeExceptionTryAgain(sqlExcept) Then
                        If Not objConnection Is Nothing Then objConnection.Close()
                        Continue Do
                    End If

                    MessageBox.Show("Error populating '" & sDatabase & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

                End Try
                Exit Do
            Loop

        Finally
            If Not objConnection Is Nothing Then objConnection.Close()
        End Try

        If Not objCommand Is Nothing Then objCommand.Dispose()

        If Not objConnection Is Nothing Then objConnection.Dispose()
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Counts the checked weekday boxes into m_nReadingDays; it runs on every recompute, so the
    ''' count follows the boxes.
    ''' </summary>
    Private Sub ReadingPlanDays()
        Dim nTotalDays As Integer = 0
        On Error Resume Next

        If CheckBoxSunday.Checked Then nTotalDays = nTotalDays + 1
        If CheckBoxMonday.Checked Then nTotalDays = nTotalDays + 1
        If CheckBoxTuesday.Checked Then nTotalDays = nTotalDays + 1
        If CheckBoxWednesday.Checked Then nTotalDays = nTotalDays + 1
        If CheckBoxThursday.Checked Then nTotalDays = nTotalDays + 1
        If CheckBoxFriday.Checked Then nTotalDays = nTotalDays + 1
        If CheckBoxSaturday.Checked Then nTotalDays = nTotalDays + 1

        m_nReadingDays = nTotalDays

    End Sub

    ''' <summary>
    ''' Recomputes the summary text from m_nTotalChapters, the weekday count and the timeframe, and
    ''' sets m_nDailyChapters for BuildReadingPlan.
    ''' </summary>
    Public Sub ReadingPlanDetails()

        Dim nTotalReadingDays, nReadingDays As Integer

        On Error Resume Next

        If m_bSkip Then Exit Sub

        If m_nTotalChapters = 0 Then
            TextBoxDetails.Text = "You have not selected any books of the Bible to read."
            Exit Sub
        End If

        ReadingPlanDays()
        If m_nReadingDays = 0 Then
            TextBoxDetails.Text = "You have not selected any days of the week to read."
            Exit Sub
        End If

        ReadingPlanTimeframe()
        ' The / division is floating point, and the assignment rounds to the nearest integer, so
        ' the rate can round up or down: 1189 chapters over 7 days and 52 weeks is 3.27, giving 3.
        ' Anything below 0.5 rounds to 0 and is raised to 1 next.
        m_nDailyChapters = m_nTotalChapters / (m_nReadingDays * m_nPlanWeeks)

        If m_nDailyChapters = 0 Then m_nDailyChapters = 1

        ' Reading days is the ceiling of chapters over the daily rate: 1189 \ 3 = 396, and since
        ' 1189 / 3 = 396.33 is larger, the result becomes 397.
        nTotalReadingDays = m_nTotalChapters \ m_nDailyChapters

        If nTotalReadingDays < (m_nTotalChapters / m_nDailyChapters) Then
            nTotalReadingDays = nTotalReadingDays + 1
        End If

        ' Replaces the chosen timeframe with the resulting length, again a ceiling: 397 days at 7
        ' a week is 56.7, so 57 weeks. ReadingPlanTimeframe sets the chosen value again on the
        ' next recompute.
        m_nPlanWeeks = nTotalReadingDays \ m_nReadingDays
        If m_nPlanWeeks < (nTotalReadingDays / m_nReadingDays) Then
            m_nPlanWeeks = m_nPlanWeeks + 1
        End If

        TextBoxDetails.Text = "You have chosen to read " & m_nTotalChapters & " chapter(s) of the Bible.  You have also selected to read " & m_nReadingDays & " day(s) a week.  The current timeframe option will require you to read " & m_nDailyChapters & " chapter(s) on each of the reading plan dates.  These settings will result in " & nTotalReadingDays & " reading plan dates being created, and will take about " & m_nPlanWeeks & " weeks to complete."

    End Sub

    ''' <summary>
    ''' Maps the checked timeframe button to weeks; if none is checked, m_nPlanWeeks keeps its
    ''' previous value, which may be the estimate from the last recompute.
    ''' </summary>
    Private Sub ReadingPlanTimeframe()
        On Error Resume Next

        If RadioButton1Month.Checked = True Then
            m_nPlanWeeks = 4
        End If

        If RadioButton2Months.Checked = True Then
            m_nPlanWeeks = 8
        End If

        If RadioButton3Months.Checked = True Then
            m_nPlanWeeks = 13
        End If

        If RadioButton6Months.Checked = True Then
            m_nPlanWeeks = 26
        End If

        If RadioButton9Months.Checked = True Then
            m_nPlanWeeks = 39
        End If

        If RadioButton1Year.Checked = True Then
            m_nPlanWeeks = 52
        End If

    End Sub

    ''' <summary>
    ''' Checks a node and its subtree, adding to m_nTotalChapters: the node's own chapters are added
    ''' unconditionally, and each child's only when that child goes from unchecked to checked.
    ''' </summary>
    Private Sub SelectChildren(ByVal objChildNode As TreeNode)
        'workaround for sub-nodes to not be selected
        On Error Resume Next

        objChildNode.Checked = True
        Dim CurrentBook As BookClass = Books(objChildNode.Tag)
        m_nTotalChapters = m_nTotalChapters + CurrentBook.Chapters

        Dim currNode As TreeNode
        For Each currNode In objChildNode.Nodes
            If currNode.Checked Then
            Else
                currNode.Checked = True
                CurrentBook = Books(currNode.Tag)
                m_nTotalChapters = m_nTotalChapters + CurrentBook.Chapters
            End If

            If currNode.Nodes.Count > 0 Then
                SelectChildren(currNode)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirror of SelectChildren: clears the node and its subtree, subtracting the node's chapters
    ''' unconditionally and each child's only when that child was checked.
    ''' </summary>
    Private Sub UnselectChildren(ByVal objChildNode As TreeNode)
        'workaround for sub-nodes to not be selected
        On Error Resume Next

        Dim CurrentBook As BookClass
        objChildNode.Checked = False
        CurrentBook = Books(objChildNode.Tag)
        m_nTotalChapters = m_nTotalChapters - CurrentBook.Chapters

        Dim currNode As TreeNode
        For Each currNode In objChildNode.Nodes
            If currNode.Checked = True Then
                currNode.Checked = False
                CurrentBook = Books(currNode.Tag)
                m_nTotalChapters = m_nTotalChapters - CurrentBook.Chapters
            End If

            If currNode.Nodes.Count > 0 Then
                UnselectChildren(currNode)
            End If
        Next

    End Sub

End Class
