Option Explicit On
Option Strict On

Imports System.Data.SqlServerCe
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Module MainModule


    ''' <summary>
    ''' Deletes and edits rows in the prayer, memory-verse and verse-note databases, loads Bible
    ''' modules into Bibles, and fills combo boxes with Bibles, bookmark collections and books. Each
    ''' database routine opens a new SqlCeConnection and runs its work in a Do loop. When
    ''' SqlCeExceptionTryAgain accepts the exception, the loop starts over on a fresh connection;
    ''' otherwise most routines show a message box and leave the loop. Books must be filled by
    ''' FillBooksCollection before FillBooksComboBox can list anything, and that list is filtered by
    ''' the OT, NT and Apocrypha flags of the volume chosen through g_sBibleKey. DeletePrayerRequest
    ''' removes the Requests row with the given ID.
    ''' </summary>
    Public Sub DeletePrayerRequest(ByVal nID As Integer)
        Dim objConnection As SqlCeConnection
        Dim objCommand As New SqlCeCommand
        Dim sSQL As String
        Dim sConnection As String

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" & g_sPrayerFilename & ""

        Try
            Do
                Try
                    objConnection = New SqlCeConnection(sConnection)
                    objConnection.Open()
                    ' nID is an Integer, so it goes straight into the SQL text. An ID that matches
                    ' no row deletes nothing and raises no error.
                    sSQL = "DELETE FROM Requests WHERE ID = " & nID
                    objCommand = New SqlCeCommand(sSQL, objConnection)
                    objCommand.ExecuteNonQuery()
                    Exit Do
                Catch eException As Exception
                    ' On a retryable exception the connection is closed and Continue Do reopens it
                    ' and reruns the delete. Any other failure is reported once and ends the loop.
                    If SqlCeExceptionTryAgain(eException) Then
                        If Not (objConnection Is Nothing) Then objConnection.Close()
                        Continue Do
                    End If
                    MessageBox.Show("Error updating '" & g_sPrayerFilename & "'.", _
                        "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Do
                End Try
            Loop
        Finally
            ' Runs after either Exit Do, so the connection last opened is closed whether the
            ' delete succeeded or was reported.
            If Not (objConnection Is Nothing) Then
                objConnection.Close()
            End If
        End Try

        If Not (objCommand Is Nothing) Then objCommand.Dispose()
        If Not (objConnection Is Nothing) Then objConnection.Dispose()

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub ' DeletePrayerRequest

    ''' <summary>
    ''' Removes every row of the Bible table in the verse-note file that matches all three numbers.
    ''' For example, 43, 3, 16 builds DELETE FROM Bible WHERE Book = 43 AND Chapter = 3 AND Verse =
    ''' 16.
    ''' </summary>
    Public Sub DeleteVerseNote(ByVal nBook As Integer, ByVal nChapter As Integer, ByVal nVerse As Integer)
        Dim objConnection As SqlCeConnection
        Dim objCommand As New SqlCeCommand
        Dim sSQL As String
        Dim sConnection As String

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Unlike the other connection strings here, this one carries only the data source.
        sConnection = "Data Source=" & g_sVerseNoteFilename

        Try
            Do
                Try
                    objConnection = New SqlCeConnection(sConnection)
                    objConnection.Open()
                    sSQL = "DELETE FROM Bible WHERE " & _
                        "Book = " & nBook & " AND " & _
                        "Chapter = " & nChapter & " AND " & _
                        "Verse = " & nVerse
                    objCommand = New SqlCeCommand(sSQL, objConnection)
                    objCommand.ExecuteNonQuery()
                    Exit Do
                Catch eException As Exception
                    ' Same retry rule as DeletePrayerRequest: a retryable failure closes the
                    ' connection and starts the delete again from a new connection.
                    If SqlCeExceptionTryAgain(eException) Then
                        If Not (objConnection Is Nothing) Then objConnection.Close()
                        Continue Do
                    End If
                    MessageBox.Show("Error updating '" & g_sVerseNoteFilename & "'.", _
                        "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Do
                End Try
            Loop
        Finally
            If Not (objConnection Is Nothing) Then
                objConnection.Close()
            End If
        End Try

        If Not (objCommand Is Nothing) Then objCommand.Dispose()
        If Not (objConnection Is Nothing) Then objConnection.Dispose()

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub 'DeleteVerseNote

    ''' <summary>
    ''' Shows or hides the window titled MS_SIPBUTTON, found through FindWindow. Showing puts it on
    ''' top in the bottom-right corner, sized by g_nResScaler. With a scaler of 2 on a 480 by 640
    ''' screen it lands at x 408 and y 590, 72 wide and 48 high.
    ''' </summary>
    Public Sub DisplaySIP(ByVal bShow As Boolean)
        ' Errors are skipped statement by statement, so this routine never raises to its caller.
        On Error Resume Next
        Dim hWndSipButtonWindow As IntPtr

        hWndSipButtonWindow = MainModule.FindWindow(Nothing, "MS_SIPBUTTON")
        If bShow Then
            MainModule.SetWindowPos(hWndSipButtonWindow, SetWindowPosZOrder.HWND_TOP, Screen.PrimaryScreen.Bounds.Width - (36 * g_nResScaler), Screen.PrimaryScreen.Bounds.Height - (25 * g_nResScaler), 36 * g_nResScaler, 24 * g_nResScaler, SetWindowPosFlags.SWP_SHOWWINDOW)
        Else
            ' Hiding moves the window to the bottom of the Z order. SWP_NOSIZE makes the zero
            ' width and height be ignored, while the zero position is still applied.
            MainModule.SetWindowPos(hWndSipButtonWindow, SetWindowPosZOrder.HWND_BOTTOM, 0, 0, 0, 0, SetWindowPosFlags.SWP_NOSIZE Or SetWindowPosFlags.SWP_HIDEWINDOW)
        End If

    End Sub ' DisplaySIP

    ''' <summary>
    ''' Rewrites the five editable columns of the Memorize row with this ID, one UPDATE per column,
    ''' all through a single command object on one connection.
    ''' </summary>
    Public Sub EditMemoryVerse(ByVal nID As Integer, _
            ByVal sReference As String, ByVal sTranslation As String, ByVal sCategory As String, ByVal nFrequency As Integer, ByVal dateStart As Date)
        Dim objConnection As SqlCeConnection
        Dim objCommand As New SqlCeCommand
        Dim sSQL As String
        Dim sConnection As String

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" & g_sMemoryFilename & ""

        Try
            Do
                Try
                    objConnection = New SqlCeConnection(sConnection)
                    objConnection.Open()
                    sSQL = "UPDATE Memorize SET Reference = @Reference WHERE ID = " & nID
                    objCommand = New SqlCeCommand(sSQL, objConnection)
                    ' Text columns go through parameters, and If(..., "") stores an empty string
                    ' when the caller passes Nothing.
                    objCommand.Parameters.Add(New SqlCeParameter("@Reference", If(sReference, "")))
                    objCommand.ExecuteNonQuery()
                    sSQL = "UPDATE Memorize SET Translation = @Translation WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    ' Parameters are cleared before each new statement, so only the parameter that
                    ' statement names is attached.
                    objCommand.Parameters.Clear()
                    objCommand.Parameters.Add(New SqlCeParameter("@Translation", If(sTranslation, "")))
                    objCommand.ExecuteNonQuery()
                    sSQL = "UPDATE Memorize SET Category = @Category WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.Parameters.Clear()
                    objCommand.Parameters.Add(New SqlCeParameter("@Category", If(sCategory, "")))
                    objCommand.ExecuteNonQuery()
                    ' Frequency is an Integer and is written into the SQL text directly, so no
                    ' parameter is needed.
                    sSQL = "UPDATE Memorize SET Frequency = " & nFrequency & " WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.Parameters.Clear()
                    objCommand.ExecuteNonQuery()
                    ' The date is written as text in yyyy-M-d form, with month and day not
                    ' zero-padded. The parameter list is already empty from the Frequency step.
                    sSQL = "UPDATE Memorize SET Start = '" & dateStart.ToString("yyyy-M-d") & "' WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.ExecuteNonQuery()
                    Exit Do
                Catch eException As Exception
                    ' A retry reruns every UPDATE from the first one, so columns already written
                    ' before the failure are simply written again with the same values.
                    If SqlCeExceptionTryAgain(eException) Then
                        If Not (objConnection Is Nothing) Then objConnection.Close()
                        Continue Do
                    End If
                    MessageBox.Show("Error updating '" & g_sMemoryFilename & "'.", _
                        "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Do
                End Try
            Loop
        Finally
            If Not (objConnection Is Nothing) Then
                objConnection.Close()
            End If
        End Try

        If Not (objCommand Is Nothing) Then objCommand.Dispose()
        If Not (objConnection Is Nothing) Then objConnection.Dispose()

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub ' EditMemoryVerse

    ''' <summary>
    ''' Updates the Requests row with this ID column by column, in order: Title, Type, Frequency,
    ''' Start and Request.
    ''' </summary>
    Public Sub EditPrayerRequest(ByVal nID As Integer, _
            ByVal sTitle As String, ByVal nType As Integer, ByVal nFrequency As Integer, _
            ByVal dateStart As Date, ByVal sRequest As String)
        Dim objConnection As SqlCeConnection
        Dim objCommand As New SqlCeCommand
        Dim sSQL As String
        Dim sConnection As String

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" & g_sPrayerFilename & ""

        Try
            Do
                Try
                    objConnection = New SqlCeConnection(sConnection)
                    objConnection.Open()
                    ' Text values are inlined with each single quote doubled, so it's becomes
                    ' it''s in the SQL. sTitle and sRequest must not be Nothing, because Replace
                    ' is called on them.
                    sSQL = "UPDATE Requests SET Title = '" & sTitle.Replace("'", "''") & "' WHERE ID = " & nID
                    objCommand = New SqlCeCommand(sSQL, objConnection)
                    objCommand.ExecuteNonQuery()
                    sSQL = "UPDATE Requests SET Type = " & nType & " WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.ExecuteNonQuery()
                    sSQL = "UPDATE Requests SET Frequency = " & nFrequency & " WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.ExecuteNonQuery()
                    ' Uses the same unpadded yyyy-M-d text form as EditMemoryVerse.
                    sSQL = "UPDATE Requests SET Start = '" & dateStart.ToString("yyyy-M-d") & "' WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.ExecuteNonQuery()
                    sSQL = "UPDATE Requests SET Request = '" & sRequest.Replace("'", "''") & "' WHERE ID = " & nID
                    objCommand.CommandText = sSQL
                    objCommand.ExecuteNonQuery()
                    Exit Do
                Catch eException As Exception
                    If SqlCeExceptionTryAgain(eException) Then
                        If Not (objConnection Is Nothing) Then objConnection.Close()
                        Continue Do
                    End If
                    MessageBox.Show("Error updating '" & g_sPrayerFilename & "'.", _
                        "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Do
                End Try
            Loop
        Finally
            If Not (objConnection Is Nothing) Then
                objConnection.Close()
            End If
        End Try

        If Not (objCommand Is Nothing) Then objCommand.Dispose()
        If Not (objConnection Is Nothing) Then objConnection.Dispose()

        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub ' EditPrayerRequest

    ''' <summary>
    ''' Adds one VolumeClass to Bibles for each .bbl file in g_sResourcePath, in sorted path order.
    ''' Metadata comes from a Settings entry named after the file's base name when one exists;
    ''' otherwise it comes from the first row of the file's Details table.
    ''' </summary>
    Public Sub FillBiblesCollection()
        Dim objCommand As SqlCeCommand
        Dim objConnection As SqlCeConnection
        Dim objReader As SqlCeDataReader
        Dim sAbbreviation As String
        Dim sConnection As String
        Dim sDescription As String
        Dim objSetting As SettingClass
        Dim sFilename As String
        Dim asFileList() As String
        Dim objBible As VolumeClass

        Try
            ' If the directory cannot be listed, the failure is reported and the whole load is
            ' abandoned, leaving Bibles unchanged.
            asFileList = Directory.GetFiles(g_sResourcePath, "*.bbl")
        Catch eException As Exception
            MessageBox.Show("Error listing Bible resources.", _
                "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Application.DoEvents()
            Exit Sub
        End Try

        ' With no .bbl files, nothing is added and no message is shown.
        If asFileList.Length <= 0 Then Exit Sub

        Array.Sort(asFileList)
        For Each sFilename In asFileList
            ' Settings is keyed by file name without extension, so a file named abc.bbl looks up
            ' abc.
            objSetting = Settings.Item(Path.GetFileNameWithoutExtension(sFilename))
            If Not (objSetting Is Nothing) Then
                ' A setting whose Path is empty skips the file entirely: Continue For runs either
                ' way, so the file is never opened.
                If objSetting.Path.Length > 0 Then
                    objBible = Bibles.Add(objSetting.Value, objSetting.Name, objSetting.Path, objSetting.Name)
                    objBible.Password = ""
                    objBible.Language = objSetting.Language
                    ' Flags packs the booleans as bits: 1 OT, 2 NT, 4 Apocrypha, 8 Strongs, 16
                    ' Compare. Flags 11 (1+2+8) gives OT, NT and Strongs, but neither Apocrypha
                    ' nor Compare.
                    objBible.OT = (objSetting.Flags And 1) <> 0
                    objBible.NT = (objSetting.Flags And 2) <> 0
                    objBible.Apocrypha = (objSetting.Flags And 4) <> 0
                    objBible.Strongs = (objSetting.Flags And 8) <> 0
                    objBible.Compare = (objSetting.Flags And 16) <> 0
                End If
                Continue For
            End If

            sConnection = "Persist Security Info=False; Data Source=" & sFilename & ""
            Try
                Do
                    Try
                        objConnection = New SqlCeConnection(sConnection)
                        objConnection.Open()
                        objCommand = New SqlCeCommand("SELECT * FROM Details", objConnection)
                        ' Only the first Details row is used. A file whose Details table is empty
                        ' is opened but adds nothing.
                        objReader = objCommand.ExecuteReader(CommandBehavior.SingleRow)
                        If objReader.Read Then
                            sDescription = CType(objReader("Description"), String)
                            sAbbreviation = CType(objReader("Abbreviation"), String)
                            objBible = Bibles.Add(sDescription, sAbbreviation, sFilename, sAbbreviation)
                            objBible.Password = ""
                            ' The Font column fills Language. Compare is set True for every Bible
                            ' read from its own file, whereas the Settings path takes it from bit
                            ' 16.
                            objBible.Language = CType(objReader("Font"), String)
                            objBible.OT = CType(objReader("OT"), Boolean)
                            objBible.NT = CType(objReader("NT"), Boolean)
                            objBible.Apocrypha = CType(objReader("Apocrypha"), Boolean)
                            objBible.Strongs = CType(objReader("Strongs"), Boolean)
                            objBible.Compare = True
                        End If 'objReader.Read
                        Exit Do
                    Catch eException As Exception
                        ' On a retryable error the reader is closed as well as the connection
                        ' before the loop reopens the same file.
                        If SqlCeExceptionTryAgain(eException) Then
                            If Not (objReader Is Nothing) Then objReader.Close()
                            If Not (objConnection Is Nothing) Then objConnection.Close()
                            Continue Do
                        End If
                        ' Any other error is reported with the file name, and the For loop moves
                        ' on to the next file.
                        MessageBox.Show("Error opening Bible module '" & sFilename & "'.", _
                            "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Do
                    End Try
                Loop
            Finally
                ' Runs once per file inside the For loop, so each module's connection is closed
                ' before the next file is opened.
                If Not (objReader Is Nothing) Then objReader.Close()
                If Not (objConnection Is Nothing) Then objConnection.Close()
            End Try
        Next

        If Not (objCommand Is Nothing) Then objCommand.Dispose()
        If Not (objReader Is Nothing) Then objReader.Dispose()
        If Not (objConnection Is Nothing) Then objConnection.Dispose()

    End Sub 'FillBiblesCollection

    ''' <summary>
    ''' Lists every volume in Bibles by Abbreviation, optionally led by (None). Compare and Parallel
    ''' are appended only when bCompare is set and the list already holds more than one item. The
    ''' count includes (None), so with bNone set a single Bible already qualifies.
    ''' </summary>
    Public Sub FillBiblesComboBox(ByRef objComboBox As Windows.Forms.ComboBox, ByVal bCompare As Boolean, ByVal bNone As Boolean)
        ' Errors are skipped line by line, so a failure in the middle can leave the box partly
        ' filled but still ends with it enabled and visible.
        On Error Resume Next
        Dim obj As BiblesCollection.BiblesCollectionEnumerator
        Dim objBible As VolumeClass

        With objComboBox
            ' The box is hidden and disabled while its items change and shown again at the end, as
            ' in the other list fillers here.
            .Visible = False
            .Enabled = False
            .Items.Clear()
            .DisplayMember = "Abbreviation"
            If bNone Then .Items.Add("(None)")
            obj = Bibles.GetEnumerator
            While obj.MoveNext
                objBible = CType(obj.Current, VolumeClass)
                .Items.Add(objBible)
            End While
            If .Items.Count > 1 Then
                If bCompare Then
                    .Items.Add("Compare")
                    .Items.Add("Parallel")
                End If
            End If
            .Enabled = True
            .Visible = True
        End With 'objComboBox

    End Sub ' FillBiblesComboBox

    ''' <summary>
    ''' Loads every row of the Collections table in the bookmark file, in ID order, as
    ''' CollectionClass items displayed by Title.
    ''' </summary>
    Public Sub FillBookmarkCollectionsComboBox(ByRef objComboBox As Windows.Forms.ComboBox)
        Dim objCommand As New SqlCeCommand
        Dim objConnection As SqlCeConnection
        Dim objReader As SqlCeDataReader
        Dim sConnection As String
        Dim sSQL As String
        Dim objCollection As CollectionClass

        ' With no bookmark filename, or no such file, the box is left untouched: neither cleared
        ' nor hidden.
        If g_sBookmarkFilename.Length = 0 Then Exit Sub
        If Not File.Exists(g_sBookmarkFilename) Then Exit Sub

        With objComboBox
            .Visible = False
            .Enabled = False
            .Items.Clear()
            .DisplayMember = "Title"
        End With 'objComboBox
        sConnection = "Persist Security Info=False; Data Source=" & g_sBookmarkFilename & ""

        Try
            Do
                Try
                    objConnection = New SqlCeConnection(sConnection)
                    objConnection.Open()
                    sSQL = "SELECT * FROM Collections ORDER BY ID"
                    objCommand = New SqlCeCommand(sSQL, objConnection)
                    objReader = objCommand.ExecuteReader(CommandBehavior.SingleResult)
                    While objReader.Read
                        objCollection = New CollectionClass
                        objCollection.ID = CType(objReader("ID"), Integer)
                        objCollection.Title = CType(objReader("Title"), String)
                        objComboBox.Items.Add(objCollection)
                    End While 'objReader.Read
                    Exit Do
                Catch eException As Exception
                    If SqlCeExceptionTryAgain(eException) Then
                        If Not (objReader Is Nothing) Then objReader.Close()
                        If Not (objConnection Is Nothing) Then objConnection.Close()
                        ' Items are cleared before retrying, because rows read before the failure
                        ' would otherwise appear twice.
                        objComboBox.Items.Clear()
                        Continue Do
                    End If
                    ' Other errors end the loop without a message, and the box is shown with
                    ' whatever rows were read before the failure.
                    Exit Do
                End Try
            Loop
        Finally
            If Not (objReader Is Nothing) Then objReader.Close()
            If Not (objConnection Is Nothing) Then objConnection.Close()
        End Try

        With objComboBox
            .Enabled = True
            .Visible = True
        End With 'objComboBox

        If Not (objCommand Is Nothing) Then objCommand.Dispose()
        If Not (objReader Is Nothing) Then objReader.Dispose()
        If Not (objConnection Is Nothing) Then objConnection.Dispose()

    End Sub ' FillBookmarkCollectionsComboBox

    ''' <summary>
    ''' Registers the 73 books in a fixed order. IDs 1 to 39 and 40 to 66 are the ranges
    ''' FillBooksComboBox treats as the two testaments, and 67 to 73 are the seven it places by
    ''' name.
    ''' </summary>
    Public Sub FillBooksCollection()
        ' Errors from Add are skipped, so the remaining books are still registered.
        On Error Resume Next

        With Books
            .Add(1, "Genesis", 50, "Gen", "Gen")
            .Add(2, "Exodus", 40, "Exo", "Exo")
            .Add(3, "Leviticus", 27, "Lev", "Lev")
            .Add(4, "Numbers", 36, "Num", "Num")
            .Add(5, "Deuteronomy", 34, "Deu", "Deu")
            .Add(6, "Joshua", 24, "Jos", "Jos")
            .Add(7, "Judges", 21, "Jdg", "Jdg")
            .Add(8, "Ruth", 4, "Rth", "Rth")
            .Add(9, "1 Samuel", 31, "1Sa", "1Sa")
            .Add(10, "2 Samuel", 24, "2Sa", "2Sa")
            .Add(11, "1 Kings", 22, "1Ki", "1Ki")
            .Add(12, "2 Kings", 25, "2Ki", "2Ki")
            .Add(13, "1 Chronicles", 29, "1Ch", "1Ch")
            .Add(14, "2 Chronicles", 36, "2Ch", "2Ch")
            .Add(15, "Ezra", 10, "Ezr", "Ezr")
            .Add(16, "Nehemiah", 13, "Neh", "Neh")
            .Add(17, "Esther", 10, "Est", "Est")
            .Add(18, "Job", 42, "Job", "Job")
            .Add(19, "Psalms", 150, "Psa", "Psa")
            .Add(20, "Proverbs", 31, "Pro", "Pro")
            .Add(21, "Ecclesiastes", 12, "Ecc", "Ecc")
            .Add(22, "Song of Solomon", 8, "Son", "Son")
            .Add(23, "Isaiah", 66, "Isa", "Isa")
            .Add(24, "Jeremiah", 52, "Jer", "Jer")
            .Add(25, "Lamentations", 5, "Lam", "Lam")
            .Add(26, "Ezekiel", 48, "Eze", "Eze")
            .Add(27, "Daniel", 12, "Dan", "Dan")
            .Add(28, "Hosea", 14, "Hos", "Hos")
            .Add(29, "Joel", 3, "Joe", "Joe")
            .Add(30, "Amos", 9, "Amo", "Amo")
            .Add(31, "Obadiah", 1, "Oba", "Oba")
            .Add(32, "Jonah", 4, "Jon", "Jon")
            .Add(33, "Micah", 7, "Mic", "Mic")
            .Add(34, "Nahum", 3, "Nah", "Nah")
            .Add(35, "Habakkuk", 3, "Hab", "Hab")
            .Add(36, "Zephaniah", 3, "Zep", "Zep")
            .Add(37, "Haggai", 2, "Hag", "Hag")
            .Add(38, "Zechariah", 14, "Zec", "Zec")
            .Add(39, "Malachi", 4, "Mal", "Mal")
            .Add(40, "Matthew", 28, "Mat", "Mat")
            .Add(41, "Mark", 16, "Mar", "Mar")
            .Add(42, "Luke", 24, "Luk", "Luk")
            .Add(43, "John", 21, "Joh", "Joh")
            .Add(44, "Acts", 28, "Act", "Act")
            .Add(45, "Romans", 16, "Rom", "Rom")
            .Add(46, "1 Corinthians", 16, "1Co", "1Co")
            .Add(47, "2 Corinthians", 13, "2Co", "2Co")
            .Add(48, "Galatians", 6, "Gal", "Gal")
            .Add(49, "Ephesians", 6, "Eph", "Eph")
            .Add(50, "Philippians", 4, "Php", "Php")
            .Add(51, "Colossians", 4, "Col", "Col")
            .Add(52, "1 Thessalonians", 5, "1Th", "1Th")
            .Add(53, "2 Thessalonians", 3, "2Th", "2Th")
            .Add(54, "1 Timothy", 6, "1Ti", "1Ti")
            .Add(55, "2 Timothy", 4, "2Ti", "2Ti")
            .Add(56, "Titus", 3, "Tit", "Tit")
            .Add(57, "Philemon", 1, "Phm", "Phm")
            .Add(58, "Hebrews", 13, "Heb", "Heb")
            .Add(59, "James", 5, "Jas", "Jas")
            .Add(60, "1 Peter", 5, "1Pe", "1Pe")
            .Add(61, "2 Peter", 3, "2Pe", "2Pe")
            .Add(62, "1 John", 5, "1Jn", "1Jn")
            .Add(63, "2 John", 1, "2Jn", "2Jn")
            .Add(64, "3 John", 1, "3Jn", "3Jn")
            .Add(65, "Jude", 1, "Jud", "Jud")
            .Add(66, "Revelation", 22, "Rev", "Rev")
            ' These descriptions must match the names FillBooksComboBox selects on. Otherwise
            ' these books fall through to the ID ranges there and are never listed.
            .Add(67, "Tobit", 14, "Tob", "Tob")
            .Add(68, "Judith", 16, "Jdt", "Jdt")
            .Add(69, "Wisdom", 19, "Wis", "Wis")
            .Add(70, "Sirach", 51, "Sir", "Sir")
            .Add(71, "Baruch", 6, "Bar", "Bar")
            .Add(72, "1 Maccabees", 16, "1Ma", "1Ma")
            .Add(73, "2 Maccabees", 15, "2Ma", "2Ma")
        End With 'Books

    End Sub 'FillBooksCollection

    ''' <summary>
    ''' Lists the books the current Bible contains, by Abbreviation or by Description. The Bible is
    ''' the one keyed by g_sBibleKey, or by g_sTranslation for Compare and g_sParallel1 for
    ''' Parallel.
    ''' </summary>
    Public Sub FillBooksComboBox(ByRef objComboBox As Windows.Forms.ComboBox, Optional ByVal bAbbreviate As Boolean = False)
        ' An Insert position past the end of the list raises an error that is skipped here, so
        ' that book is left out.
        On Error Resume Next
        Dim obj As BooksCollection.BooksCollectionEnumerator
        Dim objBook As BookClass
        Dim objBible As VolumeClass
        Dim nModule As Integer
        Dim bOT As Boolean
        Dim bNT As Boolean
        Dim bApocrypha As Boolean

        ' With no Bible selected, the box is left as it was.
        If g_sBibleKey.Length = 0 Then Exit Sub

        If g_sBibleKey = "Compare" Then
            objBible = Bibles.Item(g_sTranslation)
        ElseIf g_sBibleKey = "Parallel" Then
            objBible = Bibles.Item(g_sParallel1)
        Else
            objBible = Bibles.Item(g_sBibleKey)
        End If

        With objBible
            bOT = .OT
            bNT = .NT
            bApocrypha = .Apocrypha
        End With 'objBible
        objBible = Nothing

        With objComboBox
            .Visible = False
            .Enabled = False
            .Items.Clear()
            If bAbbreviate Then
                .DisplayMember = "Abbreviation"
            Else
                .DisplayMember = "Description"
            End If

            obj = Books.GetEnumerator
            While obj.MoveNext
                objBook = CType(obj.Current, BookClass)
                ' The seven books with IDs 67 to 73 are inserted at fixed positions among the
                ' books already added. This relies on Books yielding them after all 66 others,
                ' with all 39 OT books present. Then Tobit at 16 lands after Nehemiah and Judith
                ' follows it, Wisdom and Sirach at 24 and 25 sit before Isaiah, Baruch at 29
                ' before Ezekiel, and the Maccabees at 44 and 45 before Matthew.
                Select Case objBook.Description
                    Case "Tobit"
                        If bApocrypha Then .Items.Insert(16, objBook)
                    Case "Judith"
                        If bApocrypha Then .Items.Insert(17, objBook)
                    Case "Wisdom"
                        If bApocrypha Then .Items.Insert(24, objBook)
                    Case "Sirach"
                        If bApocrypha Then .Items.Insert(25, objBook)
                    Case "Baruch"
                        If bApocrypha Then .Items.Insert(29, objBook)
                    Case "1 Maccabees"
                        If bApocrypha Then .Items.Insert(44, objBook)
                    Case "2 Maccabees"
                        If bApocrypha Then .Items.Insert(45, objBook)
                    Case Else
                        ' Canonical books appear only if the Bible's matching testament flag is
                        ' set. An ID above 66 that reaches this branch is never added.
                        If (objBook.ID >= 1 And objBook.ID <= 39) And bOT Then
                            .Items.Add(objBook)
                        ElseIf (objBook.ID >= 40 And objBook.ID <= 66) And bNT Then
                            .Items.Add(objBook)
                        End If
                End Select
            End While
            .Enabled = True
            .Visible = True

        End With 'objComboBox

    End Sub 'FillBooksComboBox

End Module 'MainModule
