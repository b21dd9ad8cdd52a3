Option Explicit On

Imports System.Data.SqlServerCe
Imports System.Text

Partial Module MainModule

#Region "Variables"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Finds a book ID from loose user text in up to three passes over Books, stopping at the first
    ''' match. A pass runs only if the earlier ones found nothing, and 0 means no match. Which book
    ''' wins when several match depends on the order of Books.AllKeys.
    ''' </summary>
    Public Function FindBookID(ByVal sBook As String) As Integer
        ' Any runtime error skips to the next statement, so a failed lookup leaves nBookID at 0
        ' rather than raising.
        On Error Resume Next
        Dim oBook As BookClass
        Dim nBookID As Integer
        Dim sKey As String

        'Remove any periods
        sBook = sBook.Replace(".", "")

        'Look at abbreviations first
        For Each sKey In Books.AllKeys
            oBook = Books(sKey)
            ' InStr returning 1 means the input is a case-insensitive prefix of the abbreviation.
            ' So "ge" matches an abbreviation starting with "Ge". An empty input also returns 1
            ' and matches the first book visited.
            If InStr(1, oBook.Abbreviation, sBook, CompareMethod.Text) = 1 Then
                nBookID = oBook.ID
                Exit For
            End If
        Next

        'Look at the descriptions next
        If nBookID = 0 Then
            For Each sKey In Books.AllKeys
                oBook = Books(sKey)
                ' Second pass tests the same prefix rule against the full book name, so "Gene"
                ' matches a description beginning "Genesis".
                If InStr(1, oBook.Description, sBook, CompareMethod.Text) = 1 Then
                    nBookID = oBook.ID
                    Exit For
                End If
            Next
        End If

        'Look at abbreviations for 3 letters next
        If nBookID = 0 Then
            'Remove spaces
            sBook = sBook.Replace(" ", "")

            'Reduce to the first three characters
            sBook = Left(sBook, 3)
            ' Last pass drops spaces and keeps three characters. For example, "1 John" becomes
            ' "1John", then "1Jo", which is tried as a prefix of each abbreviation.
            For Each sKey In Books.AllKeys
                oBook = Books(sKey)
                If InStr(1, oBook.Abbreviation, sBook, CompareMethod.Text) = 1 Then
                    nBookID = oBook.ID
                    Exit For
                End If
            Next
        End If

        ' Stays 0 when all three passes fail; FixReference treats 0 as "no such book".
        Return nBookID
    End Function

    ''' <summary>
    ''' Normalises a typed reference to "Key Chapter:Verse". The book is the text before the last
    ''' space. A last space at position 1 or 2 (or none) makes the whole string the book, so "1
    ''' John" is read as a book alone. Trace "Gen 3:16": last space 4, book "Gen", colon 6, chapter
    ''' "3", verse "16". Returns "" for empty input or an unknown book.
    ''' </summary>
    Public Function FixReference(ByVal sReference As String) As String
        ' Runtime errors do not stop the method; execution continues with the next statement.
        On Error Resume Next
        Dim sFixedReference As String = ""
        Dim nLen As Integer
        Dim nBookID As Integer
        Dim sBook As String
        Dim nSpacePos As Integer
        Dim nColonPos As Integer
        Dim sChapter As String
        Dim sVerse As String

        'Return if not having a string
        nLen = sReference.Length
        ' Empty input returns the empty string without any lookups.
        If nLen = 0 Then Return sFixedReference

        'Locate the last space
        nSpacePos = InStrRev(sReference, " ")

        'Was a space found?
        If nSpacePos <= 2 Then
            'No
            sBook = sReference
        Else
            'Yes, extract the book
            sBook = Mid(sReference, 1, nSpacePos - 1)
        End If

        'Is the book in Unbound format?
        nBookID = GetBookID(sBook)
        ' GetBookID only succeeds on an exact key (or one of its alternate spellings). Otherwise
        ' the fuzzy FindBookID search is tried, and failure of both ends with "".
        If nBookID = 0 Then
            'No, find the book id
            nBookID = FindBookID(sBook)
            If nBookID = 0 Then Return sFixedReference
        End If
        ' The ID is turned back into the canonical key, so a description such as "Genesis" comes
        ' out in key form.
        sBook = GetBookKey(nBookID)

        'Did the reference have just a book?
        If nSpacePos <= 2 Then
            'Yes, starting at the first chapter and verse
            sChapter = "1"
            ' A reference with only a book opens at chapter 1, verse 1.
            sVerse = "1"
        Else
            'Locate the colon
            nColonPos = InStr(nSpacePos, sReference, ":")
            ' A period is accepted as the chapter/verse separator when there is no colon, so "Gen
            ' 3.16" gives the same result as "Gen 3:16".
            If nColonPos = 0 Then nColonPos = InStr(nSpacePos, sReference, ".")

            If nColonPos = 0 Then
                'Starting at the specified chapter and verse 1
                nSpacePos += 1
                ' With no separator, everything after the space is the chapter. "Gen 3" gives
                ' chapter "3", verse "1".
                sChapter = Mid(sReference, nSpacePos)
                sVerse = "1"
            Else
                'Extract the chapter and verse
                nSpacePos += 1
                ' The chapter runs from just after the space up to the separator. In "Gen 3:16"
                ' that is Mid(s, 5, 6 - 5) = "3".
                sChapter = Mid(sReference, nSpacePos, nColonPos - nSpacePos)
                ' The verse is everything after the separator. In "Gen 3:16" that is Mid(s, 7, 8 -
                ' 6) = "16".
                sVerse = Mid(sReference, nColonPos + 1, sReference.Length - nColonPos)
            End If
        End If

        ' Chapter and verse text are copied as typed; they are not checked as numbers here.
        sFixedReference = sBook & " " & sChapter & ":" & sVerse

        Return sFixedReference
    End Function

    Public Function GetAboutText() As String
        Dim sb As New StringBuilder(4096)
        On Error Resume Next
        Dim s As String

        ' The version comes from the running assembly, as four dotted parts.
        s = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

        s = s.Substring(0, s.LastIndexOf("."))

        ' Everything after this point is fixed text; only the version string varies.
        sb.Append("<p class=""title"">Pocket lansaDex<sup>&reg;</sup><br>Version " & s & "</p>")
        sb.Append("<p class=""title"">Copyright &copy; 2000-2009<br>Daniel Ward<br>All Rights Reserved Worldwide</p>")
        sb.Append("<p><font color=""#ff0000""><b>Pocket lansaDex is given freely to all. It is illegal to sell copies. Please report any violations.</b></font></p>")
        sb.Append("<p><b>Please consider supporting this ministry.</b> To learn more visit:<br>")
        sb.Append("http://www.bible-software.example/support.html</p>")
        sb.Append("<p><b>lansaDex</b><sup>&reg;</sup> is a registered trademark of Daniel Ward.</p>")
        sb.Append("<p>This copyright applies to all program files, add-on modules, documentation, graphics and auxiliary files, except those parts written by other people (which are normally copyright their authors). The license applies to the whole program.</p>")
        sb.Append("<p>This license describes the conditions under which you may use and distribute <b>Pocket lansaDex</b>. If you are unable or unwilling to accept these conditions in full, then, notwithstanding the conditions in the remainder of this license, you may not use or distribute the program at all.</p>")
        sb.Append("<p><b>Pocket lansaDex</b> is free software. This license is designed not to restrict your freedom except insofar as is necessary to ensure that the program remains free for all. If you want to do something that is against this license, but within the spirit of free software, then let's talk about it.</p>")
        sb.Append("<p>1.&nbsp;&nbsp;&nbsp;&nbsp;The program may be used free of charge by any person or organization to whom it is made available, provided that that person accepts the conditions of this license.</p>")
        sb.Append("<p>2.&nbsp;&nbsp;&nbsp;&nbsp;You may make copies for yourself and friends, provided that any distribution is also free. You may not charge for the program itself, nor may you charge for any type of duplication costs, and you must not do anything to suggest to the person to whom it is distributed that <b>Pocket lansaDex</b> is anything other than free software. The program may not be sold or resold, distributed as a part of any commercial package, or used or distributed to support any kind of profit-generating activity, even if it is being distributed freely.</p>")
        sb.Append("<p>3.&nbsp;&nbsp;&nbsp;&nbsp;You may <u>not</u> host <b>Pocket lansaDex</b> files, neither the program itself nor any associated modules, on any web site or server on the Internet. You may <u>not</u> disassemble or reverse engineer <b>Pocket lansaDex</b>, nor any of its associated modules.</p>")
        sb.Append("<p>4.&nbsp;&nbsp;&nbsp;&nbsp;No warranty of any sort, expressed or implied, is provided in connection with the program, including, but not limited to, implied warranties of merchantability or fitness for a particular purpose. Any cost, loss or damage of any sort incurred owing to the malfunction or misuse of the program or the inaccuracy of the documentation or connected with the program in any other way whatsoever is solely the responsibility of the person who incurred the cost, loss or damage. Furthermore, any illegal use of the program is solely the responsibility of the person committing the illegal act. By using this program you accept these responsibilities, and give up any right to seek any damages against Daniel Ward in connection with this program.</p>")
        sb.Append("<p>5.&nbsp;&nbsp;&nbsp;&nbsp;I, Daniel Ward, reserve the right to make exceptions to any of these conditions, or alter these conditions, at any time.</p>")
        sb.Append("<p>&nbsp;<br>Daniel Ward<br>lansaDex<br>P.O. Box 100<br>Anytown, ST  00000<br>United States of America<br>info@bible-software.example<br>http://www.bible-software.example/<br>April 7, 2000</p>")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns HTML for the selected Bible: its description as a title, followed by the Comments
    ''' column from the first Details row. Returns Nothing when no Bible is selected.
    ''' </summary>
    Public Function GetBibleInformation() As String
        Dim sb As New StringBuilder(4096)
        Dim oVolume As VolumeClass
        Dim oConnection As SqlCeConnection
        Dim oCmd As SqlCeCommand
        Dim oDataReader As SqlCeDataReader
        Dim sConnectionString As String

        'Get the volume
        If g_sBibleKey.Length = 0 Then Exit Function
        ' g_sBibleKey is the key into the Bibles collection; its volume supplies the path,
        ' password and description.
        oVolume = Bibles(g_sBibleKey)

        'Display the description
        sb.Append("<p class=""title"">" & oVolume.Description & "</p>")

        'Connect to the database
        sConnectionString = "Persist Security Info=False; Data Source=" & oVolume.Path & "; Password=" & oVolume.Password & ";"
        ' The loop lets an open or read be retried. It ends via Exit While after success or after
        ' any error that is not retried.
        Try
            While True
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    'Retrieve the comments
                    oCmd = New SqlCeCommand("SELECT Comments FROM Details", oConnection)
                    ' Only one row is requested, since Details holds the module's single comment
                    ' record.
                    oDataReader = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                    If oDataReader.Read Then
                        sb.Append(oDataReader.Item("Comments"))
                    End If
                    Exit While
                Catch ex As Exception
                    ' When SqlCeExceptionTryAgain accepts the error, the reader and connection are
                    ' closed and the whole open/read is repeated.
                    If SqlCeExceptionTryAgain(ex) Then
                        If oDataReader IsNot Nothing Then oDataReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        Continue While
                    End If
                    ' Any other error is reported once. The method still returns the title it has
                    ' already appended.
                    MessageBox.Show("Error opening Bible module '" & oVolume.Path & "'.", _
                                    "Pocket lansaDex", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                    MessageBoxDefaultButton.Button1)
                End Try
                Exit While
            End While
        Finally
            ' The Finally clause closes the reader and connection on every path, including errors
            ' not caught above.
            If oDataReader IsNot Nothing Then
                oDataReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        ' Disposal happens after the Try, so it also covers objects left over from the last retry.
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oDataReader IsNot Nothing Then
            oDataReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If

        ' On a read failure the result still holds the description title.
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Loads the highlights for the current book and chapter (g_nBookID, g_nChapter) into
    ''' Highlights. It does nothing when there is no highlight database. GetBibleText calls it
    ''' before building the chapter.
    ''' </summary>
    Public Sub GetBibleHighlights()
        Dim oHighlight As HighlightClass
        Dim oConnection As SqlCeConnection
        Dim oCmd As SqlCeCommand
        Dim oDataReader As SqlCeDataReader
        Dim nVerse As Integer
        Dim sHighlight As String
        Dim sConnectionString As String
        Dim oStart(1) As Object

        'Return if no highlights database
        If g_sHighlightFilename.Length = 0 Then Exit Sub

        'Clear any previous highlights
        Highlights.Clear()

        'Connect to the database
        sConnectionString = "Persist Security Info=False; Data Source=" & g_sHighlightFilename & ""
        ' Same retry pattern as the module reads above; errors that are not retried are ignored
        ' silently.
        Try
            While True
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    'Set up the range for specific to the required book and chapter
                    oStart(0) = g_nBookID
                    ' The key prefix is [book, chapter]. Used as both start and end of the index
                    ' range, it limits reading to that chapter's verses.
                    oStart(1) = g_nChapter
                    oCmd = oConnection.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        ' TableDirect with an index and a range reads the Bible table directly
                        ' through BookChapterVerseIndex, without SQL.
                        .SetRange(DbRangeOptions.InclusiveStart, oStart, oStart)
                    End With

                    'Locate the requested scripture
                    oDataReader = oCmd.ExecuteReader
                    ' Seek places the reader on the first row of the chapter; Read then walks its
                    ' verses in index order.
                    oDataReader.Seek(DbSeekOptions.FirstEqual, oStart)

                    While oDataReader.Read
                        nVerse = CInt(oDataReader.Item("Verse"))
                        sHighlight = CStr(oDataReader.Item("Highlight"))
                        ' One entry per row. GetBibleText later looks entries up by the verse
                        ' number as a string.
                        oHighlight = Highlights.Add(g_nBookID, g_nChapter, nVerse, sHighlight, nVerse)
                    End While
                    Exit While
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If oDataReader IsNot Nothing Then oDataReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        ' The collection is emptied before a retry, so rows read by the failed
                        ' attempt are not added twice.
                        Highlights.Clear()
                        Continue While
                    End If
                End Try
                Exit While
            End While
        Finally
            If oDataReader IsNot Nothing Then
                oDataReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oDataReader IsNot Nothing Then
            oDataReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Builds the HTML for the current chapter of the selected Bible, one line per verse. Each line
    ''' has a verse anchor, an optional note icon, a language-specific font and any highlight
    ''' colour. A title header goes in front, and Strong's and colour markers are expanded last.
    ''' Returns Nothing when no Bible is selected.
    ''' </summary>
    Public Function GetBibleText() As String
        Dim sb As New StringBuilder(4096)
        Dim oVolume As VolumeClass
        Dim oConnection As SqlCeConnection
        Dim oCmd As SqlCeCommand
        Dim oDataReader As SqlCeDataReader
        Dim nVerse As Integer
        Dim oHighlight As HighlightClass
        Dim oVerseNote As VerseNoteClass
        Dim sHTML As String
        Dim sConnectionString As String
        Dim oStart(1) As Object

        'Return if no bible path
        If g_sBibleKey.Length = 0 Then Exit Function

        'Load the highlights and verse notes
        GetBibleHighlights()
        ' Highlights and notes must be loaded before the verse loop, because the loop looks both
        ' up by verse number.
        GetBibleVerseNotes()

        'Get the volume
        oVolume = Bibles(g_sBibleKey)

        'Connect to the database
        sConnectionString = "Persist Security Info=False; Data Source=" & oVolume.Path & "; Password=" & oVolume.Password & ";"

        ' Same retry pattern as the other module reads. Here, errors that are not retried may add
        ' a notice for a partial translation.
        Try
            While True
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    'Set up the range for specific to the required book and chapter
                    oStart(0) = g_nBookID
                    oStart(1) = g_nChapter
                    oCmd = oConnection.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.InclusiveStart, oStart, oStart)
                    End With

                    'Locate the requested scripture
                    oDataReader = oCmd.ExecuteReader
                    oDataReader.Seek(DbSeekOptions.FirstEqual, oStart)

                    ' Verses are separated by <br>; no separator goes before the first.
                    While oDataReader.Read
                        If sb.Length > 0 Then
                            sb.Append("<br>")
                        End If

                        'Create the link for the verse note
                        nVerse = CInt(oDataReader.Item("Verse"))
                        ' The anchor serves as both link and target. Its text is
                        ' Key_Chapter:Verse, for example "Gen_3:16", and it shows the verse
                        ' number.
                        sHTML = "<a href=""" & g_sBookKey & "_" & g_nChapter & ":" & nVerse & """" & " name=" & """" & g_sBookKey & "_" & g_nChapter & ":" & nVerse & """" & " class=" & """" & "verse" & """" & ">" & nVerse & "</a>&nbsp;&nbsp;"

                        'Insert link for notes
                        oVerseNote = VerseNotes(CStr(nVerse))
                        ' A verse with a note gets an icon linking to "NOTE~" plus the same
                        ' Key_Chapter:Verse text, so the link handler can tell note clicks apart.
                        If oVerseNote IsNot Nothing Then
                            sHTML = sHTML & "<a href=""" & "NOTE~" & g_sBookKey & "_" & g_nChapter & ":" & nVerse & """" & _
                                        "><img src=" & """" & "file://" & g_sAppPath & "\note.jpg" & """" & " width=" & """" & "16" & """" & _
                                        " height=" & """" & "16" & """" & " alt=" & """" & "Note" & """" & " border=" & """" & "0" & """" & "></a>&nbsp;&nbsp;"
                        End If
                        ' The font face attribute is opened here; the language test below closes
                        ' it with the chosen font name.
                        sb.Append(sHTML & "<font face=" & """")

                        'Set the font
                        sHTML = oVolume.Language.ToUpper
                        ' The volume's language, compared in upper case, picks one of the global
                        ' font names. Unlisted languages use the default font.
                        If sHTML = "CHINESE" Then
                            sb.Append(g_sChineseFont & """" & ">")
                        ElseIf sHTML = "CYRILLIC" Then
                            sb.Append(g_sCyrillicFont & """" & ">")
                        ElseIf sHTML = "GREEK" Then
                            sb.Append(g_sGreekFont & """" & ">")
                        ElseIf sHTML = "HEBREW" Then
                            sb.Append(g_sHebrewFont & """" & ">")
                        ElseIf sHTML = "KOREAN" Then
                            sb.Append(g_sKoreanFont & """" & ">")
                        ElseIf sHTML = "THAI" Then
                            sb.Append(g_sThaiFont & """" & ">")
                        Else
                            sb.Append(g_sDefaultFont & """" & ">")
                        End If

                        'Append the scripture
                        oHighlight = Highlights(CStr(nVerse))
                        ' A highlighted verse is wrapped in a span whose class is the highlight
                        ' colour; otherwise the text goes in unwrapped.
                        If oHighlight IsNot Nothing Then
                            sb.Append("<span class=""" & oHighlight.Color & """" & ">" & oDataReader.Item("Scripture") & "</span></font>")
                        Else
                            sb.Append(oDataReader.Item("Scripture") & "</font>")
                        End If
                    End While

                    'Put a header before the text
                    If sb.Length > 0 Then
                        ' nVerse still holds the last verse read, so a chapter of 31 verses gets
                        ' the title "Genesis 3:1-31" (book description, chapter, range).
                        sHTML = "<p class=""title"">" & GetBookTitle(g_nBookID) & " " & g_nChapter & ":1-" & nVerse & "</p>"
                        ' Hebrew volumes get a right-aligned paragraph.
                        If oVolume.Language.ToUpper = "HEBREW" Then
                            sHTML &= "<p align=right>"
                        Else
                            sHTML &= "<p>"
                        End If
                        ' The header is inserted in front of the verses already built, because the
                        ' last verse number is known only after the loop.
                        sb.Insert(0, sHTML)

                        'Put in a space after the chapter to separate it from the next chapter
                        sb.Append("</p>")
                    End If

                    Exit While
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If oDataReader IsNot Nothing Then oDataReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        ' Text from the failed attempt is discarded before retrying.
                        sb.Remove(0, sb.Length)
                        Continue While
                    End If

                    'Tell user if this bible is partial
                    If sb.Length = 0 Then
                        ' When an error occurs before any text is built, the book range picks the
                        ' message. Books 1-39 imply the translation has only the New Testament,
                        ' 40-66 only the Old, and 67-73 no Apocrypha.
                        Select Case g_nBookID
                            Case 1 To 39
                                sb.Append("<b><red>This translation is a New Testament only.</red></b>")
                            Case 40 To 66
                                sb.Append("<b><red>This translation is an Old Testament only.</red></b>")
                            Case 67 To 73
                                sb.Append("<b><red>This translation does not contain the Apocrypha.</red></b>")
                        End Select
                    End If
                End Try
                Exit While
            End While
        Finally
            If oDataReader IsNot Nothing Then
                oDataReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oDataReader IsNot Nothing Then
            oDataReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If

        'Handle Strongs
        If oVolume.Strongs Then
            ' Volumes with Strong's numbers get real links when g_bHasStrongs is set. Otherwise
            ' their <link> markers are only styled as green superscripts.
            If g_bHasStrongs Then
                sb = ConvertStrongLinks(sb.ToString, g_nBookID)
            Else
                sb.Replace("<link>", "<sup><font color=""#009900"">")
                sb.Replace("</link>", "</font></sup>")
            End If
        End If

        'Handle colors
        sb.Replace("<red>", "<font color=""#ff0000"">")
        ' Colour markers are expanded after the Strong's step. This also covers the <red> tags in
        ' the partial-translation notices.
        sb.Replace("</red>", "</font>")
        sb.Replace("<blue>", "<font color=""#0000ff"">")
        sb.Replace("</blue>", "</font>")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Loads the notes for the current book and chapter into VerseNotes, using the same index range
    ''' and seek as GetBibleHighlights. It does nothing when there is no note database.
    ''' </summary>
    Public Sub GetBibleVerseNotes()
        Dim oNote As VerseNoteClass
        Dim oConnection As SqlCeConnection
        Dim oCmd As SqlCeCommand
        Dim oDataReader As SqlCeDataReader
        Dim nVerse As Integer
        Dim sNote As String
        Dim sConnectionString As String
        Dim oStart(1) As Object

        'Return if no note database
        If g_sVerseNoteFilename.Length = 0 Then Exit Sub

        'Clear any previous notes
        VerseNotes.Clear()

        'Connect to the database
        sConnectionString = "Data Source=" & g_sVerseNoteFilename
        ' Errors that SqlCeExceptionTryAgain rejects are ignored; any notes already read stay in
        ' the collection.
        Try
            While True
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    'Set up the range for specific to the required book and chapter
                    oStart(0) = g_nBookID
                    oStart(1) = g_nChapter
                    oCmd = oConnection.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.InclusiveStart, oStart, oStart)
                    End With

                    'Locate the requested notes
                    oDataReader = oCmd.ExecuteReader
                    oDataReader.Seek(DbSeekOptions.FirstEqual, oStart)

                    While oDataReader.Read
                        nVerse = CInt(oDataReader.Item("Verse"))
                        sNote = CStr(oDataReader.Item("Note"))
                        ' Each note is added under its verse; GetBibleText checks for it with
                        ' CStr(nVerse).
                        oNote = VerseNotes.Add(g_nBookID, g_nChapter, nVerse, sNote, nVerse)
                    End While
                    Exit While
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If oDataReader IsNot Nothing Then oDataReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        ' The collection is emptied before a retry so notes are not duplicated.
                        VerseNotes.Clear()
                        Continue While
                    End If
                End Try
                Exit While
            End While
        Finally
            If oDataReader IsNot Nothing Then
                oDataReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oDataReader IsNot Nothing Then
            oDataReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Converts a book key to its ID. An unknown key, or any lookup error swallowed by On Error
    ''' Resume Next, returns 0.
    ''' </summary>
    Public Function GetBookID(ByVal sKey As String) As Integer
        On Error Resume Next
        Dim oBook As BookClass

        ' The keys "Phi", "Jam", "1Jo", "2Jo" and "3Jo" are looked up under "Php", "Jas", "1Jn",
        ' "2Jn" and "3Jn".
        Select Case sKey
            Case "Phi"
                oBook = Books("Php")
            Case "Jam"
                oBook = Books("Jas")
            Case "1Jo"
                oBook = Books("1Jn")
            Case "2Jo"
                oBook = Books("2Jn")
            Case "3Jo"
                oBook = Books("3Jn")
            Case Else
                oBook = Books(sKey)
        End Select

        If oBook IsNot Nothing Then
            Return oBook.ID
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the key for a book ID using the same five alternate-to-Books-key pairs as GetBookID.
    ''' Returns Nothing when there is no book at that position.
    ''' </summary>
    Public Function GetBookKey(ByVal nBookID As Integer) As String
        On Error Resume Next
        Dim oBook As BookClass

        ' IDs start at 1 and Books is indexed by position from 0, so ID 1 is Books(0).
        oBook = Books(nBookID - 1)
        If oBook IsNot Nothing Then
            Select Case oBook.Abbreviation
                Case "Phi"
                    Return "Php"
                Case "Jam"
                    Return "Jas"
                Case "1Jo"
                    Return "1Jn"
                Case "2Jo"
                    Return "2Jn"
                Case "3Jo"
                    Return "3Jn"
                Case Else
                    Return oBook.Abbreviation
            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns the book's description for an ID, using the same ID-minus-one position as
    ''' GetBookKey. Returns Nothing if there is no book there.
    ''' </summary>
    Public Function GetBookTitle(ByVal nBookID As Integer) As String
        On Error Resume Next
        Dim oBook As BookClass

        oBook = Books(nBookID - 1)
        If oBook IsNot Nothing Then
            Return oBook.Description
        End If
    End Function

    ''' <summary>
    ''' Returns the commentary's description as a title plus its Details comments. It mirrors
    ''' GetBibleInformation but uses Commentaries and g_sCommentaryKey, and returns Nothing when
    ''' none is selected.
    ''' </summary>
    Public Function GetCommentaryInformation() As String
        Dim sb As New StringBuilder(4096)
        Dim oVolume As VolumeClass
        Dim oConnection As SqlCeConnection
        Dim oCmd As SqlCeCommand
        Dim oDataReader As SqlCeDataReader
        Dim sConnectionString As String

        'Get the commentary
        If g_sCommentaryKey.Length = 0 Then Exit Function
        ' The selected commentary volume supplies the database path, password and description.
        oVolume = Commentaries(g_sCommentaryKey)

        'Display the description
        sb.Append("<p class=""title"">" & oVolume.Description & "</p>")

        'Connect to the database
        sConnectionString = "Persist Security Info=False; Data Source=" & oVolume.Path & "; Password=" & oVolume.Password & ";"
        Try
            While True
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    'Retrieve the comments
                    oCmd = New SqlCeCommand("SELECT Comments FROM Details", oConnection)
                    oDataReader = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                    If oDataReader.Read Then
                        sb.Append(oDataReader.Item("Comments"))
                    End If
                    Exit While
                Catch ex As Exception
                    ' Transient errors close the reader and connection and repeat the read.
                    If SqlCeExceptionTryAgain(ex) Then
                        If oDataReader IsNot Nothing Then oDataReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        Continue While
                    End If
                    ' Other errors are reported; the title appended earlier is still returned.
                    MessageBox.Show("Error opening commentary module '" & oVolume.Path & "'.", _
                                    "Pocket lansaDex", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                    MessageBoxDefaultButton.Button1)
                End Try
                Exit While
            End While
        Finally
            If oDataReader IsNot Nothing Then
                oDataReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oDataReader IsNot Nothing Then
            oDataReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If

        Return sb.ToString
    End Function

#End Region

End Module
