' This form lists the memory verses due on a chosen date and opens dialogs for adding, editing and
' testing them. The constructor adds an OK picture button and a date picker, both sized by
' g_nResScaler, and the Paint and Resize handlers keep the layout scaled. FillMemoryVersesListView
' reads the Memorize table from the SQL CE file in g_sMemoryFilename and keeps rows whose
' frequency rule matches the date. It fills both the shared Memorize collection and the list view,
' whose fourth column holds each verse's ID for the Edit handler. The add, edit and date-change
' handlers rebuild the list and enable the six action buttons only when at least one verse is
' listed.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.SqlServerCe

Public Class MemorizeForm

    ''' <summary>
    ''' Set to True while the list view or the Bibles collection is being rebuilt, and back to False
    ''' once the rebuild is done.
    ''' </summary>
    Private m_bSkip As Boolean = False
    ''' <summary>
    ''' Records whether LoadResources found at least one Bible in the resource path.
    ''' </summary>
    Private m_bResources As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim PictureButtonOk As New PictureButton
        ' DateTimePickerMemorize is a field whose CloseUp event has a Handles clause, so assigning
        ' the new picker here attaches DateTimePickerMemorize_CloseUp to it.
        DateTimePickerMemorize = New DateTimePickerControl.DateTimePicker()

        With PictureButtonOk
            .Parent = Me
            .BackColor = .Parent.BackColor
            ' Layout values are base units multiplied by the scale factor, so a scaler of 2 gives
            ' a 40 by 40 button at 436, 4.
            .Bounds = New System.Drawing.Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' A scaler of 1 loads the small OK icon; any other scale loads the 32-pixel one.
            If g_nResScaler = 1 Then
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            AddHandler .Click, AddressOf PictureButtonOk_Click
        End With

        ' Clearing the local variable leaves the button in place, because it stays reachable as a
        ' child of the form and through its Click handler.
        PictureButtonOk = Nothing

        With DateTimePickerMemorize
            .Parent = Me
            .Bounds = New System.Drawing.Rectangle(108 * g_nResScaler, 28 * g_nResScaler, 128 * g_nResScaler, 20 * g_nResScaler)
            .CustomFormat = "MMMM d, yyyy"
            .Format = DateTimePickerControl.DateTimePickerFormat.Custom
        End With

    End Sub

    Private Sub MemorizeForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        On Error Resume Next
        ' Draws the divider under the top row at 24 base units. At scale 1 this is a one-pixel
        ' line; otherwise it is a filled bar as thick as the scaler, so a scaler of 2 gives a
        ' 2-pixel bar at y 48.
        If g_nResScaler = 1 Then
            Dim penLine As New System.Drawing.Pen(Color.Black)
            e.Graphics.DrawLine(penLine, 0, 24, Me.Width, 24)
            penLine.Dispose()
        Else
            Dim brushLine As New SolidBrush(System.Drawing.Color.Black)
            e.Graphics.FillRectangle(brushLine, 0, 24 * g_nResScaler, Me.Width, 1 * g_nResScaler)
            brushLine.Dispose()
        End If

    End Sub

    Private Sub MemorizeForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' The list takes all client height except 176 scaled units, and the panel sits 120 units
        ' above the bottom. At scale 1 with a client height of 268, the list is 92 high and the
        ' panel starts at y 148.
        ListViewMemorize.Height = Me.ClientSize.Height - (176 * g_nResScaler)
        PanelMemorize.Location = New Point(4 * g_nResScaler, Me.ClientSize.Height - (120 * g_nResScaler))

    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

        On Error Resume Next

        ' A single MemoryForm is created on first use and reused, so every field is reset here
        ' before it is shown.
        If FormMemory Is Nothing Then
            FormMemory = New MemoryForm
        End If

        With FormMemory
            .HtmlViewerPreview.ClearType = g_bClearType
            .HtmlViewerPreview.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerPreview.Clear()
            .TextBoxVerse.Text = ""
            .DateTimePickerMemory.Value = Date.Today

            ' The verse picker is hidden for adding and shown for editing, where it selects the
            ' record being changed.
            .ComboBoxMemoryVerses.Visible = False
            ' Translations are filled once. LoadResources clears this list when it reloads Bibles,
            ' which makes the next open fill it again.
            If .ComboBoxTranslation.Items.Count = 0 Then

                .FillMemoryBiblesComboBox(.ComboBoxTranslation)

            End If
            ' Each combo falls back to its first entry so that its Text and SelectedIndex are
            ' valid when AddMemoryVerse reads them.
            If .ComboBoxTranslation.SelectedIndex = -1 Then
                .ComboBoxTranslation.SelectedIndex = 0
            End If
            If .ComboBoxCategory.SelectedIndex = -1 Then
                .ComboBoxCategory.SelectedIndex = 0
            End If
            If .ComboBoxFrequency.SelectedIndex = -1 Then
                .ComboBoxFrequency.SelectedIndex = 0
            End If
            .Menu = Nothing
        End With

        ' This form's caption is blanked and the application name moves to the dialog being shown.
        ' PictureButtonOk_Click later hands the name to the main form.
        FormMemorize.Text = ""
        FormMemory.Text = "Pocket e-Sword"

        If FormMemory.ShowDialog() = Windows.Forms.DialogResult.OK Then
            With FormMemory
                ' Frequency is stored as SelectedIndex + 1, so the first entry becomes 1, which
                ' FillMemoryVersesListView treats as daily.
                AddMemoryVerse(.TextBoxVerse.Text, .ComboBoxTranslation.Text, .ComboBoxCategory.Text, .ComboBoxFrequency.SelectedIndex + 1, .DateTimePickerMemory.Value)
            End With
            ' Rebuilds the list for the current moment rather than for the date shown in the
            ' picker.
            FillMemoryVersesListView(Now())
            Dim bValue As Boolean = IIf(ListViewMemorize.Items.Count >= 1, True, False)
            ButtonEdit.Enabled = bValue
            ButtonBlanks.Enabled = bValue
            ButtonLetter.Enabled = bValue
            ButtonPosition.Enabled = bValue
            ButtonReference.Enabled = bValue
            ButtonReview.Enabled = bValue
        End If
    End Sub

    Private Sub ButtonBlanks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBlanks.Click
        On Error Resume Next

        ' The test form is reused, so the viewer's ClearType and zoom are copied from the global
        ' settings on every open.
        If FormBlanks Is Nothing Then
            FormBlanks = New BlanksForm
        End If

        With FormBlanks
            .HtmlViewerBlanks.ClearType = g_bClearType
            .HtmlViewerBlanks.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerBlanks.Clear()
            .BuildBlanksTest()
        End With

        FormMemorize.Text = ""
        FormBlanks.Text = "Pocket e-Sword"
        FormBlanks.ShowDialog()

    End Sub

    Private Sub ButtonEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEdit.Click
        On Error Resume Next

        ' Editing needs a selected row; with no selection the handler does nothing.
        If ListViewMemorize.SelectedIndices.Count = 0 Then
            Exit Sub
        End If

        If FormMemory Is Nothing Then
            FormMemory = New MemoryForm
        End If

        Dim bValue As Boolean

        With FormMemory
            .HtmlViewerPreview.ClearType = g_bClearType
            .HtmlViewerPreview.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerPreview.Clear()
            If .ComboBoxTranslation.Items.Count = 0 Then
                .FillMemoryBiblesComboBox(.ComboBoxTranslation)
            End If
            .ComboBoxMemoryVerses.Visible = True
            Dim lvi As ListViewItem
            ' The fourth column, index 3, holds the verse ID written by FillMemoryVersesListView;
            ' the dialog's verse list is filled around that ID.
            lvi = ListViewMemorize.Items(ListViewMemorize.SelectedIndices(0))
            .FillMemoryVersesComboBox(CInt(lvi.SubItems(3).Text))
            .Menu = Nothing
        End With

        FormMemorize.Text = ""
        FormMemory.Text = "Pocket e-Sword"

        If FormMemory.ShowDialog() = Windows.Forms.DialogResult.OK Then
            With FormMemory
                ' The record saved is the one chosen in the dialog's verse combo, which can differ
                ' from the row that was selected when the dialog opened.
                Dim m As MemoryClass = .ComboBoxMemoryVerses.SelectedItem
                EditMemoryVerse(m.ID, .TextBoxVerse.Text, .ComboBoxTranslation.Text, .ComboBoxCategory.Text, .ComboBoxFrequency.SelectedIndex + 1, .DateTimePickerMemory.Value)
            End With
            ' After an edit the list is rebuilt for today, not for the date in the picker.
            FillMemoryVersesListView(Date.Today)
            bValue = IIf(ListViewMemorize.Items.Count >= 1, True, False)
            ButtonEdit.Enabled = bValue
            ButtonBlanks.Enabled = bValue
            ButtonLetter.Enabled = bValue
            ButtonPosition.Enabled = bValue
            ButtonReference.Enabled = bValue
            ButtonReview.Enabled = bValue
        End If

    End Sub

    Private Sub ButtonLetter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLetter.Click
        On Error Resume Next

        If FormLetter Is Nothing Then
            FormLetter = New LetterForm
        End If

        With FormLetter
            .HtmlViewerLetter.ClearType = g_bClearType
            .HtmlViewerLetter.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerLetter.Clear()
            .BuildLetterTest()
        End With

        FormMemorize.Text = ""
        FormLetter.Text = "Pocket e-Sword"
        FormLetter.ShowDialog()

    End Sub

    Private Sub ButtonPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPosition.Click
        On Error Resume Next

        If FormPosition Is Nothing Then
            FormPosition = New PositionForm
        End If

        With FormPosition
            .HtmlViewerPosition.ClearType = g_bClearType
            .HtmlViewerPosition.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerPosition.Clear()
            .BuildPositionTest()
        End With

        FormMemorize.Text = ""
        FormPosition.Text = "Pocket e-Sword"
        FormPosition.ShowDialog()

    End Sub

    Private Sub ButtonReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReference.Click
        On Error Resume Next

        If FormReference Is Nothing Then
            FormReference = New ReferenceForm
        End If

        With FormReference
            .HtmlViewerReference.ClearType = g_bClearType
            .HtmlViewerReference.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerReference.Clear()
            Dim nVerseCount As Integer = Memorize.Count
            ' Choice buttons 2 to 6 are shown only as far as the number of listed verses allows.
            ' With 4 verses, choices 2, 3 and 4 are shown and 5 and 6 are hidden.
            .RadioButtonReference6.Visible = IIf(nVerseCount >= 6, True, False)
            .RadioButtonReference5.Visible = IIf(nVerseCount >= 5, True, False)
            .RadioButtonReference4.Visible = IIf(nVerseCount >= 4, True, False)
            .RadioButtonReference3.Visible = IIf(nVerseCount >= 3, True, False)
            .RadioButtonReference2.Visible = IIf(nVerseCount >= 2, True, False)
            .BuildReferenceTest()
        End With

        FormMemorize.Text = ""
        FormReference.Text = "Pocket e-Sword"
        FormReference.ShowDialog()

    End Sub

    Private Sub ButtonReview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReview.Click
        On Error Resume Next

        If FormReview Is Nothing Then
            FormReview = New ReviewForm
        End If

        With FormReview

            .HtmlViewerReview.ClearType = g_bClearType
            .HtmlViewerReview.ZoomLevel = g_nHtmlTextSize
            .HtmlViewerReview.Clear()

            Dim nVerseCount As Integer = Memorize.Count
            .LoadReviewVerse(True)

        End With

        FormMemorize.Text = ""
        FormReview.Text = "Pocket e-Sword"
        FormReview.ShowDialog()

    End Sub

    Private Sub DateTimePickerMemorize_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerMemorize.CloseUp
        On Error Resume Next
        ' Processes pending messages so the closed drop-down is repainted before the database
        ' query runs.
        Application.DoEvents()
        FillMemoryVersesListView(DateTimePickerMemorize.Value)

        Dim bValue As Boolean = IIf(ListViewMemorize.Items.Count >= 1, True, False)
        ButtonEdit.Enabled = bValue
        ButtonBlanks.Enabled = bValue
        ButtonLetter.Enabled = bValue
        ButtonPosition.Enabled = bValue
        ButtonReference.Enabled = bValue
        ButtonReview.Enabled = bValue

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        FormMemorize.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' The OK button closes the form with a Cancel result and gives the application title back
        ' to the main form.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the Memorize collection and the list view for dateView. It returns without touching
    ''' either when no memory file is named or the file is missing.
    ''' </summary>
    Public Sub FillMemoryVersesListView(ByVal dateView As Date)

        Dim scntMemory As SqlCeConnection
        Dim srMemory As SqlCeDataReader
        Dim scCmd As New SqlCeCommand

        If g_sMemoryFilename.Length = 0 Then
            Exit Sub
        End If

        If Not System.IO.File.Exists(g_sMemoryFilename) Then
            Exit Sub
        End If

        ' While the rows are added, the list is hidden and disabled and m_bSkip is set; all three
        ' are restored after the read.
        m_bSkip = True

        Memorize.Clear()

        With ListViewMemorize
            .Visible = False
            .Enabled = False
            .Items.Clear()
        End With

        Dim sDataSource As String
        sDataSource = "Persist Security Info=False; Data Source=" & g_sMemoryFilename & ""

        Dim nValue As Integer
        Dim sValue As String
        Dim dStart As DateTime
        Dim m As MemoryClass
        Try
            ' The outer loop retries the whole query whenever SqlCeExceptionTryAgain accepts the
            ' exception. Each retry closes the reader and connection and clears partial results so
            ' that rows are not added twice. Any other exception ends the loop and keeps the rows
            ' read so far.
            While True
                Try
                    scntMemory = New SqlCeConnection(sDataSource)
                    scntMemory.Open()

                    ' Rows with frequency 5 are never listed. The rest are grouped by category and
                    ' then by ID.
                    sValue = "SELECT * FROM Memorize WHERE Frequency <> 5 ORDER BY Category, ID"
                    scCmd = New SqlCeCommand(sValue, scntMemory)
                    srMemory = scCmd.ExecuteReader(CommandBehavior.SingleResult)

                    While srMemory.Read
                        dStart = CDate(srMemory("Start"))
                        ' A verse is not listed before its start date.
                        If dateView < dStart Then
                            Continue While
                        End If
                        nValue = CInt(srMemory("Frequency"))
                        Select Case nValue
                            Case 1 ' daily
                            Case 2 'weekly
                                ' Weekly verses appear when the whole days since the start are a
                                ' multiple of 7. A view 14 days after the start shows the verse;
                                ' 15 days after, 15 mod 7 is 1, so it is skipped.
                                If dateView.Subtract(dStart).Days Mod 7 <> 0 Then
                                    Continue While
                                End If
                            Case 3 ' monthly
                                ' Monthly verses appear on the same day of the month as the start.
                                ' A verse starting on the 31st therefore appears only in months
                                ' that have a 31st.
                                If dateView.Day <> dStart.Day Then
                                    Continue While
                                End If
                            Case 4 ' random
                                ' Random verses draw a whole number from 1 to the day of the month
                                ' and are kept when it is a multiple of 7. On days 1 to 6 they
                                ' never appear; on day 14 two of the 14 values, 7 and 14, pass.
                                ' Rnd is not seeded here, and each refresh draws again.
                                If CInt(Int(dateView.Day * Rnd() + 1)) Mod 7 <> 0 Then
                                    Continue While
                                End If
                        End Select

                        ' The ID is passed both as a number and as a string, and the other fields
                        ' are copied onto the returned object.
                        m = Memorize.Add(CInt(srMemory("ID")), CStr(srMemory("Reference")), CStr(srMemory("ID")))
                        m.Category = CStr(srMemory("Category"))
                        m.Frequency = CInt(srMemory("Frequency"))
                        m.Start = CDate(srMemory("Start"))
                        m.Translation = CStr(srMemory("Translation"))
                        Dim item As New ListViewItem(m.Category)
                        item.SubItems.Add(m.Reference)
                        item.SubItems.Add(m.Translation)
                        ' The ID goes into the fourth column, which ButtonEdit_Click reads as
                        ' SubItems(3).
                        item.SubItems.Add(CStr(m.ID))
                        ListViewMemorize.Items.Add(item)
                    End While
                    ' A complete read leaves the retry loop.
                    Exit While
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If Not (srMemory Is Nothing) Then srMemory.Close()
                        If Not (scntMemory Is Nothing) Then scntMemory.Close()
                        Memorize.Clear()
                        ListViewMemorize.Items.Clear()
                        Continue While
                    End If
                    Exit While
                End Try
            End While
        Finally
            ' The reader and connection are closed however the loop ends; disposal follows once
            ' the list is visible again.
            If Not (srMemory Is Nothing) Then
                srMemory.Close()
            End If
            If Not (scntMemory Is Nothing) Then
                scntMemory.Close()
            End If
        End Try
        m_bSkip = False
        With ListViewMemorize
            .Enabled = True
            .Visible = True
            If .Items.Count > 0 Then
                ' Selecting the first row means Edit has a selection straight after a refresh.
                .Items(0).Selected = True
            End If
        End With

        If Not (scCmd Is Nothing) Then
            scCmd.Dispose()
            scCmd = Nothing
        End If

        If Not (srMemory Is Nothing) Then
            srMemory.Dispose()
            srMemory = Nothing
        End If

        If Not (scntMemory Is Nothing) Then

            scntMemory.Dispose()
            scntMemory = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Moves the selection up one row, wrapping from the first to the last. With 5 rows, index 0
    ''' goes to 4. With no selection the failed read leaves 0, which wraps to the last row. On an
    ''' empty list the final step fails and the error is ignored.
    ''' </summary>
    Private Sub LeftKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim nTotal As Integer = ListViewMemorize.Items.Count
        Dim nPrevious As Integer = ListViewMemorize.SelectedIndices(0)
        nPrevious -= 1
        If nPrevious < 0 Then
            nPrevious = nTotal - 1
        End If
        ListViewMemorize.Items(nPrevious).Selected = True

    End Sub

    ''' <summary>
    ''' Checks the resource path and rebuilds the Bibles collection, reporting a bad path or an
    ''' empty result in a message box. Clearing the dialog's translation list makes the add and edit
    ''' handlers refill it from the new collection.
    ''' </summary>
    Private Sub LoadResources()
        On Error Resume Next

        If Not ValidateResourcePath() Then
            MessageBox.Show("Error opening Resource Location '" & g_sResourcePath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            m_bResources = False
            Exit Sub
        End If

        m_bSkip = True
        Bibles = New BiblesCollection()
        FillBiblesCollection()
        If Bibles.Count > 0 Then
            If FormMemory IsNot Nothing Then
                FormMemory.ComboBoxTranslation.Items.Clear()
            End If
        End If
        m_bSkip = False

        If Bibles.Count > 0 Then
            m_bResources = True
        Else
            MessageBox.Show("No Pocket e-Sword Bibles located in '" & g_sResourcePath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            m_bResources = False
        End If

    End Sub

    ''' <summary>
    ''' Moves the selection down one row, wrapping from the last to the first. With 5 rows, index 4
    ''' goes to 0.
    ''' </summary>
    Private Sub RightKeyPress(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim nTotal As Integer = ListViewMemorize.Items.Count
        Dim nNext As Integer = ListViewMemorize.SelectedIndices(0)
        nNext += 1
        If (nNext > nTotal - 1) Then
            nNext = 0
        End If
        ListViewMemorize.Items(nNext).Selected = True

    End Sub

End Class
