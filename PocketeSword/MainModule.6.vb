Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Text

Partial Module MainModule

#Region "Get..."

    ''' <summary>
    ''' Returns the commentary text for the specified entry
    ''' </summary>
    ''' <param name="nBookID">The ID number of the book</param>
    ''' <param name="nChapter">The Chapter number</param>
    ''' <param name="nVerse">THe verse number</param>
    ''' <returns>The commentary text</returns>
    Public Function GetCommentaryText(ByVal nBookID As Integer, ByVal nChapter As Integer, ByVal nVerse As Integer) As String

        ' sStartEndVerse stays Nothing unless a row covering the requested verse is found, and
        ' that Nothing test later decides whether a title heading is put in front of the comments.
        Dim sStartEndVerse As String
        Dim oReturn As New StringBuilder(4096)

        Dim nStartVerse As Integer
        Dim nEndVerse As Integer
        Dim sPath As String
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim oData As SqlCeDataReader = Nothing
        Dim oRange(1) As Object

        ' With no commentary selected the function leaves before setting its result, so it returns
        ' Nothing and the wait cursor is never shown.
        If g_sCommentaryKey.Length = 0 Then
            Exit Function
        End If

        Dim oCommentary As VolumeClass = Commentaries(g_sCommentaryKey)
        Cursor.Current = Cursors.WaitCursor

        sPath = oCommentary.Path
        sConnect = "Persist Security Info=False; Data Source=" & sPath & "; Password=" & oCommentary.Password & ";"
        Try
            ' The outer Do loop repeats the whole open, query and read sequence. Each pass ends
            ' either with Exit Do after success, or in the Catch, where SqlCeExceptionTryAgain
            ' decides whether another pass is made or the loop is left with whatever oReturn
            ' already holds.
            Do
                Try
                    oConn = New SqlCeConnection(sConnect)
                    oConn.Open()

                    ' oRange holds only book and chapter. It is passed as both start and end of an
                    ' inclusive range on BookChapterVerseIndex, so the TableDirect reader returns
                    ' every commentary row of that chapter, and the verse test is done row by row
                    ' below.
                    oRange(0) = nBookID
                    oRange(1) = nChapter
                    oCmd = oConn.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Commentary"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.InclusiveStart + DbRangeOptions.InclusiveEnd, oRange, oRange)
                    End With
                    oData = oCmd.ExecuteReader

                    ' Seek places the reader on the first row equal to the book and chapter key
                    ' before Read starts walking forward through the range.
                    oData.Seek(DbSeekOptions.FirstEqual, oRange)

                    ' The first row whose StartVerse..EndVerse span contains nVerse is used. For
                    ' example, a row spanning 5 to 8 with nVerse 6 matches and gives a title such
                    ' as "Book 3:5-8", while a row spanning 6 to 6 gives "Book 3:6".
                    Do While oData.Read
                        nStartVerse = oData("StartVerse")
                        nEndVerse = oData("EndVerse")

                        If nStartVerse <= nVerse And nEndVerse >= nVerse Then

                            If nStartVerse <> nEndVerse Then
                                sStartEndVerse = "<p class=""title"">" & GetBookTitle(nBookID) & " " & nChapter & ":" & nStartVerse & "-" & nEndVerse & "</p>"
                            Else
                                sStartEndVerse = "<p class=""title"">" & GetBookTitle(nBookID) & " " & nChapter & ":" & nStartVerse & "</p>"
                            End If
                            ' Only the comments of the first covering row are appended; Exit Do
                            ' here leaves just the inner While loop, not the retry loop.
                            oReturn.Append(oData("Comments"))
                            Exit Do

                        End If
                    Loop

                    ' The title is inserted at position 0 after the comments because the verse
                    ' span is only known once a matching row has been read. When nothing matched,
                    ' the result has neither title nor text.
                    If sStartEndVerse IsNot Nothing Then
                        oReturn.Insert(0, sStartEndVerse)
                    End If
                    Exit Do
                Catch oEx As Exception
                    ' A non-retryable error ends the loop. For a retryable one the reader and
                    ' connection are closed so the next pass opens fresh ones.
                    If Not SqlCeExceptionTryAgain(oEx) Then Exit Do
                    If oData IsNot Nothing Then oData.Close()
                    If oConn IsNot Nothing Then oConn.Close()
                End Try

            Loop
        Finally
            ' The Finally block closes the reader and connection on every way out of the loop,
            ' including a non-retryable error, before they are disposed below.
            If oData IsNot Nothing Then
                oData.Close()
            End If

            If oConn IsNot Nothing Then
                oConn.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oData IsNot Nothing Then
            oData.Dispose()
        End If
        If oConn IsNot Nothing Then
            oConn.Dispose()
        End If

        ' After the database work, the stored pseudo-tags are turned into HTML.
        ' ConvertReferenceLinks returns a new builder that replaces oReturn, and each language tag
        ' becomes a font element using the configured face; for example, <greek>logos</greek>
        ' becomes a font with face g_sGreekFont and class greek around logos.
        oReturn = ConvertReferenceLinks(oReturn.ToString)
        oReturn.Replace("<greek>", "<font face=""" & g_sGreekFont & """" & " class=" & """" & "greek" & """" & ">")
        oReturn.Replace("</greek>", "</font>")

        ' ConvertHebrewWords is only called when a <hebrew> tag is present, and it runs while
        ' those tags are still in the text, before they are replaced with font elements.
        If InStr(oReturn.ToString, "<hebrew>") > 0 Then
            oReturn = ConvertHebrewWords(oReturn.ToString)
            oReturn.Replace("<hebrew>", "<font face=""" & g_sHebrewFont & """" & " class=" & """" & "hebrew" & """" & ">")
            oReturn.Replace("</hebrew>", "</font>")
        End If

        oReturn.Replace("<latin>", "<font face=""" & g_sLatinFont & """" & " class=" & """" & "latin" & """" & ">")
        oReturn.Replace("</latin>", "</font>")

        oReturn.Replace("<red>", "<font color=""#ff0000"">")
        oReturn.Replace("</red>", "</font>")
        oReturn.Replace("<blue>", "<font color=""#0000ff"">")
        oReturn.Replace("</blue>", "</font>")

        GetCommentaryText = oReturn.ToString
        ' The cursor is reset only on this path; the early exit above never changed it.
        Cursor.Current = Cursors.Default

    End Function
    ''' <summary>
    ''' Returns the compare text
    ''' </summary>
    ''' <returns>The compare text</returns>
    Public Function GetCompareText() As String

        ' The result starts as an empty string rather than Nothing, and is overwritten at the end
        ' in every case.
        GetCompareText = ""

        Dim oReturn As New StringBuilder(4096)
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim sSQL As String
        Dim sxml As String
        Dim sLanguage As String
        Dim sBookTitle As String
        Dim nLength As Integer

        ' Each Bible flagged for comparison adds one paragraph, holding its abbreviation in
        ' parentheses and then the verse at g_nBookID, g_nChapter and g_nVerse in a font chosen by
        ' the Bible's language.
        For Each oBible As VolumeClass In Bibles

            If oBible.Compare Then
                sConnect = "Persist Security Info=False; Data Source=" & oBible.Path & "; Password=" & oBible.Password & ";"
                ' nLength records the builder length before this Bible's output, so a failed
                ' attempt can be cut back to it in the Catch and a retry does not leave a
                ' half-written paragraph behind.
                nLength = oReturn.Length
                Try
                    Do
                        Try
                            oConn = New SqlCeConnection(sConnect)
                            oConn.Open()
                            sSQL = "SELECT Scripture FROM Bible WHERE Book = @Book AND Chapter = @Chapter AND Verse = @Verse"
                            oCmd = New SqlCeCommand(sSQL, oConn)
                            oCmd.Parameters.AddWithValue("@Book", g_nBookID)
                            oCmd.Parameters.AddWithValue("@Chapter", g_nChapter)
                            oCmd.Parameters.AddWithValue("@Verse", g_nVerse)

                            oReturn.Append("<p><font class=""verse"">" & "(" & oBible.Abbreviation & ")" & "</font>" & "&nbsp;&nbsp;")

                            oReturn.Append(sxml & "<font face=" & """")
                            ' The language is upper-cased before matching, so "Greek" and "GREEK"
                            ' both pick g_sGreekFont, and any language not listed gets
                            ' g_sDefaultFont.
                            sLanguage = oBible.Language.ToUpper
                            Select Case sLanguage
                                Case "CHINESE"
                                    oReturn.Append(g_sChineseFont)
                                Case "CYRILLIC"
                                    oReturn.Append(g_sCyrillicFont)
                                Case "GREEK"
                                    oReturn.Append(g_sGreekFont)
                                Case "HEBREW"
                                    oReturn.Append(g_sHebrewFont)
                                Case "KOREAN"
                                    oReturn.Append(g_sKoreanFont)
                                Case "THAI"
                                    oReturn.Append(g_sThaiFont)
                                Case Else
                                    oReturn.Append(g_sDefaultFont)
                            End Select
                            ' If the verse does not exist in this Bible, ExecuteScalar yields
                            ' Nothing, which concatenates as an empty string, so the paragraph
                            ' still appears with only the abbreviation.
                            oReturn.Append("""" & ">" & oCmd.ExecuteScalar & "</font></p>")
                            Exit Do
                        Catch oEx As Exception
                            ' On a retryable error the connection is closed and this Bible's
                            ' partial output is removed before the next pass.
                            If Not SqlCeExceptionTryAgain(oEx) Then Exit Do
                            If oConn IsNot Nothing Then oConn.Close()
                            oReturn.Length = nLength
                        End Try

                    Loop
                Finally
                    ' The connection is closed after each Bible, so only one database is open at a
                    ' time while looping.
                    If oConn IsNot Nothing Then
                        oConn.Close()
                    End If
                End Try

            End If

        Next
        If oCmd IsNot Nothing Then
            oCmd.Dispose()

        End If


        If oConn IsNot Nothing Then
            oConn.Dispose()

        End If

        ' An empty builder means no Bible produced any output, and the message below tells the
        ' user to pick Bibles to compare. Otherwise a title for the current verse is put in front.
        If oReturn.Length > 0 Then
            sBookTitle = "<p class=""title"">" & GetBookTitle(g_nBookID) & " " & g_nChapter & ":" & g_nVerse & "</p>"
            oReturn.Insert(0, sBookTitle)
            ' When g_bHasStrongs is set, ConvertStrongLinks turns the <link> tags into Strong's
            ' links for the current book; otherwise each <link> is shown as green superscript
            ' text.
            If g_bHasStrongs Then
                oReturn = ConvertStrongLinks(oReturn.ToString, g_nBookID)
            Else
                oReturn.Replace("<link>", "<sup><font color=""#009900"">")
                oReturn.Replace("</link>", "</font></sup>")
            End If

            ' Unlike the commentary, devotional and dictionary methods, Hebrew words are converted
            ' here without first checking for a <hebrew> tag.
            oReturn = ConvertHebrewWords(oReturn.ToString)
            oReturn.Replace("<red>", "<font color=""#ff0000"">")
            oReturn.Replace("</red>", "</font>")
            oReturn.Replace("<blue>", "<font color=""#0000ff"">")
            oReturn.Replace("</blue>", "</font>")

        Else
            oReturn.Append("<b><font color=""#ff0000"">No Bibles have been selected to compare. Select ""View, Compare Options"" from the menu to select some Bibles to compare.</font></b>")
        End If

        GetCompareText = oReturn.ToString

    End Function
    ''' <summary>
    ''' Returns the devotional text for today
    ''' </summary>
    ''' <returns>The devotional text</returns>
    Public Function GetDevotionalText(ByVal dateToday As Date) As String

        Dim oReturn As New StringBuilder(4096)
        Dim sPath As String
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim oData As SqlCeDataReader = Nothing
        Dim oRange(1) As Object
        ' With no devotional selected the function returns Nothing without touching the cursor.
        If g_sDevotionalKey.Length = 0 Then
            Exit Function
        End If

        Dim oDevotional As VolumeClass = Devotionals(g_sDevotionalKey)
        Cursor.Current = Cursors.WaitCursor

        sPath = oDevotional.Path
        sConnect = "Persist Security Info=False; Data Source=" & sPath & "; Password=" & oDevotional.Password & ";"
        Try
            Do
                Try
                    oConn = New SqlCeConnection(sConnect)
                    oConn.Open()

                    ' The key is month and day only, so the year of dateToday is ignored and the
                    ' same devotion is shown on that date every year. For example, 25 December
                    ' gives the range (12, 25) on MonthDayIndex.
                    oRange(0) = dateToday.Month
                    oRange(1) = dateToday.Day
                    oCmd = oConn.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Devotional"
                        .IndexName = "MonthDayIndex"
                        .SetRange(DbRangeOptions.InclusiveStart + DbRangeOptions.InclusiveEnd, oRange, oRange)
                    End With
                    oData = oCmd.ExecuteReader

                    oData.Seek(DbSeekOptions.FirstEqual, oRange)

                    ' Only the first row for the date is used. The title is the date formatted
                    ' "MMMM d", for example "December 25" under an English culture.
                    If oData.Read Then
                        oReturn.Append("<p class=""title"">" & dateToday.ToString("MMMM d") & "</p>")
                        oReturn.Append(oData("Devotion"))
                    End If


                    Exit Do
                Catch oEx As Exception
                    ' Retry handling is the same as in GetCommentaryText: give up on a
                    ' non-retryable error, otherwise close the reader and connection and loop
                    ' again.
                    If Not SqlCeExceptionTryAgain(oEx) Then Exit Do
                    If oData IsNot Nothing Then oData.Close()
                    If oConn IsNot Nothing Then oConn.Close()
                End Try

            Loop
        Finally
            If oData IsNot Nothing Then
                oData.Close()
            End If

            If oConn IsNot Nothing Then
                oConn.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If

        If oData IsNot Nothing Then
            oData.Dispose()
        End If
        If oConn IsNot Nothing Then
            oConn.Dispose()
        End If

        ' The post-processing follows the same order as in GetCommentaryText: references first,
        ' then Greek, Hebrew only when tagged, Latin, and the two colours.
        oReturn = ConvertReferenceLinks(oReturn.ToString)
        oReturn.Replace("<greek>", "<font face=""" & g_sGreekFont & """" & " class=" & """" & "greek" & """" & ">")
        oReturn.Replace("</greek>", "</font>")

        If InStr(oReturn.ToString, "<hebrew>") > 0 Then
            oReturn = ConvertHebrewWords(oReturn.ToString)
            oReturn.Replace("<hebrew>", "<font face=""" & g_sHebrewFont & """" & " class=" & """" & "hebrew" & """" & ">")
            oReturn.Replace("</hebrew>", "</font>")
        End If

        oReturn.Replace("<latin>", "<font face=""" & g_sLatinFont & """" & " class=" & """" & "latin" & """" & ">")
        oReturn.Replace("</latin>", "</font>")

        oReturn.Replace("<red>", "<font color=""#ff0000"">")
        oReturn.Replace("</red>", "</font>")
        oReturn.Replace("<blue>", "<font color=""#0000ff"">")
        oReturn.Replace("</blue>", "</font>")

        GetDevotionalText = oReturn.ToString
        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Returns the dictionary information
    ''' </summary>
    ''' <returns>The dictionary information</returns>
    Public Function GetDictionaryInformation() As String

        Dim oReturn As New StringBuilder(4096)
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim oData As SqlCeDataReader = Nothing
        ' Returns Nothing when no dictionary is selected.
        If g_sDictionaryKey.Length = 0 Then
            Exit Function
        End If

        Dim oDictionary As VolumeClass = Dictionaries(g_sDictionaryKey)
        ' The description heading is appended before the database is opened, so even a failed read
        ' returns the heading.
        oReturn.Append("<p class=""title"">" & oDictionary.Description & "</p>")

        sConnect = "Persist Security Info=False; Data Source=" & oDictionary.Path & "; Password=" & oDictionary.Password & ";"
        Try
            Do
                Try
                    oConn = New SqlCeConnection(sConnect)
                    oConn.Open()

                    ' Only the first row of the Details table is read, through
                    ' CommandBehavior.SingleRow, and its Comments are returned as stored, with no
                    ' markup conversion afterward.
                    oCmd = New SqlCeCommand("SELECT Comments FROM Details", oConn)
                    oData = oCmd.ExecuteReader(CommandBehavior.SingleRow)

                    If oData.Read Then
                        oReturn.Append(oData("Comments"))
                    End If

                    Exit Do
                Catch oEx As Exception
                    ' Unlike the other lookups, a non-retryable error here is reported to the user
                    ' in a message box naming the module file before the loop is left.
                    If Not SqlCeExceptionTryAgain(oEx) Then
                        MessageBox.Show("Error opening dictionary module '" & oDictionary.Path & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Do
                    End If
                    If oData IsNot Nothing Then oData.Close()
                    If oConn IsNot Nothing Then oConn.Close()
                End Try

            Loop
        Finally
            If oData IsNot Nothing Then
                oData.Close()
            End If

            If oConn IsNot Nothing Then
                oConn.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If

        If oData IsNot Nothing Then
            oData.Dispose()
        End If

        If oConn IsNot Nothing Then
            oConn.Dispose()
        End If

        GetDictionaryInformation = oReturn.ToString

    End Function
    ''' <summary>
    ''' Returns the dictionary text for the specified word
    ''' </summary>
    ''' <param name="sTopic">The word to look up</param>
    ''' <returns>The needed dictionary definition</returns>
    Public Function GetDictionaryText(ByVal sTopic As String) As String

        Dim oReturn As New StringBuilder(4096)
        Dim sPath As String
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim oData As SqlCeDataReader = Nothing
        Dim oRange(0) As Object
        ' Returns Nothing when no dictionary is selected, before the wait cursor is set.
        If g_sDictionaryKey.Length = 0 Then
            Exit Function
        End If

        Dim oDictionary As VolumeClass = Dictionaries(g_sDictionaryKey)
        Cursor.Current = Cursors.WaitCursor

        sPath = oDictionary.Path
        sConnect = "Persist Security Info=False; Data Source=" & sPath & "; Password=" & oDictionary.Password & ";"
        Try
            Do
                Try
                    oConn = New SqlCeConnection(sConnect)
                    oConn.Open()

                    ' The single-value key sTopic is used as both ends of an inclusive range on
                    ' TopicIndex, so only rows whose topic equals it are read, and only the first
                    ' is used.
                    oRange(0) = sTopic
                    oCmd = oConn.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Dictionary"
                        .IndexName = "TopicIndex"
                        .SetRange(DbRangeOptions.InclusiveStart + DbRangeOptions.InclusiveEnd, oRange, oRange)
                    End With
                    oData = oCmd.ExecuteReader

                    oData.Seek(DbSeekOptions.FirstEqual, oRange)

                    If oData.Read Then

                        ' The heading shows g_sCurrentWord, not sTopic, so the caller is expected
                        ' to keep the two consistent.
                        oReturn.Append("<p class=""title"">" & g_sCurrentWord & "</p>")
                        oReturn.Append(oData("Definition"))
                    End If


                    Exit Do
                Catch oEx As Exception
                    If Not SqlCeExceptionTryAgain(oEx) Then Exit Do
                    If oData IsNot Nothing Then oData.Close()
                    If oConn IsNot Nothing Then oConn.Close()
                End Try

            Loop
        Finally
            If oData IsNot Nothing Then
                oData.Close()
            End If

            If oConn IsNot Nothing Then
                oConn.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oData IsNot Nothing Then
            oData.Dispose()
        End If

        If oConn IsNot Nothing Then
            oConn.Dispose()
        End If

        ' The same tag conversion as for commentaries and devotionals is applied to the
        ' definition.
        oReturn = ConvertReferenceLinks(oReturn.ToString)
        oReturn.Replace("<greek>", "<font face=""" & g_sGreekFont & """" & " class=" & """" & "greek" & """" & ">")
        oReturn.Replace("</greek>", "</font>")

        If InStr(oReturn.ToString, "<hebrew>") > 0 Then
            oReturn = ConvertHebrewWords(oReturn.ToString)
            oReturn.Replace("<hebrew>", "<font face=""" & g_sHebrewFont & """" & " class=" & """" & "hebrew" & """" & ">")
            oReturn.Replace("</hebrew>", "</font>")
        End If

        oReturn.Replace("<latin>", "<font face=""" & g_sLatinFont & """" & " class=" & """" & "latin" & """" & ">")
        oReturn.Replace("</latin>", "</font>")

        oReturn.Replace("<red>", "<font color=""#ff0000"">")
        oReturn.Replace("</red>", "</font>")
        oReturn.Replace("<blue>", "<font color=""#0000ff"">")
        oReturn.Replace("</blue>", "</font>")

        GetDictionaryText = oReturn.ToString
        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Returns the text for the given memory verse
    ''' </summary>
    ''' <param name="sReference">The reference to get</param>
    ''' <param name="sTranslation">The translation to use</param>
    ''' <returns>The returned text</returns>
    Public Function GetMemoryText(ByVal sReference As String, ByVal sTranslation As String) As String

        Dim oReturn As New StringBuilder(4096)
        Dim sPath As String
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim oData As SqlCeDataReader = Nothing
        Dim oRange(1) As Object
        Dim nVerse As Integer

        Dim nPosition As Integer
        Dim sAbbrev As String
        Dim sChapter As String
        Dim sVerseNumbers As String
        Dim sFinalVerse As String


        ' The reference is parsed by fixed positions: characters 1 to 3 are the book abbreviation,
        ' character 4 is skipped, and the chapter runs from character 5 up to the first colon. For
        ' example, "Joh 3:16-18" gives sAbbrev "Joh", chapter "3", a first verse of "16" and
        ' sFinalVerse "18".
        sAbbrev = Mid(sReference, 1, 3)


        nPosition = InStr(5, sReference, ":")
        sChapter = Mid(sReference, 5, nPosition - 5)
        sVerseNumbers = Mid(sReference, nPosition + 1, sReference.Length - nPosition)
        nPosition = InStr(1, sVerseNumbers, "-")

        If nPosition > 0 Then
            sFinalVerse = Mid(sVerseNumbers, nPosition + 1, sVerseNumbers.Length - nPosition)
            sVerseNumbers = Mid(sVerseNumbers, 1, nPosition - 1)
            ' A colon after the dash means the range runs into another chapter, as in "Joh
            ' 3:35-4:2", and the function then returns Nothing.
            If InStr(1, sFinalVerse, ":") > 0 Then
                Exit Function

            End If
        Else
            ' A single verse such as "Joh 3:16" uses the same number as both first and last verse.
            sFinalVerse = sVerseNumbers
        End If

        ' An empty translation key returns Nothing, before any Bible lookup or cursor change.
        If sTranslation.Length = 0 Then
            Exit Function
        End If

        Dim oBible As VolumeClass = Bibles(sTranslation)
        Cursor.Current = Cursors.WaitCursor

        sPath = oBible.Path
        sConnect = "Persist Security Info=False; Data Source=" & sPath & "; Password=" & oBible.Password & ";"
        Try
            Do
                Try
                    oConn = New SqlCeConnection(sConnect)
                    oConn.Open()

                    ' GetBookID turns the abbreviation into the book number, and together with the
                    ' chapter it forms an exact book-and-chapter range on BookChapterVerseIndex.
                    oRange(0) = GetBookID(sAbbrev)
                    oRange(1) = CInt(sChapter)
                    oCmd = oConn.CreateCommand
                    With oCmd
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.InclusiveStart + DbRangeOptions.InclusiveEnd, oRange, oRange)
                    End With
                    oData = oCmd.ExecuteReader

                    oData.Seek(DbSeekOptions.FirstEqual, oRange)

                    ' Every verse of the chapter is read, but only those between the first and
                    ' last verse numbers are kept. Each is followed by a space, so the result ends
                    ' with one. For "16-18", verses 16, 17 and 18 are joined.
                    Do While oData.Read
                        nVerse = oData("Verse")
                        'part of verse
                        If CInt(sVerseNumbers) <= nVerse And CInt(sFinalVerse) >= nVerse Then
                            oReturn.Append(oData("Scripture") & " ")
                        End If

                    Loop
                    Exit Do
                Catch oEx As Exception
                    If Not SqlCeExceptionTryAgain(oEx) Then Exit Do
                    If oData IsNot Nothing Then oData.Close()
                    If oConn IsNot Nothing Then oConn.Close()
                    ' The builder is emptied before a retry, because verses appended before the
                    ' failure would otherwise appear twice.
                    oReturn.Remove(0, oReturn.Length)
                End Try

            Loop
        Finally
            If oData IsNot Nothing Then
                oData.Close()
            End If

            If oConn IsNot Nothing Then
                oConn.Close()
            End If
        End Try
        If oCmd IsNot Nothing Then
            oCmd.Dispose()
        End If
        If oData IsNot Nothing Then
            oData.Dispose()
        End If

        If oConn IsNot Nothing Then
            oConn.Dispose()
        End If

        GetMemoryText = oReturn.ToString
        Cursor.Current = Cursors.Default

    End Function
    ''' <summary>
    ''' Returns the specified verse for memorization
    ''' </summary>
    ''' <param name="nID">The ID number to get</param>
    ''' <returns>The needed verse</returns>
    Public Function GetMemoryVerse(ByVal nID As Integer) As MemoryClass

        ' Nothing is returned when no memory file is set, the file is missing, no row has this ID,
        ' or a non-retryable error occurs.
        GetMemoryVerse = Nothing

        If g_sMemoryFilename.Length = 0 Then Exit Function
        If File.Exists(g_sMemoryFilename) = False Then Exit Function

        Dim sPath As String
        Dim sConnect As String
        Dim oConn As SqlCeConnection = Nothing
        Dim oCmd As SqlCeCommand = Nothing
        Dim oData As SqlCeDataReader = Nothing
        Dim oMemoryVerse As MemoryClass
        sPath = g_sMemoryFilename
        ' Unlike the volume databases, the memory file is opened without a password.
        sConnect = "Persist Security Info=False; Data Source=" & sPath & ""
        Try
            Do
                Try
                    oConn = New SqlCeConnection(sConnect)
                    oConn.Open()
                    Dim sSQL As String
                    sSQL = "SELECT * FROM Memorize WHERE ID = @ID"
                    oCmd = New SqlCeCommand(sSQL, oConn)
                    oCmd.Parameters.AddWithValue("@ID", nID)
                    ' At most one row is read. Each of its columns is copied into a new
                    ' MemoryClass, and the result is assigned only when a row was found.
                    oData = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                    If oData.Read Then
                        oMemoryVerse = New MemoryClass
                        oMemoryVerse.ID = oData("ID")
                        oMemoryVerse.Reference = oData("Reference")
                        oMemoryVerse.Translation = oData("Translation")
                        oMemoryVerse.Category = oData("Category")
                        oMemoryVerse.Start = oData("Start")
                        oMemoryVerse.Frequency = oData("Frequency")
                        GetMemoryVerse = oMemoryVerse

                    End If
                    Exit Do
                Catch oEx As Exception
                    ' Retry handling matches the other lookups. A failure after the result is
                    ' assigned still leaves that object as the return value.
                    If Not SqlCeExceptionTryAgain(oEx) Then Exit Do
                    If oData IsNot Nothing Then oData.Close()
                    If oConn IsNot Nothing Then oConn.Close()
                End Try


            Loop
        Finally
            If oData IsNot Nothing Then
                oData.Close()
            End If
            If oConn IsNot Nothing Then
                oConn.Close()
            End If
        End Try
        ' The command, reader and connection are disposed after the Finally block has closed them.
        If oCmd IsNot Nothing Then
            oCmd.Dispose()

        End If
        If oData IsNot Nothing Then
            oData.Dispose()
        End If

        If oConn IsNot Nothing Then
            oConn.Dispose()

        End If

    End Function
#End Region

End Module
