' Builds HTML for a chapter shown side by side in up to four translations, and for a short passage
' shown in a popup. Both read verses from SQL Server CE Bible databases with a table-direct seek
' on a book/chapter/verse index. They depend on module-level state: the selected book id, chapter
' and book key, the parallel and popup translation keys, the font names, and the Bibles lookup,
' which supplies each database's path, password, language and Strongs flag. A read is restarted
' from scratch when SqlCeExceptionTryAgain accepts the exception. If an error arrives while the
' HTML buffer is empty, a testament-coverage message is used instead. At the end, inline markers
' such as <link>, <red> and <blue> become font tags, or the text goes to ConvertStrongLinks when
' Strong's numbers apply.
Imports System.Data.SqlServerCe
Imports System.Text

Partial Module MainModule

    ''' <summary>
    ''' Reads the current chapter from each selected translation into its own collection, one entry
    ''' per verse. It then lays the entries out as table rows, pairing them by position. The first
    ''' translation decides how many rows there are.
    ''' </summary>
    Public Function GetParallelText() As String
        Dim oHtml As StringBuilder
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim oReader As SqlCeDataReader
        ' Holds book id and chapter; the same array is used as both the start and end key of the
        ' index range.
        Dim oParams(1) As Object
        Dim sDB As String
        Dim sVerseLink As String
        Dim nVerse As Integer
        Dim oVerse As CollectionClass
        Dim nParallel As Integer
        ' Each collection holds one CollectionClass per verse, with ID set to the verse number and
        ' Title set to that verse's finished cell HTML.
        Dim items1 As New Collection
        Dim items2 As New Collection
        Dim items3 As New Collection
        Dim items4 As New Collection

        oHtml = New StringBuilder(4096)
        ' With no first translation selected, the function returns the String default (Nothing)
        ' before opening any database.
        If g_sParallel1.Length = 0 Then Exit Function

        ' Slots are checked in order, so the first "(None)" ends the count. For example, slot 2
        ' set, slot 3 "(None)" and slot 4 set gives nParallel = 2, and slot 4 is not read.
        If g_sParallel2 = "(None)" Then
            nParallel = 1
        ElseIf g_sParallel3 = "(None)" Then
            nParallel = 2
        ElseIf g_sParallel4 = "(None)" Then
            nParallel = 3
        Else
            nParallel = 4
        End If

        With Bibles(g_sParallel1)
            ' This function only ever sets the flag to True, so one Strong's-enabled translation
            ' among the columns makes the whole table go through ConvertStrongLinks.
            If .Strongs Then g_bHasStrongs = True
            ' The connection string comes from the Bibles entry's path and password for this
            ' translation.
            sDB = "Persist Security Info=False;" & _
                 " Data Source=" & .Path & "; Password=" & .Password & ";"

            Try
' Retry target: the whole read starts again on a fresh connection after the Catch block has closed
' the old reader and connection.
RetryParallel1:
                oConnection = New SqlCeConnection(sDB)
                oConnection.Open()

                oParams(0) = g_nBookID
                oParams(1) = g_nChapter

                oCommand = oConnection.CreateCommand()
                With oCommand
                    .CommandType = CommandType.TableDirect
                    .CommandText = "Bible"
                    .IndexName = "BookChapterVerseIndex"
                    ' Passing the same (book, chapter) key as both bounds limits the rows to that
                    ' chapter. The Seek below moves to its first row, and Read then walks the
                    ' verses in index order.
                    .SetRange(DbRangeOptions.Default, oParams, oParams)
                End With

                oReader = oCommand.ExecuteReader
                oReader.Seek(DbSeekOptions.FirstEqual, oParams)

                Do While oReader.Read
                    nVerse = oReader("Verse")
                    ' Only the first column makes the verse number an anchor. With g_sBookKey
                    ' "Gen", chapter 3 and verse 16, both href and name are "Gen_3:16". The other
                    ' columns use a plain span.
                    sVerseLink = "<a href=" & """" & g_sBookKey & "_" & CStr(g_nChapter) & ":" & CStr(nVerse) & """" & " name=" & """" & g_sBookKey & "_" & CStr(g_nChapter) & ":" & CStr(nVerse) & """" & " class=" & """" & "verse" & """" & ">" & CStr(nVerse) & "</a>&nbsp;&nbsp;"

                    oHtml.Append(sVerseLink & "<font face=" & """")
                    ' The font face follows the translation's language, compared without case. Any
                    ' language not listed gets the default font.
                    Select Case .Language.ToUpper
                        Case "CHINESE"
                            oHtml.Append(g_sChineseFont & """" & ">")
                        Case "CYRILLIC"
                            oHtml.Append(g_sCyrillicFont & """" & ">")
                        Case "GREEK"
                            oHtml.Append(g_sGreekFont & """" & ">")
                        Case "HEBREW"
                            oHtml.Append(g_sHebrewFont & """" & ">")
                        Case "KOREAN"
                            oHtml.Append(g_sKoreanFont & """" & ">")
                        Case "THAI"
                            oHtml.Append(g_sThaiFont & """" & ">")
                        Case Else
                            oHtml.Append(g_sDefaultFont & """" & ">")
                    End Select
                    ' Scripture text is appended as stored; markers such as <link> or <red> inside
                    ' it stay until the final rewrite pass.
                    oHtml.Append(oReader("Scripture") & "</font>")

                    oVerse = New CollectionClass
                    oVerse.ID = nVerse
                    ' The buffer is copied into Title and then cleared, so the same StringBuilder
                    ' is reused for the next verse and later for the table itself.
                    oVerse.Title = oHtml.ToString

                    items1.Add(oVerse)
                    oHtml.Remove(0, oHtml.Length)
                Loop
            Catch ex As Exception
                ' Before retrying, the partial verse list and buffer are discarded so that the
                ' restarted read does not add verses twice.
                If SqlCeExceptionTryAgain(ex) Then
                    If Not oReader Is Nothing Then oReader.Close()
                    If Not oConnection Is Nothing Then oConnection.Close()
                    items1.Clear()
                    oHtml.Remove(0, oHtml.Length)
                    'Try it again
                    GoTo RetryParallel1
                ElseIf oHtml.Length = 0 Then
                    ' Placeholder row with ID 1. Book ids 1–39 give the New-Testament-only note,
                    ' 40–66 the Old-Testament-only note, and 67–73 the no-Apocrypha note; any
                    ' other id leaves Title unassigned.
                    oVerse = New CollectionClass
                    oVerse.ID = 1
                    Select Case g_nBookID
                        Case 1 To 39
                            oVerse.Title = "<b><red>This translation is a New Testament only.</red></b>"
                        Case 40 To 66
                            oVerse.Title = "<b><red>This translation is an Old Testament only.</red></b>"
                        Case 67 To 73
                            oVerse.Title = "<b><red>This translation does not contain the Apocrypha.</red></b>"
                    End Select
                    items1.Add(oVerse)
                End If
            Finally
                ' Runs after success as well as failure, so every translation's connection is
                ' closed before the next one is opened.
                If Not oReader Is Nothing Then oReader.Close()
                If Not oConnection Is Nothing Then oConnection.Close()
            End Try
        End With

        ' The second column uses the same read as the first, but without the anchor on the verse
        ' number.
        If nParallel > 1 Then
            With Bibles(g_sParallel2)
                If .Strongs Then g_bHasStrongs = True
                sDB = "Persist Security Info=False;" & _
                     " Data Source=" & .Path & "; Password=" & .Password & ";"

                Try
RetryParallel2:
                    oConnection = New SqlCeConnection(sDB)
                    oConnection.Open()

                    oParams(0) = g_nBookID
                    oParams(1) = g_nChapter

                    oCommand = oConnection.CreateCommand()
                    With oCommand
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.Default, oParams, oParams)
                    End With

                    oReader = oCommand.ExecuteReader
                    oReader.Seek(DbSeekOptions.FirstEqual, oParams)

                    Do While oReader.Read
                        nVerse = oReader("Verse")
                        ' The verse number is a plain span, so links and anchors exist only in the
                        ' first column.
                        sVerseLink = "<span class=""verse"">" & CStr(nVerse) & "</span>&nbsp;&nbsp;"

                        oHtml.Append(sVerseLink & "<font face=" & """")
                        Select Case .Language.ToUpper
                            Case "CHINESE"
                                oHtml.Append(g_sChineseFont & """" & ">")
                            Case "CYRILLIC"
                                oHtml.Append(g_sCyrillicFont & """" & ">")
                            Case "GREEK"
                                oHtml.Append(g_sGreekFont & """" & ">")
                            Case "HEBREW"
                                oHtml.Append(g_sHebrewFont & """" & ">")
                            Case "KOREAN"
                                oHtml.Append(g_sKoreanFont & """" & ">")
                            Case "THAI"
                                oHtml.Append(g_sThaiFont & """" & ">")
                            Case Else
                                oHtml.Append(g_sDefaultFont & """" & ">")
                        End Select
                        oHtml.Append(oReader("Scripture") & "</font>")

                        oVerse = New CollectionClass
                        oVerse.ID = nVerse
                        oVerse.Title = oHtml.ToString

                        items2.Add(oVerse)
                        oHtml.Remove(0, oHtml.Length)
                    Loop
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If Not oReader Is Nothing Then oReader.Close()
                        If Not oConnection Is Nothing Then oConnection.Close()
                        items2.Clear()
                        oHtml.Remove(0, oHtml.Length)
                        'Try it again
                        GoTo RetryParallel2
                    ElseIf oHtml.Length = 0 Then
                        oVerse = New CollectionClass
                        oVerse.ID = 1
                        Select Case g_nBookID
                            Case 1 To 39
                                oVerse.Title = "<b><red>This translation is a New Testament only.</red></b>"
                            Case 40 To 66
                                oVerse.Title = "<b><red>This translation is an Old Testament only.</red></b>"
                            Case 67 To 73
                                oVerse.Title = "<b><red>This translation does not contain the Apocrypha.</red></b>"
                        End Select
                        items2.Add(oVerse)
                    End If
                Finally
                    If Not oReader Is Nothing Then oReader.Close()
                    If Not oConnection Is Nothing Then oConnection.Close()
                End Try
            End With
        End If

        ' Third column, read only when the first three slots are all filled.
        If nParallel > 2 Then
            With Bibles(g_sParallel3)
                If .Strongs Then g_bHasStrongs = True
                sDB = "Persist Security Info=False;" & _
                     " Data Source=" & .Path & "; Password=" & .Password & ";"

                Try
RetryParallel3:
                    oConnection = New SqlCeConnection(sDB)
                    oConnection.Open()

                    oParams(0) = g_nBookID
                    oParams(1) = g_nChapter

                    oCommand = oConnection.CreateCommand()
                    With oCommand
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.Default, oParams, oParams)
                    End With

                    oReader = oCommand.ExecuteReader
                    oReader.Seek(DbSeekOptions.FirstEqual, oParams)

                    Do While oReader.Read
                        nVerse = oReader("Verse")
                        sVerseLink = "<span class=""verse"">" & CStr(nVerse) & "</span>&nbsp;&nbsp;"

                        oHtml.Append(sVerseLink & "<font face=" & """")
                        Select Case .Language.ToUpper
                            Case "CHINESE"
                                oHtml.Append(g_sChineseFont & """" & ">")
                            Case "CYRILLIC"
                                oHtml.Append(g_sCyrillicFont & """" & ">")
                            Case "GREEK"
                                oHtml.Append(g_sGreekFont & """" & ">")
                            Case "HEBREW"
                                oHtml.Append(g_sHebrewFont & """" & ">")
                            Case "KOREAN"
                                oHtml.Append(g_sKoreanFont & """" & ">")
                            Case "THAI"
                                oHtml.Append(g_sThaiFont & """" & ">")
                            Case Else
                                oHtml.Append(g_sDefaultFont & """" & ">")
                        End Select
                        oHtml.Append(oReader("Scripture") & "</font>")

                        oVerse = New CollectionClass
                        oVerse.ID = nVerse
                        oVerse.Title = oHtml.ToString

                        items3.Add(oVerse)
                        oHtml.Remove(0, oHtml.Length)
                    Loop
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If Not oReader Is Nothing Then oReader.Close()
                        If Not oConnection Is Nothing Then oConnection.Close()
                        items3.Clear()
                        oHtml.Remove(0, oHtml.Length)
                        'Try it again
                        GoTo RetryParallel3
                    ElseIf oHtml.Length = 0 Then
                        oVerse = New CollectionClass
                        oVerse.ID = 1
                        Select Case g_nBookID
                            Case 1 To 39
                                oVerse.Title = "<b><red>This translation is a New Testament only.</red></b>"
                            Case 40 To 66
                                oVerse.Title = "<b><red>This translation is an Old Testament only.</red></b>"
                            Case 67 To 73
                                oVerse.Title = "<b><red>This translation does not contain the Apocrypha.</red></b>"
                        End Select
                        items3.Add(oVerse)
                    End If
                Finally
                    If Not oReader Is Nothing Then oReader.Close()
                    If Not oConnection Is Nothing Then oConnection.Close()
                End Try
            End With
        End If

        ' Fourth column, read only when no slot is "(None)".
        If nParallel > 3 Then
            With Bibles(g_sParallel4)
                If .Strongs Then g_bHasStrongs = True
                sDB = "Persist Security Info=False;" & _
                     " Data Source=" & .Path & "; Password=" & .Password & ";"

                Try
RetryParallel4:
                    oConnection = New SqlCeConnection(sDB)
                    oConnection.Open()

                    oParams(0) = g_nBookID
                    oParams(1) = g_nChapter

                    oCommand = oConnection.CreateCommand()
                    With oCommand
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.Default, oParams, oParams)
                    End With

                    oReader = oCommand.ExecuteReader
                    oReader.Seek(DbSeekOptions.FirstEqual, oParams)

                    Do While oReader.Read
                        nVerse = oReader("Verse")
                        sVerseLink = "<span class=""verse"">" & CStr(nVerse) & "</span>&nbsp;&nbsp;"

                        oHtml.Append(sVerseLink & "<font face=" & """")
                        Select Case .Language.ToUpper
                            Case "CHINESE"
                                oHtml.Append(g_sChineseFont & """" & ">")
                            Case "CYRILLIC"
                                oHtml.Append(g_sCyrillicFont & """" & ">")
                            Case "GREEK"
                                oHtml.Append(g_sGreekFont & """" & ">")
                            Case "HEBREW"
                                oHtml.Append(g_sHebrewFont & """" & ">")
                            Case "KOREAN"
                                oHtml.Append(g_sKoreanFont & """" & ">")
                            Case "THAI"
                                oHtml.Append(g_sThaiFont & """" & ">")
                            Case Else
                                oHtml.Append(g_sDefaultFont & """" & ">")
                        End Select
                        oHtml.Append(oReader("Scripture") & "</font>")

                        oVerse = New CollectionClass
                        oVerse.ID = nVerse
                        oVerse.Title = oHtml.ToString

                        items4.Add(oVerse)
                        oHtml.Remove(0, oHtml.Length)
                    Loop
                Catch ex As Exception
                    If SqlCeExceptionTryAgain(ex) Then
                        If Not oReader Is Nothing Then oReader.Close()
                        If Not oConnection Is Nothing Then oConnection.Close()
                        items4.Clear()
                        oHtml.Remove(0, oHtml.Length)
                        'Try it again
                        GoTo RetryParallel4
                    ElseIf oHtml.Length = 0 Then
                        oVerse = New CollectionClass
                        oVerse.ID = 1
                        Select Case g_nBookID
                            Case 1 To 39
                                oVerse.Title = "<b><red>This translation is a New Testament only.</red></b>"
                            Case 40 To 66
                                oVerse.Title = "<b><red>This translation is an Old Testament only.</red></b>"
                            Case 67 To 73
                                oVerse.Title = "<b><red>This translation does not contain the Apocrypha.</red></b>"
                        End Select
                        items4.Add(oVerse)
                    End If
                Finally
                    If Not oReader Is Nothing Then oReader.Close()
                    If Not oConnection Is Nothing Then oConnection.Close()
                End Try
            End With
        End If

        ' The variables now hold only the command, reader and connection from the last translation
        ' read; earlier ones were replaced as each block ran.
        If Not oCommand Is Nothing Then oCommand.Dispose()
        If Not oReader Is Nothing Then oReader.Dispose()
        If Not oConnection Is Nothing Then oConnection.Dispose()

        ' nVerse still holds the last verse number read from the last translation queried. If that
        ' chapter ended at verse 24, the heading reads "<book title> 3:1-24" for chapter 3.
        oHtml.Append("<p class=""title"">" & GetBookTitle(g_nBookID) & " " & CStr(g_nChapter) & ":1-" & CStr(nVerse) & "</p>")
        oHtml.Append("<table cellspacing=0 cellpadding=0>")
        oHtml.Append("<tr>")
        ' Column headers show the translation keys themselves.
        oHtml.Append("<th>" & "<b>" & g_sParallel1 & "</b>" & "</th>")
        If nParallel > 1 Then oHtml.Append("<th>" & "<b>" & g_sParallel2 & "</b>" & "</th>")
        If nParallel > 2 Then oHtml.Append("<th>" & "<b>" & g_sParallel3 & "</b>" & "</th>")
        If nParallel > 3 Then oHtml.Append("<th>" & "<b>" & g_sParallel4 & "</b>" & "</th>")
        oHtml.Append("</tr>")
        ' Collection indexes start at 1. Rows follow items1's count, and the other columns are
        ' matched by position, not by verse ID. For example, if items1 has 20 entries and items2
        ' has 18, rows 19 and 20 get a blank second cell. Entries past items1.Count in other
        ' columns are not shown.
        For nVerse = 1 To items1.Count
            oHtml.Append("<tr>")

            oVerse = items1.Item(nVerse)
            oHtml.Append("<td>" & oVerse.Title & "</td>")
            If nParallel > 1 Then
                If nVerse <= items2.Count Then
                    oVerse = items2.Item(nVerse)
                    oHtml.Append("<td>" & oVerse.Title & "</td>")
                Else
                    oHtml.Append("<td>" & "&nbsp;" & "</td>")
                End If
            End If
            If nParallel > 2 Then
                If nVerse <= items3.Count Then
                    oVerse = items3.Item(nVerse)
                    oHtml.Append("<td>" & oVerse.Title & "</td>")
                Else
                    oHtml.Append("<td>" & "&nbsp;" & "</td>")
                End If
            End If
            If nParallel > 3 Then
                If nVerse <= items4.Count Then
                    oVerse = items4.Item(nVerse)
                    oHtml.Append("<td>" & oVerse.Title & "</td>")
                Else
                    oHtml.Append("<td>" & "&nbsp;" & "</td>")
                End If
            End If

            oHtml.Append("</tr>")
        Next
        oHtml.Append("</table>")

        ' ConvertStrongLinks takes the whole table HTML and the book id and returns a new
        ' StringBuilder, which replaces oHtml. Otherwise, <link> markers become small green
        ' superscripts.
        If g_bHasStrongs Then
            oHtml = ConvertStrongLinks(oHtml.ToString, g_nBookID)
        Else
            oHtml.Replace("<link>", "<sup><font color=""#009900"">")
            oHtml.Replace("</link>", "</font></sup>")
        End If
        ' These replacements also colour the <red> markers in the fallback messages built in the
        ' Catch blocks.
        oHtml.Replace("<red>", "<font color=""#ff0000"">")
        oHtml.Replace("</red>", "</font>")
        oHtml.Replace("<blue>", "<font color=""#0000ff"">")
        oHtml.Replace("</blue>", "</font>")

        Return (oHtml.ToString)
    End Function

    ''' <summary>
    ''' Parses a reference such as "Gen 3:15-17" into abbreviation "Gen", chapter "3", start "15"
    ''' and end "17". A single verse such as "Gen 3:15" uses 15 for both start and end. It then
    ''' returns the matching verses of the popup translation as HTML.
    ''' </summary>
    Public Function GetPopupReference(ByVal sReference As String, Optional ByVal bLinks As Boolean = True) As String
        Dim oHtml As StringBuilder
        Dim oCommand As SqlCeCommand
        Dim oConnection As SqlCeConnection
        Dim oReader As SqlCeDataReader
        Dim oParams(1) As Object

        Dim sAbbrev As String
        Dim sChapter As String
        Dim sStartVerse As String
        Dim sEndVerse As String
        Dim sDB As String

        Dim nPosition As Integer
        Dim nVerse As Integer

        oHtml = New StringBuilder(4096)

        ' The first three characters are the book abbreviation, and the chapter is read from
        ' position 5 onward, so a one-character separator is expected at position 4.
        sAbbrev = Mid(sReference, 1, 3)

        ' The chapter is the text between position 5 and the first colon. For "Gen 3:15", the
        ' colon is at 6, so Mid(…, 5, 1) gives "3".
        nPosition = InStr(5, sReference, ":")
        sChapter = Mid(sReference, 5, nPosition - 5)
        sStartVerse = Mid(sReference, nPosition + 1, sReference.Length - nPosition)

        nPosition = InStr(1, sStartVerse, "-")
        If nPosition > 0 Then
            sEndVerse = Mid(sStartVerse, nPosition + 1, sStartVerse.Length - nPosition)
            sStartVerse = Mid(sStartVerse, 1, nPosition - 1)
            ' An end part containing a colon, as in "Gen 3:15-4:2", spans chapters. The function
            ' then returns Nothing before g_sPopupReference is updated.
            If InStr(1, sEndVerse, ":") > 0 Then Exit Function
        Else
            sEndVerse = sStartVerse
        End If

        ' Stores only the start verse, for example "Gen 3:15". It is set even when no popup
        ' translation is chosen and the function then exits.
        g_sPopupReference = sAbbrev & " " & sChapter & ":" & sStartVerse
        If g_sPopupBibleKey.Length = 0 Then Exit Function

        With Bibles(g_sPopupBibleKey)
            ' The wait cursor is shown only past the key check above, and it is restored after the
            ' HTML is built.
            Cursor.Current = Cursors.WaitCursor
            sDB = "Persist Security Info=False;" & _
                 " Data Source=" & .Path & "; Password=" & .Password & ";"

            Try
