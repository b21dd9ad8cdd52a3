Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Data.SqlServerCe

Partial Module MainModule

    ''' <summary>
    ''' Returns the text with the inner text of each &lt;hebrew&gt;…&lt;/hebrew&gt; span passed
    ''' through MakeRightToLeft, keeping the tags and copying everything outside the spans
    ''' unchanged. Positions are 1-based, as InStr and Mid$ use them. For example, in
    ''' "ab&lt;hebrew&gt;xy&lt;/hebrew&gt;c" (22 characters) the opening tag is found at 3, so "ab"
    ''' is copied. The word "xy" is then read from 11 for 2 characters, and copying resumes at 22,
    ''' which appends "c".
    ''' </summary>
    Public Function ConvertHebrewWords(ByVal sText As String) As StringBuilder
        ' convert all Hebrew words to right to left order
        Dim sBuilder As StringBuilder = New StringBuilder(1024 * 4)

        ' nEnd is the last 1-based position in the text, nStart is the first character not yet
        ' copied to the builder, and nNext is the position of the tag found most recently.
        Dim nEnd As Integer
        Dim nNext As Integer
        Dim nStart As Integer = 1

        ' With On Error Resume Next, a statement that raises an error is skipped and execution
        ' continues with the next one, so the caller never sees the error.
        On Error Resume Next

        nEnd = sText.Length
        nNext = 0

        While True
            ' The search starts one past the tag found last. After a closing tag, nNext still
            ' holds that tag's position, so the closing tag is never matched as a new opening tag.
            nNext = InStr(nNext + 1, sText, "<hebrew>")
            If nNext <= 0 Then
                ' No opening tag is left, so the text from nStart to the end is copied.
                ' nEnd-(nStart-1) is the count of characters from nStart through nEnd, which is 0
                ' when the last span ends the text.
                sBuilder.Append(Mid$(sText, nStart, nEnd - (nStart - 1)))
                Exit While
            Else
                ' Copies the plain text between the previous span and this tag. The length is 0
                ' when the tag starts the text or directly follows the previous closing tag.
                sBuilder.Append(Mid$(sText, nStart, nNext - nStart))
                ' 8 is the length of "<hebrew>", so nStart now points at the first character of
                ' the word.
                nStart = nNext + 8
                nNext = InStr(nStart, sText, "</hebrew>")
                If nNext > 0 Then
                    Dim sWord As String
                    sWord = Mid$(sText, nStart, (nNext - nStart))
                    sBuilder.Append("<hebrew>" + MakeRightToLeft(sWord) + "</hebrew>")
                Else
                    ' The opening tag has no closing tag, so the rest of the text is copied as it
                    ' is. The opening tag itself is dropped, and scanning stops.
                    sBuilder.Append(Mid$(sText, nStart, nEnd - (nStart - 1)))
                    Exit While
                End If
                ' 9 is the length of "</hebrew>", so copying resumes just after the closing tag.
                nStart = nNext + 9
            End If
        End While

        ' Returns the builder rather than a string. Its starting capacity of 4096 characters only
        ' sizes the buffer, and longer text grows it.
        Return sBuilder
    End Function

    ''' <summary>
    ''' Uses the same scan as ConvertHebrewWords, but for &lt;link&gt;…&lt;/link&gt;. An inner text
    ''' of at most 15 characters is replaced by BuildReferenceLink's output. A longer inner text is
    ''' copied as plain text, and its tags are dropped.
    ''' </summary>
    Public Function ConvertReferenceLinks(ByVal sText As String) As StringBuilder
        ' convert all reference links
        Dim sBuilder As StringBuilder = New StringBuilder(1024 * 4)

        Dim nEnd As Integer
        Dim nNext As Integer
        Dim nStart As Integer = 1

        On Error Resume Next

        nEnd = sText.Length
        nNext = 0

        While True
            nNext = InStr(nNext + 1, sText, "<link>")
            If nNext <= 0 Then
                sBuilder.Append(Mid$(sText, nStart, nEnd - (nStart - 1)))
                Exit While
            Else
                sBuilder.Append(Mid$(sText, nStart, nNext - nStart))
                ' 6 is the length of "<link>", so nStart lands on the first character of the
                ' reference.
                nStart = nNext + 6
                nNext = InStr(nStart, sText, "</link>")
                If nNext > 0 Then
                    ' For example, "<link>Gen 1:1</link>" has an inner length of 7 and becomes
                    ' BuildReferenceLink("Gen 1:1"). An inner text of 20 characters takes the Else
                    ' branch instead.
                    If (nNext - nStart) <= 15 Then
                        Dim sReference As String
                        sReference = Mid$(sText, nStart, (nNext - nStart))
                        sBuilder.Append(BuildReferenceLink(sReference))
                    Else
                        ' Only the inner text is kept here; neither tag is written back.
                        sBuilder.Append(Mid$(sText, nStart, nNext - nStart))
                    End If
                Else
                    ' An unclosed <link> leaves the remainder of the text unchanged and drops the
                    ' opening tag.
                    sBuilder.Append(Mid$(sText, nStart, nEnd - (nStart - 1)))
                    Exit While
                End If
                ' 7 is the length of "</link>", so copying resumes just after the closing tag.
                nStart = nNext + 7
            End If
        End While

        Return sBuilder
    End Function

    ''' <summary>
    ''' Uses the same tag scan as ConvertReferenceLinks, but every inner text, whatever its length,
    ''' goes to BuildStrongLink. nBookID is passed through unchanged with each one.
    ''' </summary>
    Public Function ConvertStrongLinks(ByVal sText As String, ByVal nBookID As Integer) As StringBuilder
        ' convert all Strong's number links
        Dim sBuilder As StringBuilder = New StringBuilder(1024 * 4)

        Dim nEnd As Integer
        Dim nNext As Integer
        Dim nStart As Integer = 1

        On Error Resume Next

        nEnd = sText.Length
        nNext = 0

        While True
            nNext = InStr(nNext + 1, sText, "<link>")
            If nNext <= 0 Then
                sBuilder.Append(Mid$(sText, nStart, nEnd - (nStart - 1)))
                Exit While
            Else
                sBuilder.Append(Mid$(sText, nStart, nNext - nStart))
                nStart = nNext + 6
                nNext = InStr(nStart, sText, "</link>")
                If nNext > 0 Then
                    Dim sStrong As String
                    sStrong = (Mid$(sText, nStart, (nNext - nStart)))
                    sBuilder.Append(BuildStrongLink(sStrong, nBookID))
                Else
                    ' An unclosed <link> leaves the remainder unchanged and ends the scan.
                    sBuilder.Append(Mid$(sText, nStart, nEnd - (nStart - 1)))
                    Exit While
                End If
                nStart = nNext + 7
            End If
        End While

        Return sBuilder
    End Function

    ''' <summary>
    ''' Puts sText on the system clipboard as Unicode text through Win32 calls. It returns True once
    ''' the data has been handed over. The early exits return the function's implicit return
    ''' variable, which is still False at that point.
    ''' </summary>
    Public Function CopyToClipboard(ByVal sText As String) As Boolean
        Dim cbuf As Byte()
        Dim hMem As IntPtr = IntPtr.Zero

        On Error Resume Next

        ' Empty text places nothing on the clipboard and returns False.
        If sText.Length = 0 Then
            Return CopyToClipboard
        End If

        ' A null window handle opens the clipboard without an owning window. The call fails while
        ' another program holds the clipboard open.
        If OpenClipboard(IntPtr.Zero) = False Then
            Return CopyToClipboard
        End If

        ' Allocates two bytes per UTF-16 character plus two for the terminating null. For "Gen",
        ' that is 8 bytes; GetBytes yields 6, and the last 2 are not written by the copy, so the
        ' terminator comes from the allocation.
        hMem = LocalAlloc(LPTR, (sText.Length + 1) * 2)

        ' A zero handle means the allocation failed, and the clipboard is not written.
        If hMem.ToInt32() = 0 Then
            Return CopyToClipboard
        End If

        cbuf = System.Text.Encoding.Unicode.GetBytes(sText)
        ' Copies the encoded characters from the managed array into the unmanaged block, which the
        ' clipboard can read.
        Marshal.Copy(cbuf, 0, hMem, cbuf.Length)

        ' EmptyClipboard clears the previous content before the new data is set. hMem is not freed
        ' afterwards, because after SetClipboardData the clipboard holds that memory.
        EmptyClipboard()
        SetClipboardData(CF_UNICODETEXT, hMem)

        ' Closing the clipboard lets other programs read it.
        CloseClipboard()

        Return True
    End Function

    ''' <summary>
    ''' Creates a SQL Server CE file at sDatabase with a Collections table and a Bookmarks table.
    ''' Bookmarks.CollectionID holds a Collections ID, although no foreign key is declared. If the
    ''' file cannot be created, the method returns at once. If building the tables fails in a way
    ''' that cannot be retried, the file is deleted.
    ''' </summary>
    Public Sub CreateBookmarksDatabase(ByVal sDatabase As String)
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        ' The wait cursor stays on for the whole method, and each path out of it resets the cursor
        ' to the default.
        Cursor.Current = Cursors.WaitCursor

        sConnection = "Data Source=" + sDatabase + ""
        Try
            ' CreateDatabase throws when the file cannot be created, for example when a file
            ' already exists at that path. That ends the method silently.
            Dim sEngine As SqlCeEngine = New SqlCeEngine(sConnection)
            sEngine.CreateDatabase()
            sEngine.Dispose()
        Catch Ex As Exception
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        sConnection = "Persist Security Info=False; Data Source=" + sDatabase + ""
        Try
            ' In this retry loop, an error that SqlCeExceptionTryAgain accepts closes the
            ' connection and starts over from a new connection and the first CREATE TABLE. Any
            ' other error deletes the file and leaves the loop.
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' build the Collections table
                    sSQL = "CREATE TABLE Collections (ID INT IDENTITY(1,1) PRIMARY KEY, Title NVARCHAR(30) NOT NULL)"
                    ' The same command object runs the second statement after its CommandText is
                    ' changed.
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.ExecuteNonQuery()

                    ' build the Bookmarks table
                    sSQL = "CREATE TABLE Bookmarks (ID INT IDENTITY(1,1) PRIMARY KEY, CollectionID INT NOT NULL, Reference NVARCHAR(12) NOT NULL)"
                    oCommand.CommandText = sSQL
                    oCommand.ExecuteNonQuery()

                    ' Both tables exist, so no retry is needed.
                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        ' Deleting the half-built file lets a later call start again at
                        ' CreateDatabase, instead of returning early because the file exists.
                        Dim f As FileInfo = New FileInfo(sDatabase)
                        f.Delete()
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            ' The Finally block closes the connection on every way out of the loop.
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        ' Each object is disposed only if it was created. If opening the connection failed, no
        ' command exists.
        If oCommand Is Nothing = False Then oCommand.Dispose()
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Creates the highlights file, whose Bible table holds one Highlight string per book, chapter
    ''' and verse. It follows the same steps as CreateBookmarksDatabase: create the file, build the
    ''' tables with retry, and delete the file on a failure that cannot be retried.
    ''' </summary>
    Public Sub CreateHighlightsDatabase(ByVal sDatabase As String)
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Data Source=" + sDatabase + ""
        Try
            Dim sEngine As SqlCeEngine = New SqlCeEngine(sConnection)
            sEngine.CreateDatabase()
            sEngine.Dispose()
        Catch Ex As Exception
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        sConnection = "Persist Security Info=False; Data Source=" + sDatabase + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' build the Bible table
                    sSQL = "CREATE TABLE Bible (Book INT NOT NULL, Chapter INT NOT NULL, Verse INT NOT NULL, Highlight NVARCHAR(12) NOT NULL)"
                    ' The table has no primary key or unique index, so the schema alone does not
                    ' prevent two rows for the same verse.
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.ExecuteNonQuery()

                    ' build the index for the Bible table.
                    sSQL = "CREATE INDEX BookChapterVerseIndex ON Bible (Book,Chapter,Verse)"
                    oCommand.CommandText = sSQL
                    ' The index covers Book, Chapter and Verse together, which is exactly the
                    ' filter that DeleteHighlight uses.
                    oCommand.ExecuteNonQuery()

                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        ' The incomplete file is removed so that it can be created again later.
                        Dim f As FileInfo = New FileInfo(sDatabase)
                        f.Delete()
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then oCommand.Dispose()
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Creates the memory verses file with a single Memorize table, whose ID is an identity column
    ''' starting at 1. It follows the same create, build-with-retry and delete-on-failure steps as
    ''' CreateBookmarksDatabase.
    ''' </summary>
    Public Sub CreateMemoryVersesDatabase(ByVal sDatabase As String)
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Data Source=" + sDatabase + ""
        Try
            Dim sEngine As SqlCeEngine = New SqlCeEngine(sConnection)
            sEngine.CreateDatabase()
            sEngine.Dispose()
        Catch Ex As Exception
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        sConnection = "Persist Security Info=False; Data Source=" + sDatabase + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' build a table to fill with the Memorize table in the Memorize database.
                    sSQL = "CREATE TABLE Memorize (ID INT IDENTITY(1,1) PRIMARY KEY, Reference NVARCHAR(50) NOT NULL, Translation NVARCHAR(50) NOT NULL, Category NVARCHAR(50) NOT NULL, Frequency INT NOT NULL, Start NVARCHAR(10) NOT NULL)"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    ' Only one statement is needed, so nothing runs after this table is built.
                    oCommand.ExecuteNonQuery()

                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        Dim f As FileInfo = New FileInfo(sDatabase)
                        f.Delete()
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then oCommand.Dispose()
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Creates the prayer requests file with a single Requests table. It follows the same create,
    ''' build-with-retry and delete-on-failure steps as the other Create methods here.
    ''' </summary>
    Public Sub CreatePrayerRequestsDatabase(ByVal sDatabase As String)
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Data Source=" + sDatabase + ""
        Try
            Dim sEngine As SqlCeEngine = New SqlCeEngine(sConnection)
            sEngine.CreateDatabase()
            sEngine.Dispose()
        Catch Ex As Exception
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        sConnection = "Persist Security Info=False; Data Source=" + sDatabase + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' Request is NTEXT, so unlike the NVARCHAR columns, no length limit is
                    ' declared for it.
                    sSQL = "CREATE TABLE Requests (ID INT IDENTITY(1,1) PRIMARY KEY, Title NVARCHAR(50) NOT NULL, Type INT NOT NULL, Frequency INT NOT NULL, Start NVARCHAR(10) NOT NULL, Request NTEXT NOT NULL)"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.ExecuteNonQuery()

                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        Dim f As FileInfo = New FileInfo(sDatabase)
                        f.Delete()
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then oCommand.Dispose()
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Creates the reading plan file with a Details table and a Readings table. Unlike the other
    ''' Create methods, it tells the user by message box when the file cannot be created, and when
    ''' building the tables fails in a way that cannot be retried.
    ''' </summary>
    Public Sub CreateReadingPlanDatabase(ByVal sDatabase As String)
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Data Source=" + sDatabase + ""
        Try
            Dim sEngine As SqlCeEngine = New SqlCeEngine(sConnection)
            sEngine.CreateDatabase()
            sEngine.Dispose()
        Catch Ex As Exception
            ' The message is shown before the cursor is reset, and nothing further is attempted.
            MessageBox.Show("Error creating '" + sDatabase + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        sConnection = "Persist Security Info=False; Data Source=" + sDatabase + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' build the Details table
                    sSQL = "CREATE TABLE Details (Sunday BIT NOT NULL, Monday BIT NOT NULL, Tuesday BIT NOT NULL, Wednesday BIT NOT NULL, Thursday BIT NOT NULL, Friday BIT NOT NULL, Saturday BIT NOT NULL, Comments NTEXT NOT NULL)"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.ExecuteNonQuery()

                    ' build the Reading table
                    sSQL = "CREATE TABLE Readings (ID INT NOT NULL, Day INT NOT NULL, Book INT NOT NULL, StartChapter INT NOT NULL, EndChapter INT NOT NULL, Completed BIT NOT NULL)"
                    ' Readings.ID is a plain NOT NULL integer with no identity, so whoever inserts
                    ' a row must supply the ID.
                    oCommand.CommandText = sSQL
                    oCommand.ExecuteNonQuery()

                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        ' The user is told before the half-built file is deleted.
                        MessageBox.Show("Error building '" + sDatabase + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Dim f As FileInfo = New FileInfo(sDatabase)
                        f.Delete()
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then oCommand.Dispose()
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Creates the verse notes file, whose Bible table holds one NTEXT note per book, chapter and
    ''' verse. It has the same three-column index as the highlights file and follows the same
    ''' create, build-with-retry and delete-on-failure steps.
    ''' </summary>
    Public Sub CreateVerseNotesDatabase(ByVal sDatabase As String)
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Data Source=" + sDatabase
        Try
            Dim sEngine As SqlCeEngine = New SqlCeEngine(sConnection)
            sEngine.CreateDatabase()
            sEngine.Dispose()
        Catch Ex As Exception
            Cursor.Current = Cursors.Default
            Exit Sub
        End Try

        ' This string is the same one used for CreateDatabase; it has no Persist Security Info
        ' setting, unlike the other Create methods.
        sConnection = "Data Source=" + sDatabase
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' build a table to fill with the verse notes.
                    sSQL = "CREATE TABLE Bible (Book INT NOT NULL, Chapter INT NOT NULL, Verse INT NOT NULL, Note NTEXT NOT NULL)"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.ExecuteNonQuery()

                    ' build the index for the table.
                    sSQL = "CREATE INDEX BookChapterVerseIndex ON Bible (Book,Chapter,Verse)"
                    oCommand.CommandText = sSQL
                    oCommand.ExecuteNonQuery()

                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        Dim f As FileInfo = New FileInfo(sDatabase)
                        f.Delete()
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then oCommand.Dispose()
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Deletes every bookmark in one collection from the file named by g_sBookmarkFilename, and
    ''' keeps the Collections row. It returns True on success, including when no rows match. It
    ''' returns False after a failure that cannot be retried, which has already been reported by
    ''' message box.
    ''' </summary>
    Public Function DeleteAllBookmarks(ByVal nCollectionID As Integer) As Boolean
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        ' This initial command is replaced once the connection opens. Until then, it keeps
        ' oCommand non-Nothing for the Dispose check.
        Dim oCommand As SqlCeCommand = New SqlCeCommand
        Dim bResult As Boolean = True

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" + g_sBookmarkFilename + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    sSQL = "DELETE FROM Bookmarks WHERE CollectionID = @CollectionID"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    ' The collection ID is bound as a parameter rather than joined into the SQL
                    ' text.
                    oCommand.Parameters.Add(New SqlCeParameter("@CollectionID", nCollectionID))
                    oCommand.ExecuteNonQuery()
                    Exit Do
                Catch sqlExcept As Exception
                    ' A retryable error closes the connection, and the whole delete runs again on
                    ' a new connection.
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        MessageBox.Show("Error updating '" + g_sBookmarkFilename + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        bResult = False
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then
            oCommand.Dispose()
        End If
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
        Return bResult
    End Function

    ''' <summary>
    ''' Deletes the one bookmark whose ID matches. The connection, retry, message and result steps
    ''' are the same as in DeleteAllBookmarks, and True is returned even when no row had that ID.
    ''' </summary>
    Public Function DeleteBookmark(ByVal nID As Integer) As Boolean
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Dim oCommand As SqlCeCommand = New SqlCeCommand
        Dim bResult As Boolean = True

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" + g_sBookmarkFilename + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    sSQL = "DELETE FROM Bookmarks WHERE ID = @ID"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.Parameters.Add(New SqlCeParameter("@ID", nID))
                    oCommand.ExecuteNonQuery()
                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        MessageBox.Show("Error updating '" + g_sBookmarkFilename + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        bResult = False
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then
            oCommand.Dispose()
        End If
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
        Return bResult
    End Function

    ''' <summary>
    ''' Deletes only the Collections row with this ID. Bookmarks rows with that CollectionID are
    ''' left in place, and removing them needs a separate DeleteAllBookmarks call. It returns False
    ''' only after a reported failure that cannot be retried.
    ''' </summary>
    Public Function DeleteBookmarkCollection(ByVal nID As Integer) As Boolean
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Dim oCommand As SqlCeCommand = New SqlCeCommand
        Dim DeleteCollection As Boolean = True

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" + g_sBookmarkFilename + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    sSQL = "DELETE FROM Collections WHERE ID = @ID"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.Parameters.Add(New SqlCeParameter("@ID", nID))
                    oCommand.ExecuteNonQuery()
                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        MessageBox.Show("Error updating '" + g_sBookmarkFilename + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        DeleteCollection = False
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then
            oCommand.Dispose()
        End If
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
        Return DeleteCollection
    End Function

    ''' <summary>
    ''' Deletes every highlight row for one verse from the file named by g_sHighlightFilename. It
    ''' returns nothing, so the only sign of a failure is the message box.
    ''' </summary>
    Public Sub DeleteHighlight(ByVal nBook As Integer, ByVal nChapter As Integer, ByVal nVerse As Integer)
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Dim oCommand As SqlCeCommand = New SqlCeCommand

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" + g_sHighlightFilename + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    ' All three columns must match, so a row in the same chapter with a different
                    ' verse is kept.
                    sSQL = "DELETE FROM Bible WHERE Book = @Book AND Chapter = @Chapter AND Verse = @Verse"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.Parameters.Add(New SqlCeParameter("@Book", nBook))
                    oCommand.Parameters.Add(New SqlCeParameter("@Chapter", nChapter))
                    oCommand.Parameters.Add(New SqlCeParameter("@Verse", nVerse))
                    oCommand.ExecuteNonQuery()
                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        MessageBox.Show("Error updating '" + g_sHighlightFilename + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then
            oCommand.Dispose()
        End If
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Deletes the Memorize row with this ID from the file named by g_sMemoryFilename. It uses the
    ''' same retry and message-box handling as the other Delete methods, and reports no result to
    ''' the caller.
    ''' </summary>
    Public Sub DeleteMemoryVerse(ByVal nID As Integer)
        Dim oConnection As SqlCeConnection
        Dim sSQL As String
        Dim sConnection As String

        Dim oCommand As SqlCeCommand = New SqlCeCommand

        Cursor.Current = Cursors.WaitCursor

        sConnection = "Persist Security Info=False; Data Source=" + g_sMemoryFilename + ""
        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnection)
                    oConnection.Open()

                    sSQL = "DELETE FROM Memorize WHERE ID = @ID"
                    oCommand = New SqlCeCommand(sSQL, oConnection)
                    oCommand.Parameters.Add(New SqlCeParameter("@ID", nID))
                    oCommand.ExecuteNonQuery()
                    Exit Do
                Catch sqlExcept As Exception
                    If SqlCeExceptionTryAgain(sqlExcept) = True Then
                        If oConnection Is Nothing = False Then oConnection.Close()
                        Continue Do
                    Else
                        MessageBox.Show("Error updating '" + g_sMemoryFilename + "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oConnection Is Nothing = False Then oConnection.Close()
        End Try

        If oCommand Is Nothing = False Then
            oCommand.Dispose()
        End If
        If oConnection Is Nothing = False Then oConnection.Dispose()

        Cursor.Current = Cursors.Default
    End Sub

End Module
