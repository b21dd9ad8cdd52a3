' Shows the prayer requests due on a chosen date and lets the user add or edit them through a
' reused RequestForm dialog. The constructor builds the OK picture button and the date picker,
' sizing both by g_nResScaler. Closing the date picker, adding and editing all end in
' FillPrayersListBox, which reads the Requests table from the SQL CE file named by
' g_sPrayerFilename and keeps only rows whose frequency code matches the viewed date. Selecting a
' list entry copies its Request text into the text box below. PrayersCollection is a string-keyed
' store of PrayerClass items with its own enumerator.
Option Strict On
Option Explicit On

Imports System.Data.SQLServerCe

Partial Public Class PrayerForm
    Inherits Form

    Public Sub New()
        MyBase.New()
        ' With On Error Resume Next, a failing statement is skipped and the next one runs. For
        ' example, a missing icon resource leaves the button without an image instead of stopping
        ' construction.
        On Error Resume Next

        InitializeComponent()

        '===================================================================================================
        'Add Prayer Request
        Dim ctlOK As New PictureButton
        '===================================================================================================
        'Request Date
        Me.DateTimePickerPrayer = New DateTimePickerControl.DateTimePicker

        With ctlOK
            .Parent = Me
            .BackColor = .Parent.BackColor

            ' Coordinates are base-resolution units times g_nResScaler. At scaler 2, the 20x20
            ' button at (218,2) becomes 40x40 at (436,4).
            .Bounds = New Rectangle(218 * g_nResScaler, 2 * g_nResScaler, 20 * g_nResScaler, 20 * g_nResScaler)
            ' A scaler of 1 uses the small ok.ico resource, and any other scaler uses ok32.ico.
            If g_nResScaler = 1 Then
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok.ico"))
            Else
                .BackgroundImage = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Pocket_e_Sword.ok32.ico"))
            End If
            ' The handler is attached here because the button is created in code rather than
            ' declared with WithEvents.
            AddHandler .Click, AddressOf PictureButtonOk_Click

        End With

        '===================================================================================================
        'Request Date
        With DateTimePickerPrayer
            .Parent = Me
            .Bounds = New Rectangle(108 * g_nResScaler, 28 * g_nResScaler, 128 * g_nResScaler, 20 * g_nResScaler)
            ' The picker shows the full month name, the day and a four-digit year, for example
            ' "March 3, 2010".
            .CustomFormat = "MMMM d, yyyy"
            .Format = Pocket_e_Sword.DateTimePickerControl.DateTimePickerFormat.Custom
        End With

    End Sub

    Private Sub PrayerForm_Paint(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.PaintEventArgs) _
                                    Handles Me.Paint

        On Error Resume Next

        ' At scaler 1, a one-pixel line is drawn at y=24 just below the OK button. Otherwise a
        ' filled band g_nResScaler tall is drawn at 24*scaler, so at scaler 2 the divider is 2
        ' pixels thick at y=48.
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

    Private Sub PrayerForm_Resize(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles MyBase.Resize

        On Error Resume Next

        With Me
            ' Both controls leave an 8-unit margin. The text box takes whatever height remains
            ' after 134 scaled units for the header, picker, list and buttons, so a 240x268 client
            ' area at scaler 1 gives a 232x134 text box.
            ListBoxPrayer.Size = New Size(.ClientSize.Width - 8 * g_nResScaler, 76 * g_nResScaler)
            TextBoxPrayer.Size = New Size(.ClientSize.Width - 8 * g_nResScaler, .ClientSize.Height - 134 * g_nResScaler)
        End With

    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click

        On Error Resume Next

        ' A single RequestForm is created on first use and kept for later calls.
        If FormRequest Is Nothing Then
            FormRequest = New RequestForm
        End If
        With FormRequest
            ' Because the dialog is reused, its fields are reset here. Hiding ComboBoxRequests
            ' puts the dialog in add mode, whereas ButtonEdit_Click shows it for edit mode.
            .TextBoxTitle.Text = ""
            .DateTimePickerRequest.Value = Today
            .TextBoxPrayer.Text = ""
            .ComboBoxRequests.Visible = False
            .Menu = Nothing
        End With
        FormPrayer.Text = ""
        FormRequest.Text = "Pocket e-Sword"

        If FormRequest.ShowDialog() = DialogResult.OK Then
            With FormRequest
                ' The combo indices start at 0 while the stored codes start at 1. Picking the
                ' second frequency entry therefore stores 2, which FillPrayersListBox treats as
                ' due on every day from the start date.
                AddPrayerRequest(.TextBoxTitle.Text, .ComboBoxType.SelectedIndex + 1, .ComboBoxFrequency.SelectedIndex + 1, .DateTimePickerRequest.Value, .TextBoxPrayer.Text)
            End With
            ' The list is reloaded for the date still shown in the picker. Edit is enabled only
            ' when at least one request is listed.
            FillPrayersListBox(DateTimePickerPrayer.Value)
            ButtonEdit.Enabled = CBool(IIf(ListBoxPrayer.Items.Count >= 1, True, False))
            TextBoxPrayer.Text = ""
        End If

    End Sub

    Private Sub ButtonEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEdit.Click

        On Error Resume Next

        ' Edit needs a selected request; with none selected, nothing happens.
        If ListBoxPrayer.SelectedItem Is Nothing Then
            Exit Sub
        End If
        If FormRequest Is Nothing Then
            FormRequest = New RequestForm
        End If
        With FormRequest
            .ComboBoxRequests.Visible = True
            ' The dialog is primed from the selected item, but the ID that gets saved comes from
            ' the dialog's own combo box, so the user can switch to another request before
            ' confirming.
            .FillRequestsComboBox(CType(ListBoxPrayer.SelectedItem, PrayerClass))
            .Menu = Nothing
        End With
        FormPrayer.Text = ""
        FormRequest.Text = "Pocket e-Sword"

        If FormRequest.ShowDialog() = DialogResult.OK Then
            With FormRequest
                EditPrayerRequest(CType(.ComboBoxRequests.SelectedItem, PrayerClass).ID, .TextBoxTitle.Text, .ComboBoxType.SelectedIndex + 1, .ComboBoxFrequency.SelectedIndex + 1, .DateTimePickerRequest.Value, .TextBoxPrayer.Text)
            End With
            FillPrayersListBox(DateTimePickerPrayer.Value)
            ButtonEdit.Enabled = CBool(IIf(ListBoxPrayer.Items.Count >= 1, True, False))
            TextBoxPrayer.Text = ""
        End If

    End Sub

    Private Sub DateTimePickerPrayer_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerPrayer.CloseUp

        On Error Resume Next

        ' Pending messages are processed so the picker finishes closing before the blocking
        ' database read starts.
        System.Windows.Forms.Application.DoEvents()
        FillPrayersListBox(DateTimePickerPrayer.Value)
        ButtonEdit.Enabled = CBool(IIf(ListBoxPrayer.Items.Count >= 1, True, False))
        TextBoxPrayer.Text = ""

    End Sub

    Private Sub ListBoxPrayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxPrayer.SelectedIndexChanged

        On Error Resume Next

        ' If nothing is selected, the cast gives Nothing and reading .Request raises an error that
        ' is skipped, so the text box keeps its previous contents.
        With CType(ListBoxPrayer.SelectedItem, PrayerClass)
            TextBoxPrayer.Text = .Request
        End With

    End Sub

    Private Sub PictureButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        FormPrayer.Text = ""
        FormMain.Text = "Pocket e-Sword"
        ' Closing through the OK picture button reports Cancel as the dialog result.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the list with the requests due on dateView. If the file name is empty or the file
    ''' does not exist, the list is left untouched.
    ''' </summary>
    Public Sub FillPrayersListBox(ByVal dateView As Date)

        Dim cnADOX As SqlCeConnection
        Dim dtr As SqlCeDataReader
        Dim cmd As New SqlCeCommand

        If g_sPrayerFilename.Length = 0 Then
            Exit Sub
        End If

        If Not IO.File.Exists(g_sPrayerFilename) Then
            Exit Sub
        End If
        With ListBoxPrayer
            ' The list is hidden while it is cleared and refilled.
            .Visible = False
            .Enabled = False
            .Items.Clear()
            ' Each PrayerClass is shown by its Title property.
            .DisplayMember = "Title"
        End With

        Dim strCnx As String
        strCnx = "Persist Security Info=False; Data Source=" & g_sPrayerFilename & ""

        Dim dtStart As DateTime

        'wrap table in try..catch in case database is not set up correctly
        Try
            ' The whole query is repeated while SqlCeExceptionTryAgain returns True for the caught
            ' exception. The loop ends after a full read or when that function returns False.
            Do
                Try
                    cnADOX = New SqlCeConnection(strCnx)
                    cnADOX.Open()
                    Dim strCommand As String
                    Dim lFrequency As Integer
                    ' Rows with frequency code 5 are never listed. The rest arrive ordered by
                    ' Type, then by ID.
                    strCommand = "SELECT * FROM Requests WHERE Frequency <> 5 ORDER BY Type, ID"
                    cmd = New SqlCeCommand(strCommand, cnADOX)
                    dtr = cmd.ExecuteReader(CommandBehavior.SingleResult)
                    Dim cvalue As PrayerClass
                    Do While dtr.Read
                        dtStart = CType(dtr("Start"), Date)
                        ' A request is not due before its start date.
                        If dateView < dtStart Then
                            Continue Do
                        End If
                        lFrequency = CInt(dtr("Frequency"))
                        ' Code 1 shows only on the start date itself, and codes 2 and other
                        ' unmatched values pass through. Code 3 repeats every 7 days: with a start
                        ' of March 3, March 17 is 14 days later and shows, while March 18 is 15
                        ' days later (15 mod 7 = 1) and is skipped. Code 4 matches the start's day
                        ' of the month.
                        Select Case lFrequency
                            Case 1
                                If dateView <> dtStart Then
                                    Continue Do
                                End If
                            Case 2
                            Case 3
                                Dim ts As TimeSpan = dateView.Subtract(dtStart)
                                If ts.Days Mod 7 <> 0 Then
                                    Continue Do
                                End If
                            Case 4
                                If dateView.Day <> dtStart.Day Then
                                    Continue Do
                                End If
                        End Select

                        cvalue = New PrayerClass
                        cvalue.Frequency = CInt(dtr("Frequency"))
                        cvalue.ID = CInt(dtr("ID"))
                        cvalue.Request = CStr(dtr("Request"))
                        cvalue.Start = CType(dtr("Start"), Date)
                        cvalue.Title = CStr(dtr("Title"))
                        cvalue.Type = CInt(dtr("Type"))

                        ListBoxPrayer.Items.Add(cvalue)
                    Loop
                    Exit Do
                Catch ex As Exception
                    If Not SqlCeExceptionTryAgain(ex) Then
                        Exit Do
                    End If
                    ' Before a retry, the reader and connection are closed and any items added so
                    ' far are cleared, so rows are not listed twice.
                    If Not dtr Is Nothing Then dtr.Close()
                    If Not cnADOX Is Nothing Then cnADOX.Close()
                    ListBoxPrayer.Items.Clear()
                    'try again
                End Try
            Loop
        Finally
            ' This runs on every exit from the loop, including a non-retryable error, so the
            ' reader and connection are always closed.
            If Not dtr Is Nothing Then
                dtr.Close()
            End If
            If Not cnADOX Is Nothing Then
                cnADOX.Close()
            End If
        End Try

        With ListBoxPrayer
            .Enabled = True
            .Visible = True
            If .Items.Count > 0 Then
                ' Selecting the first item raises SelectedIndexChanged, which fills the text box
                ' with that item's Request text.
                .SelectedIndex = 0
            End If
        End With
        If Not cmd Is Nothing Then
            cmd.Dispose()
        End If
        If Not dtr Is Nothing Then
            dtr.Dispose()
        End If
        If Not cnADOX Is Nothing Then
            cnADOX.Dispose()
        End If

    End Sub

End Class

#Region " PrayersCollection Class "

''' <summary>
''' Stores PrayerClass items in NameObjectCollectionBase, which can be read by key or by position,
''' with each result cast back to PrayerClass.
''' </summary>
Public Class PrayersCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Property Item(ByVal Key As String) As PrayerClass
        Get
            Return CType(MyBase.BaseGet(Key), PrayerClass)
        End Get
        Set(ByVal Value As PrayerClass)
            MyBase.BaseSet(Key, Value)
        End Set
    End Property

    Default Public Property Item(ByVal Index As Integer) As PrayerClass
        Get
            Return CType(MyBase.BaseGet(Index), PrayerClass)
        End Get
        Set(ByVal Value As PrayerClass)
            MyBase.BaseSet(Index, Value)
        End Set
    End Property

    ''' <summary>
    ''' Only ID and Title are set on the new item, and it is returned to the caller.
    ''' NameObjectCollectionBase accepts duplicate keys, and lookup by key returns the first match.
    ''' </summary>
    Public Function Add(ByVal ID As Integer, _
                        ByVal Title As String, _
                        ByVal Key As String) As PrayerClass
        Dim cTemp As New PrayerClass

        With cTemp
            .ID = ID
            .Title = Title
        End With
        MyBase.BaseAdd(Key, cTemp)
        Return cTemp
    End Function

    Public Sub Remove(ByVal Key As String)
        MyBase.BaseRemove(Key)
    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        MyBase.BaseRemoveAt(Index)
    End Sub

    Public ReadOnly Property AllKeys() As String()
        Get
            Return MyBase.BaseGetAllKeys()
        End Get
    End Property

    Public Sub Clear()
        MyBase.BaseClear()
    End Sub

    ''' <summary>
    ''' Returns a dedicated enumerator, so For Each walks the items by index through the Integer
    ''' Item property.
    ''' </summary>
    Public Function GetEnumerator() As PrayersCollectionEnumerator
        Return New PrayersCollectionEnumerator(Me)
    End Function

    Public Class PrayersCollectionEnumerator
        Implements System.Collections.IEnumerator

        ''' <summary>
        ''' A value of -1 means the enumerator is before the first item, so MoveNext must be called
        ''' before Current is read.
        ''' </summary>
        Private intPosition As Integer = -1
        Private Target As PrayersCollection

        Public Sub New(ByVal EnumerationTarget As PrayersCollection)
            MyBase.New()

            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target.Item(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Target.Count is read on every call. With three items, MoveNext yields positions 0, 1
            ' and 2, then returns False.
            If intPosition < (Target.Count - 1) Then
                intPosition += 1
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Reset returns the enumerator to its starting state before the first item.
            intPosition = -1
        End Sub
    End Class
End Class

#End Region 'PrayersCollection Class