RetryPopup:
                oConnection = New SqlCeConnection(sDB)
                oConnection.Open()

                ' The book id comes from the abbreviation and the chapter is converted to an
                ' integer, giving the same two-part key used in GetParallelText.
                oParams(0) = GetBookID(sAbbrev)
                oParams(1) = CInt(sChapter)

                oCommand = oConnection.CreateCommand()
                With oCommand
                    .CommandType = CommandType.TableDirect
                    .CommandText = "Bible"
                    .IndexName = "BookChapterVerseIndex"
                    .SetRange(DbRangeOptions.Default, oParams, oParams)
                End With

                oReader = oCommand.ExecuteReader
                oReader.Seek(DbSeekOptions.FirstEqual, oParams)

                Do While oReader.Read
                    nVerse = oReader("Verse")
                    ' The whole chapter is scanned, and only verses inside the inclusive start–end
                    ' range are kept. With 15–17, verses 15, 16 and 17 are appended and all others
                    ' are skipped.
                    If (CInt(sStartVerse) <= nVerse) And (CInt(sEndVerse) >= nVerse) Then
                        ' A <br> goes between verses, never before the first one.
                        If oHtml.Length > 0 Then oHtml.Append("<br>")

                        ' The ByVal parameter is reused as scratch space for the verse label; the
                        ' caller's string is unaffected.
                        sReference = "<font class=""verse"">" & CStr(nVerse) & "</font>&nbsp;&nbsp;"
                        oHtml.Append(sReference & "<font face=" & """")
                        Select Case .Language.ToUpper
                            Case "CHINESE"
                                oHtml.Append(g_sChineseFont)
                            Case "CYRILLIC"
                                oHtml.Append(g_sCyrillicFont)
                            Case "GREEK"
                                oHtml.Append(g_sGreekFont)
                            Case "HEBREW"
                                oHtml.Append(g_sHebrewFont)
                            Case "KOREAN"
                                oHtml.Append(g_sKoreanFont)
                            Case "THAI"
                                oHtml.Append(g_sThaiFont)
                            Case Else
                                oHtml.Append(g_sDefaultFont)
                        End Select
                        ' Here the closing quote follows the font name in one step, whereas
                        ' GetParallelText appends it inside each case.
                        oHtml.Append("""" & ">" & oReader("Scripture") & "</font>")
                    End If
                Loop
            Catch ex As Exception
                ' The retry clears the buffer so that verses already appended are not repeated on
                ' the second pass.
                If SqlCeExceptionTryAgain(ex) Then
                    If Not oReader Is Nothing Then oReader.Close()
                    If Not oConnection Is Nothing Then oConnection.Close()
                    oHtml.Remove(0, oHtml.Length)
                    'Try it again
                    GoTo RetryPopup
                ElseIf oHtml.Length = 0 Then
                    ' The fallback message goes straight into the buffer, using the book id from
                    ' the abbreviation with the same range mapping as GetParallelText.
                    Select Case GetBookID(sAbbrev)
                        Case 1 To 39
                            oHtml.Append("<b><red>This translation is a New Testament only.</red></b>")
                        Case 40 To 66
                            oHtml.Append("<b><red>This translation is an Old Testament only.</red></b>")
                        Case 67 To 73
                            oHtml.Append("<b><red>This translation does not contain the Apocrypha.</red></b>")
                    End Select
                End If
            Finally
                If Not oReader Is Nothing Then oReader.Close()
                If Not oConnection Is Nothing Then oConnection.Close()
            End Try

            If Not oCommand Is Nothing Then oCommand.Dispose()
            If Not oReader Is Nothing Then oReader.Dispose()
            If Not oConnection Is Nothing Then oConnection.Dispose()

            ' Strong's handling applies only when this translation has Strong's. Links are built
            ' only if the global g_bHasStrongs, which GetParallelText sets, is also True and
            ' bLinks is set; otherwise <link> becomes a green superscript. For other translations,
            ' <link> markers are left as they are.
            If .Strongs Then
                If g_bHasStrongs And bLinks Then
                    oHtml = ConvertStrongLinks(oHtml.ToString, GetBookID(sAbbrev))
                Else
                    oHtml.Replace("<link>", "<sup><font color=""#009900"">")
                    oHtml.Replace("</link>", "</font></sup>")
                End If
            End If
            oHtml.Replace("<red>", "<font color=""#ff0000"">")
            oHtml.Replace("</red>", "</font>")
            oHtml.Replace("<blue>", "<font color=""#0000ff"">")
            oHtml.Replace("</blue>", "</font>")

            ' The result is returned by assigning to the function name, so the cursor can be
            ' restored on the next line before the function ends.
            GetPopupReference = oHtml.ToString
            Cursor.Current = Cursors.Default
        End With
    End Function

End Module
