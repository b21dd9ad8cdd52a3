Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Data.SqlServerCe

Partial Module MainModule

    ' Settings Keys

    ' Volume related variables

    ' Current parameters

    Public Function GetPopupStrong(ByVal sTopic As String, Optional ByVal bLinks As Boolean = True) As String

        ' Looks up one topic in the Strong's popup dictionary and returns its definition as HTML.
        ' The row comes from a direct index seek, retried while the database file reports busy.
        ' Reference links (or underscores), Greek, Hebrew and Latin tags are then rewritten into
        ' font markup built from the configured font globals. A topic that is not found, or an
        ' error that is not retried, leaves the text empty, but the tag rewriting still runs on
        ' it.
        Dim sConnectionString As String
        Dim oConnection As SqlCeConnection
        Dim oCommand As SqlCeCommand
        Dim oReader As SqlCeDataReader
        Dim sb As System.Text.StringBuilder
        ' One-element key array used both as the range bounds and as the seek key for the
        ' single-column TopicIndex.
        Dim args(0) As Object
        Dim oVolume As VolumeClass
        Dim ex As Exception

        sb = New System.Text.StringBuilder(4096)

        ' The dictionary chosen by the "Strong Popup" setting. Its Path and Password form the
        ' connection string below.
        oVolume = Dictionaries(g_sPopupStrongKey)

        Cursor.Current = Cursors.WaitCursor

        sConnectionString = "Persist Security Info=False; Data Source=" & oVolume.Path & "; Password=" & oVolume.Password & ";"

        Try
            ' Each pass opens a fresh connection. The loop ends on a successful read, or on any
            ' exception that SqlCeExceptionTryAgain declines: a non-busy error, or a busy error
            ' once its repeat counter gives up.
            Do
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    args(0) = sTopic

                    oCommand = oConnection.CreateCommand()
                    With oCommand
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Dictionary"
                        .IndexName = "TopicIndex"
                        ' Giving the same key as start and end, both inclusive, limits the reader
                        ' to rows whose topic equals sTopic.
                        .SetRange(DbRangeOptions.InclusiveStart Or DbRangeOptions.InclusiveEnd, args, args)
                    End With

                    oReader = oCommand.ExecuteReader

                    ' FirstEqual positions on the first matching row and only that Definition is
                    ' appended, so duplicate topics yield just the first one.
                    oReader.Seek(DbSeekOptions.FirstEqual, args)
                    If oReader.Read Then
                        sb.Append(oReader.Item("Definition"))
                    End If
                    Exit Do
                Catch ex
                    If SqlCeExceptionTryAgain(ex) Then
                        ' Closing here lets the next pass open new objects. The variables keep
                        ' pointing at the closed ones until they are replaced.
                        If oReader IsNot Nothing Then oReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        ' Loop back up and try again
                    Else
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            ' Runs after the loop whether it ended normally or by Exit Do, so the last reader and
            ' connection are closed before the Dispose calls below release them.
            If oReader IsNot Nothing Then
                oReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCommand IsNot Nothing Then
            oCommand.Dispose()
        End If
        If oReader IsNot Nothing Then
            oReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If

        ' Without links, underscores become non-breaking spaces. With links, ConvertReferenceLinks
        ' builds a new StringBuilder from the text, and it replaces sb.
        If Not bLinks Then
            sb.Replace("_", "&nbsp;")
        Else
            sb = ConvertReferenceLinks(sb.ToString)
        End If

        ' For example, "<greek>x</greek>" becomes a font element whose face is g_sGreekFont and
        ' whose class is "greek", closed by "</font>".
        sb.Replace("<greek>", "<font face=""" & g_sGreekFont & """" & " class=" & """" & "greek" & """" & ">")
        sb.Replace("</greek>", "</font>")

        ' ConvertHebrewWords is called only when a hebrew tag is present. It runs before the tags
        ' are swapped for font markup, so it still sees the original tags.
        If InStr(sb.ToString, "<hebrew>") > 0 Then
            sb = ConvertHebrewWords(sb.ToString)

            sb.Replace("<hebrew>", "<font face=""" & g_sHebrewFont & """" & " class=" & """" & "hebrew" & """" & ">")
            sb.Replace("</hebrew>", "</font>")

        End If


        sb.Replace("<latin>", "<font face=""" & g_sLatinFont & """" & " class=" & """" & "latin" & """" & ">")
        sb.Replace("</latin>", "</font>")

        GetPopupStrong = sb.ToString()

        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Builds the HTML for a whole chapter of the reading-plan Bible: each verse is a verse number
    ''' plus its text, in a font picked by the module's language, and a title line goes on top.
    ''' Returns Nothing when no reading Bible is set.
    ''' </summary>
    Public Function GetReadingPlanText(ByVal nBookID As Integer, ByVal nChapter As Integer) As String

        Dim sConnectionString As String
        Dim oConnection As SqlCeConnection
        Dim oCommand As SqlCeCommand
        Dim oReader As SqlCeDataReader
        Dim nVerse As Integer
        Dim sb As System.Text.StringBuilder
        ' Two-part key (book ID, chapter) that matches the leading columns of
        ' BookChapterVerseIndex, so the range covers every verse of the chapter.
        Dim args(1) As Object
        Dim sScripture As String
        Dim oVolume As VolumeClass
        Dim ex As Exception

        sb = New System.Text.StringBuilder(4096)

        If g_sReadingBibleKey.Length = 0 Then
            Exit Function
        End If

        oVolume = Bibles(g_sReadingBibleKey)

        sConnectionString = "Persist Security Info=False; Data Source=" & oVolume.Path & "; Password=" & oVolume.Password & ";"

        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    args(0) = nBookID
                    args(1) = nChapter

                    oCommand = oConnection.CreateCommand()
                    With oCommand
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.InclusiveStart Or DbRangeOptions.InclusiveEnd, args, args)
                    End With

                    oReader = oCommand.ExecuteReader

                    oReader.Seek(DbSeekOptions.FirstEqual, args)
                    Do While oReader.Read
                        If sb.Length > 0 Then
                            sb.Append("<br>")
                        End If
                        ' Still set after the loop, where it holds the last verse number read and
                        ' becomes the end of the title's range.
                        nVerse = oReader.Item("Verse")
                        sScripture = "<font class=""verse"">" & nVerse & "</font>" & "&nbsp;&nbsp;"
                        sb.Append(sScripture & "<font face=" & """")
                        ' The comparison uses the upper-cased language, so "greek" and "Greek"
                        ' both pick g_sGreekFont. An unlisted language uses g_sDefaultFont.
                        Select Case oVolume.Language.ToUpper
                            Case "CHINESE"
                                sb.Append(g_sChineseFont)
                            Case "CYRILLIC"
                                sb.Append(g_sCyrillicFont)
                            Case "GREEK"
                                sb.Append(g_sGreekFont)
                            Case "HEBREW"
                                sb.Append(g_sHebrewFont)
                            Case "KOREAN"
                                sb.Append(g_sKoreanFont)
                            Case "THAI"
                                sb.Append(g_sThaiFont)
                            Case Else
                                sb.Append(g_sDefaultFont)
                        End Select
                        sb.Append("""" & ">" & oReader.Item("Scripture") & "</font>")
                    Loop

                    If sb.Length > 0 Then
                        ' The title assumes the chapter starts at verse 1. For chapter 3 whose
                        ' last row is verse 36, it gives "<book title> 3:1-36". It is inserted at
                        ' position 0 so that it comes before the verses, and only when at least
                        ' one verse was read.
                        sScripture = "<p class=""title"">" & GetBookTitle(nBookID) + " " + CStr(nChapter) + ":1-" + CStr(nVerse) + "</p>"
                        sb.Insert(0, sScripture)
                    End If

                    Exit Do
                Catch ex
                    If SqlCeExceptionTryAgain(ex) Then
                        If oReader IsNot Nothing Then oReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        ' Verses appended before the failure are discarded so that the retry does
                        ' not duplicate them.
                        sb.Remove(0, sb.Length)
                        ' Loop back up and try again
                    Else
                        ' When nothing was read, a notice is chosen by book ID range: 1 to 39
                        ' gives the New-Testament-only notice, 40 to 66 the Old-Testament-only
                        ' notice, and 67 to 73 the no-Apocrypha notice. Any other ID leaves the
                        ' text empty.
                        If sb.Length = 0 Then
                            Select Case nBookID
                                Case 1 To 39
                                    sb.Append("<b><red>This translation is a New Testament only.</red></b><br>")
                                Case 40 To 66
                                    sb.Append("<b><red>This translation is an Old Testament only.</red></b><br>")
                                Case 67 To 73
                                    sb.Append("<b><red>This translation does not contain the Apocrypha.</red></b><br>")
                            End Select
                        End If
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oReader IsNot Nothing Then
                oReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCommand IsNot Nothing Then
            oCommand.Dispose()
        End If
        If oReader IsNot Nothing Then
            oReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If

        ' Strong's markup is processed only for modules that carry it. With g_bHasStrongs set,
        ' links go through ConvertStrongLinks; otherwise each link is shown as a green
        ' superscript.
        If oVolume.Strongs Then
            If g_bHasStrongs Then
                sb = ConvertStrongLinks(sb.ToString, nBookID)
            Else
                sb.Replace("<link>", "<sup><font color=" & """" & "#009900" & """" & ">")
                sb.Replace("</link>", "</font></sup>")
            End If
        End If

        ' This colour pass runs last, so the red markup in the notices above is converted too.
        sb.Replace("<red>", "<font color=" & """" & "#ff0000" & """" & ">")
        sb.Replace("</red>", "</font>")
        sb.Replace("<blue>", "<font color=" & """" & "#0000ff" & """" & ">")
        sb.Replace("</blue>", "</font>")

        GetReadingPlanText = sb.ToString()
    End Function

    ''' <summary>
    ''' Returns the reference for verse 1 of the chapter after the current one. The book order comes
    ''' from the compare translation in Compare mode, the first parallel Bible in Parallel mode, and
    ''' the current Bible otherwise. Returns Nothing when no Bible is selected, and On Error Resume
    ''' Next passes over errors.
    ''' </summary>
    Public Function GotoNextChapter() As String
        On Error Resume Next

        Dim oBook As BookClass
        Dim nID As Integer
        Dim oVolume As VolumeClass

        If g_sBibleKey.Length = 0 Then
            Exit Function
        End If

        If g_sBibleKey = "Compare" Then
            oVolume = Bibles(g_sTranslation)
        ElseIf g_sBibleKey = "Parallel" Then
            oVolume = Bibles(g_sParallel1)
        Else
            oVolume = Bibles(g_sBibleKey)
        End If
        ' Books is indexed by integer from 0 here, so the current book is at index ID - 1 and the
        ' book after it is at index ID.
        oBook = Books(g_nBookID - 1)
        ' The reference moves to another book only from the last chapter. Otherwise the chapter is
        ' incremented, so chapter 4 gives "<abbreviation> 5:1".
        If g_nChapter = oBook.Chapters Then
            If oVolume.Apocrypha Then
                ' With the Apocrypha the books are not read in ID order; each listed ID jumps to
                ' its successor in the interleaved sequence, so ID 16 goes to "Tob" and ID 67 to
                ' "Jdt". After ID 73 the order wraps to "Mat" if the volume has the New Testament,
                ' otherwise to "Gen".
                Select Case oBook.ID
                    Case 16
                        oBook = Books("Tob")
                    Case 22
                        oBook = Books("Wis")
                    Case 25
                        oBook = Books("Bar")
                    Case 39
                        oBook = Books("1Ma")
                    Case 66
                        oBook = Books("Gen")
                    Case 67
                        oBook = Books("Jdt")
                    Case 68
                        oBook = Books("Est")
                    Case 69
                        oBook = Books("Sir")
                    Case 70
                        oBook = Books("Isa")
                    Case 71
                        oBook = Books("Eze")
                    Case 72
                        oBook = Books("2Ma")
                    Case 73
                        If oVolume.NT Then
                            oBook = Books("Mat")
                        Else
                            oBook = Books("Gen")
                        End If
                    Case Else
                        oBook = Books(oBook.ID)
                End Select
            Else
                ' Without the Apocrypha, book 39 continues into "Mat" only if the volume has the
                ' New Testament, and book 66 wraps to "Gen" only if it has the Old Testament. A
                ' one-testament volume therefore stays inside its testament.
                If oBook.ID = 39 Then
                    If oVolume.NT Then
                        oBook = Books("Mat")
                    Else
                        oBook = Books("Gen")
                    End If
                ElseIf oBook.ID = 66 Then
                    If oVolume.OT Then
                        oBook = Books("Gen")
                    Else
                        oBook = Books("Mat")
                    End If
                Else
                    oBook = Books(oBook.ID)
                End If
            End If
            GotoNextChapter = oBook.Abbreviation + " 1:1"
        Else
            GotoNextChapter = oBook.Abbreviation & " " & g_nChapter + 1 & ":1"
        End If
    End Function

    ''' <summary>
    ''' Returns the reference one verse on in the current book and chapter, or verse 1 of the next
    ''' chapter when that verse does not exist.
    ''' </summary>
    Public Function GotoNextVerse() As String
        On Error Resume Next

        Dim sReference As String

        If g_sBibleKey.Length = 0 Then
            Exit Function
        End If

        sReference = g_sBookKey + " " + CStr(g_nChapter) + ":" + CStr(g_nVerse + 1)
        ' ValidateReference returns the verse text length, so any positive value means the verse
        ' exists. For "<book> 1:31" with no verse 32, the result comes from GotoNextChapter
        ' instead.
        If ValidateReference(sReference) > 0 Then
            GotoNextVerse = sReference
        Else
            GotoNextVerse = GotoNextChapter()
        End If
    End Function

    ''' <summary>
    ''' Mirror of GotoNextChapter: it returns verse 1 of the preceding chapter. From chapter 1 it
    ''' goes to the last chapter of the preceding book in the volume's reading order.
    ''' </summary>
    Public Function GotoPreviousChapter() As String
        On Error Resume Next

        Dim oBook As BookClass
        Dim nID As Integer
        Dim oVolume As VolumeClass

        If g_sBibleKey.Length = 0 Then
            Exit Function
        End If

        If g_sBibleKey = "Compare" Then
            oVolume = Bibles(g_sTranslation)
        ElseIf g_sBibleKey = "Parallel" Then
            oVolume = Bibles(g_sParallel1)
        Else
            oVolume = Bibles(g_sBibleKey)
        End If
        ' As in GotoNextChapter, the current book is at index ID - 1, so the previous book is at
        ' index ID - 2.
        oBook = Books(g_nBookID - 1)
        If g_nChapter = 1 Then
            If oVolume.Apocrypha Then
                ' With the Apocrypha, each listed ID goes back to its predecessor in the
                ' interleaved order. Book 1 wraps to "Rev" if the volume has the New Testament,
                ' otherwise to "2Ma".
                Select Case oBook.ID
                    Case 1
                        If oVolume.NT Then
                            oBook = Books("Rev")
                        Else
                            oBook = Books("2Ma")
                        End If
                    Case 17
                        oBook = Books("Jdt")
                    Case 23
                        oBook = Books("Sir")
                    Case 26
                        oBook = Books("Bar")
                    Case 40
                        oBook = Books("2Ma")
                    Case 67
                        oBook = Books("Neh")
                    Case 68
                        oBook = Books("Tob")
                    Case 69
                        oBook = Books("Son")
                    Case 70
                        oBook = Books("Wis")
                    Case 71
                        oBook = Books("Lam")
                    Case 72
                        oBook = Books("Mal")
                    Case 73
                        oBook = Books("1Ma")
                    Case Else
                        oBook = Books(oBook.ID - 2)
                End Select
            Else
                If oBook.ID = 1 Then 'Gen > Rev
                    If oVolume.NT Then
                        oBook = Books("Rev")
                    Else
                        oBook = Books("Mal")
                    End If
                ElseIf oBook.ID = 40 Then 'Mat > Mal
                    If oVolume.OT Then
                        oBook = Books("Mal")
                    Else
                        oBook = Books("Rev")
                    End If
                Else
                    oBook = Books(oBook.ID - 2)
                End If
            End If
            ' The chapter number is the target book's chapter count, so stepping back from chapter
            ' 1 lands on the last chapter of the previous book.
            GotoPreviousChapter = oBook.Abbreviation + " " + CStr(oBook.Chapters) + ":1"
        Else
            GotoPreviousChapter = oBook.Abbreviation & " " & g_nChapter - 1 & ":1"
        End If
    End Function

    ''' <summary>
    ''' Returns the reference one verse back. Inside a chapter it decrements the verse; at the start
    ''' of a chapter it finds the previous chapter with GotoPreviousChapter and reads the highest
    ''' verse stored for it.
    ''' </summary>
    Public Function GotoPreviousVerse() As String

        Dim sConnectionString As String
        Dim oConnection As SqlCeConnection
        Dim oCommand As SqlCeCommand
        Dim oReader As SqlCeDataReader
        Dim p1, p2, p3 As Integer
        Dim sBook, sChapter, sVerse As String
        Dim args(1) As Object
        Dim oVolume As VolumeClass
        Dim sReference As String
        Dim ex As Exception

        If g_sTranslation.Length = 0 Then
            Exit Function
        End If

        ' At verse 1 this asks for verse 0; when that is not found, the code falls through to the
        ' previous chapter.
        sReference = g_sBookKey + " " + CStr(g_nChapter) + ":" + CStr(g_nVerse - 1)
        If ValidateReference(sReference) > 0 Then
            GotoPreviousVerse = sReference
            Exit Function
        End If

        sReference = GotoPreviousChapter()

        ' Splits the returned reference at its last space and the colon after it. For "<book>
        ' 5:1", sBook is the text before the space and sChapter is "5".
        p1 = InStrRev(sReference, " ")
        sBook = Mid(sReference, 1, p1 - 1)
        p2 = InStr(p1, sReference, ":")
        p1 = p1 + 1
        sChapter = Mid(sReference, p1, p2 - p1)

        ' The verse lookup uses the g_sTranslation module whatever the display mode.
        oVolume = Bibles(g_sTranslation)

        sConnectionString = "Persist Security Info=False; Data Source=" & oVolume.Path & "; Password=" & oVolume.Password & ";"

        Try
            Do
                Try
                    oConnection = New SqlCeConnection(sConnectionString)
                    oConnection.Open()

                    args(0) = GetBookID(sBook)
                    args(1) = CInt(sChapter)

                    oCommand = oConnection.CreateCommand()
                    With oCommand
                        .CommandType = CommandType.TableDirect
                        .CommandText = "Bible"
                        .IndexName = "BookChapterVerseIndex"
                        .SetRange(DbRangeOptions.InclusiveStart Or DbRangeOptions.InclusiveEnd, args, args)
                    End With

                    oReader = oCommand.ExecuteReader

                    ' LastEqual positions on the last row in the book-and-chapter range, which is
                    ' the chapter's final verse. A last row of verse 24 gives "<book> 5:24".
                    oReader.Seek(DbSeekOptions.LastEqual, args)
                    If oReader.Read Then
                        p3 = oReader.Item("Verse")
                        ' If no row is found, or an error is not retried, sReference keeps verse 1
                        ' of the previous chapter as returned by GotoPreviousChapter.
                        sReference = sBook + " " + sChapter + ":" + CStr(p3)
                    End If

                    Exit Do
                Catch ex
                    If SqlCeExceptionTryAgain(ex) Then
                        If oReader IsNot Nothing Then oReader.Close()
                        If oConnection IsNot Nothing Then oConnection.Close()
                        ' Loop back up and try again
                    Else
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If oReader IsNot Nothing Then
                oReader.Close()
            End If
            If oConnection IsNot Nothing Then
                oConnection.Close()
            End If
        End Try
        If oCommand IsNot Nothing Then
            oCommand.Dispose()
        End If
        If oReader IsNot Nothing Then
            oReader.Dispose()
        End If
        If oConnection IsNot Nothing Then
            oConnection.Dispose()
        End If

        GotoPreviousVerse = sReference

    End Function

    ''' <summary>
    ''' Reads the XML configuration into the Settings collection, then copies the known setting
    ''' names into the globals. With no file, the other globals keep their current values and the
    ''' resource path falls back to the application folder.
    ''' </summary>
    Public Sub LoadConfigSettings()

        Dim reader As XmlTextReader
        Dim oSetting As SettingClass
        Dim sKey As String
        Dim sValue As String
        Dim sText As String
        Dim ex As Exception

        Try
            g_sResourcePath = g_sAppPath

            If System.IO.File.Exists(g_sConfigPath) Then
                reader = New XmlTextReader(g_sConfigPath)
                reader.WhitespaceHandling = WhitespaceHandling.None

                Do While (reader.Read())
                    ' If node has attribute information, process it.

                    If reader.HasAttributes Then
                        ' Attributes are taken in document order on every element, whatever its
                        ' name. "key" must come before "value", because "value" adds a setting
                        ' under the last key seen; "path", "language" and "flags" then update that
                        ' setting. SaveConfigSettings writes them in this order.
                        Do While (reader.MoveToNextAttribute())
                            Select Case reader.Name
                                Case "key"
                                    sKey = reader.Value
                                Case "value"
                                    sValue = reader.Value
                                    oSetting = Settings.Add(sKey, sValue, sKey)
                                Case "path"
                                    oSetting.Path = reader.Value
                                Case "language"
                                    oSetting.Language = reader.Value
                                Case "flags"
                                    oSetting.Flags = CInt(reader.Value)
                            End Select
                        Loop
                    Else
                        sText = reader.Name
                    End If
                Loop
            End If
        Catch ex
            ' Only the file path is shown. Settings added before the failure stay in the
            ' collection and are still applied below.
            MessageBox.Show("Error reading configuration settings file '" & g_sConfigPath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try
        Dim key As String
        ' Each setting is matched by its Name. Names not listed here, such as module entries, stay
        ' in the collection and are not copied to globals.
        For Each oSetting In Settings
            key = oSetting.Name
            Select Case key
                Case "Resource Path"
                    g_sResourcePath = oSetting.value
                Case "Reading Filename"
                    g_sReadingFilename = oSetting.value
                Case "Notes Path"
                    g_sNotesPath = oSetting.Value
                Case "Note Filename"
                    g_sNoteFilename = oSetting.Value
                Case "Bookmark Collection"
                    g_sBookmarkCollectionKey = oSetting.Value
                Case "Bible"
                    g_sBibleKey = oSetting.value
                Case "Parallel Bible 1"
                    g_sParallel1 = oSetting.Value
                Case "Parallel Bible 2"
                    g_sParallel2 = oSetting.Value
                Case "Parallel Bible 3"
                    g_sParallel3 = oSetting.Value
                Case "Parallel Bible 4"
                    g_sParallel4 = oSetting.Value
                Case "Commentary"
                    g_sCommentaryKey = oSetting.value
                Case "Dictionary"
                    g_sDictionaryKey = oSetting.value
                Case "Devotional"
                    g_sDevotionalKey = oSetting.value
                Case "Strong Popup"
                    g_sPopupStrongKey = oSetting.value
                Case "Popup Bible"
                    g_sPopupBibleKey = oSetting.value
                Case "Reading Bible"
                    g_sReadingBibleKey = oSetting.value
                Case "Reference"
                    g_sCurrentReference = oSetting.value
                Case "Text Size"
                    ' "Text Size" is stored as a number string and "Clear Type" as "True" or
                    ' "False", the forms that SaveConfigSettings writes.
                    g_nHtmlTextSize = CInt(oSetting.Value)
                Case "Clear Type"
                    g_bClearType = CBool(oSetting.Value)
                Case "Default Font"
                    g_sDefaultFont = oSetting.Value
                Case "Greek Font"
                    g_sGreekFont = oSetting.Value
                Case "Hebrew Font"
                    g_sHebrewFont = oSetting.Value
                Case "Latin Font"
                    g_sLatinFont = oSetting.Value
                Case "Chinese Font"
                    g_sChineseFont = oSetting.Value
                Case "Cyrillic Font"
                    g_sCyrillicFont = oSetting.Value
                Case "Korean Font"
                    g_sKoreanFont = oSetting.Value
                Case "Thai Font"
                    g_sThaiFont = oSetting.Value
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Entry point: works out the application and config paths, picks a screen scale factor, then
    ''' runs the main form until it closes. On Error Resume Next lets startup continue past any step
    ''' that fails.
    ''' </summary>
    Public Sub Main()
        On Error Resume Next

        Dim nHeight, nWidth As Integer

        ' CodeBase is a file URI; its local path gets backslashes so that the searches below for
        ' "\" work.
        g_sAppPath = New Uri(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase).LocalPath.Replace("/", "\")
        ' The config path is the assembly path with its extension replaced, so "\Dir\App.exe"
        ' gives "\Dir\App.config", and g_sAppPath then becomes "\Dir".
        g_sConfigPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf(".")) & ".config"
        g_sAppPath = g_sAppPath.Substring(0, g_sAppPath.LastIndexOf("\"))

        nHeight = Screen.PrimaryScreen.Bounds.Height
        nWidth = Screen.PrimaryScreen.Bounds.Width
        ' Scale 1 is used only when a portrait height is 320 or a landscape height is 240, that is
        ' a 240 by 320 screen in either orientation. Any other size uses 2.
        If nHeight > nWidth Then
            ' Portrait
            If nHeight = 320 Then
                g_nResScaler = 1
            Else
                g_nResScaler = 2
            End If
        Else
            ' Landscape
            If nHeight = 240 Then
                g_nResScaler = 1
            Else
                g_nResScaler = 2
            End If
        End If

        ' g_bVGA is set only when the OS major version is 5 with a minor version of 2 or higher,
        ' and the scale factor is 2.
        If System.Environment.OSVersion.Version.Major = 5 Then
            If System.Environment.OSVersion.Version.Minor >= 2 Then
                If g_nResScaler = 2 Then
                    g_bVGA = True
                End If
            End If
        End If

        FormMain = New MainForm
        System.Windows.Forms.Application.Run(FormMain)
    End Sub

    ''' <summary>
    ''' Reverses a string character by character but keeps HTML entities such as "&amp;lt;" intact
    ''' as single units. For "ab&amp;lt;c" the output grows as "a", "ba", then "&amp;lt;ba" when ";"
    ''' closes the entity, and ends as "c&amp;lt;ba".
    ''' </summary>
    Public Function MakeRightToLeft(ByVal sText As String) As String
        On Error Resume Next

        Dim i, j As Integer
        Dim sChar As String
        Dim bEntity As Boolean
        Dim sOutput As System.Text.StringBuilder
        Dim sEntity As System.Text.StringBuilder

        sEntity = New System.Text.StringBuilder()
        sOutput = New System.Text.StringBuilder(&H400)
        j = sText.Length()
        For i = 1 To j
            sChar = Mid(sText, i, 1)
            ' An "&" starts collecting an entity; characters are added until the next ";", and
            ' then the whole entity goes to the front. Text after an "&" that has no closing ";"
            ' never reaches the output.
            If sChar = "&" Then
                sEntity.Append(sChar)
                bEntity = True
            ElseIf sChar = ";" Then
                sEntity.Append(sChar)
                sOutput.Insert(0, sEntity.ToString)
                sEntity.Remove(0, sEntity.Length)
                bEntity = False
            ElseIf bEntity Then
                sEntity.Append(sChar)
            Else
                sOutput.Insert(0, sChar)
            End If
        Next
        MakeRightToLeft = sOutput.ToString()
    End Function

    ''' <summary>
    ''' Marks every reading as not completed by setting Completed to 0 on all rows of Readings. Does
    ''' nothing when no reading file is configured or the file does not exist.
    ''' </summary>
    Public Sub ResetReadingPlan()

        Dim cn As SqlCeConnection
        Dim cm As New SqlCeCommand
        Dim sCon As String
        Dim sSQL As String
        Dim ex As Exception

        If g_sReadingFilename.Length = 0 Then
            Exit Sub
        End If
        If Not System.IO.File.Exists(g_sReadingFilename) Then
            Exit Sub
        End If

        ' The reading-plan file is opened without a password, unlike the module databases.
        sCon = "Persist Security Info=False; Data Source=" + g_sReadingFilename + ""

        Try
            ' Retries while SqlCeExceptionTryAgain reports a busy file. Other errors end the loop,
            ' and the update is skipped with no message.
            Do
                Try
                    cn = New SqlCeConnection(sCon)
                    cn.Open()

                    sSQL = "UPDATE Readings SET Completed = 0"
                    cm = New SqlCeCommand(sSQL, cn)
                    cm.ExecuteNonQuery()
                    Exit Do
                Catch ex
                    If SqlCeExceptionTryAgain(ex) Then
                        If cn IsNot Nothing Then cn.Close()
                        ' Loop back up and try again
                    Else
                        Exit Do
                    End If
                End Try
            Loop
        Finally
            If cn IsNot Nothing Then
                cn.Close()
            End If
        End Try
        If cm IsNot Nothing Then
            cm.Dispose()
        End If
        If cn IsNot Nothing Then
            cn.Dispose()
        End If
    End Sub
End Module
