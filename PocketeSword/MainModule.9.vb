' Holds the module-wide volume collections, the enums shared across the program, and helpers for
' configuration and the Bible databases. SaveConfigSettings writes the global setting strings,
' fonts and every volume in the four collections to an XML file at g_sConfigPath.
' ValidateReference parses a "Book chapter:verse" string, picks a Bible volume from g_sBibleKey
' and looks the verse up in its SQL CE database. Its open-and-seek loop asks
' SqlCeExceptionTryAgain whether to retry, and that function keeps its retry count in the module
' fields j and i across calls. SqlCeExceptionHandling shows each SQL CE error to the user, and
' ValidateResourcePath checks that the resource folder exists.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Data.SqlServerCe

Partial Module MainModule
  ''' <summary>
  ''' Collections of installed volumes. SaveConfigSettings writes each one that is not empty, and
  ''' ValidateReference looks Bibles up by key.
  ''' </summary>
  Public Bibles As BiblesCollection
  Public Commentaries As CommentariesCollection
  Public Dictionaries As DictionariesCollection
  Public Devotionals As DevotionalsCollection
  Public Settings As SettingsCollection

  Public Enum PopupParents As Integer
    ppMain = 0
    ppDevotional = 1
    ppReading = 2
    ppSearch = 3
    ppVerseNote = 4
  End Enum

  Public Enum PopupTypes As Integer
    ptAbout = 0
    ptInformation = 1
    ptNote = 2
    ptReference = 3
    ptSearch = 4
    ptStrong = 5
  End Enum

  Public Enum ReferenceType As Integer
    Invalid = 0
  End Enum

  ''' <summary>
  ''' Windows virtual-key codes for the four arrow keys.
  ''' </summary>
  Public Enum VK As Integer
    VK_LEFT = &H25
    VK_UP = &H26
    VK_RIGHT = &H27
    VK_DOWN = &H28
  End Enum

  Public Enum SearchTypes As Integer
    stAll = 0
    stAny = 1
    stPhrase = 2
  End Enum

  ''' <summary>
  ''' Flag bits for the Win32 SetWindowPos call, which can be combined with Or; SWP_DRAWFRAME has
  ''' the same value as SWP_FRAMECHANGED (32), and SWP_NOREPOSITION has the same value as
  ''' SWP_NOOWNERZORDER (512).
  ''' </summary>
  Public Enum SetWindowPosFlags
    SWP_NOSIZE = 1
    SWP_NOMOVE = 2
    SWP_NOZORDER = 4
    SWP_NOREDRAW = 8
    SWP_NOACTIVATE = 16
    SWP_FRAMECHANGED = 32
    SWP_SHOWWINDOW = 64
    SWP_HIDEWINDOW = 128
    SWP_NOCOPYBITS = 256
    SWP_NOOWNERZORDER = 512
    SWP_NOSENDCHANGING = 1024
    SWP_DRAWFRAME = 32
    SWP_NOREPOSITION = 512
    SWP_DEFERERASE = 8192
    SWP_ASYNCWINDOWPOS = 16384
  End Enum

  ''' <summary>
  ''' Insert-after values for SetWindowPos; the negative values are special handles rather than real
  ''' windows.
  ''' </summary>
  Public Enum SetWindowPosZOrder
    HWND_TOP = 0
    HWND_BOTTOM = 1
    HWND_TOPMOST = -1
    HWND_NOTOPMOST = -2
    HWND_MESSAGE = -3
  End Enum

  ''' <summary>
  ''' Retry state for SqlCeExceptionTryAgain, kept between calls: j holds the error parameter of the
  ''' last busy error and i counts how many times in a row it has been seen.
  ''' </summary>
  Private j As String
  Private i As Integer

  ''' <summary>
  ''' Rewrites the whole configuration file as Configuration &gt; Settings (key/value "setting"
  ''' elements), Fonts (key/value "font" elements), then optional Bibles, Commentaries, Dictionaries
  ''' and Devotionals sections. Any exception is reported in a message box and is not passed on, so
  ''' the caller gets no sign that saving failed; the writer is closed in Finally.
  ''' </summary>
  Sub SaveConfigSettings()
    Dim oWriter As XmlTextWriter
    Dim flags As Int32
    ' Used as the loop variable for all four collections, so each item is converted to VolumeClass
    ' as the loop runs; an item that cannot be converted throws and ends in the Catch.
    Dim g As VolumeClass

    '' Change the cursor to the hour glass
    Cursor.Current = Cursors.WaitCursor

    Try
      '' Set up the XmlTextWriter to save the configuration
      oWriter = New XmlTextWriter(g_sConfigPath, Nothing)
      oWriter.Formatting = Formatting.Indented
      oWriter.WriteStartDocument()

      '' Open the root element
      oWriter.WriteStartElement("Configuration")

      '' Save the settings
      oWriter.WriteStartElement("Settings")
      '' Resource path
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Resource Path")
      oWriter.WriteAttributeString("value", g_sResourcePath)
      oWriter.WriteEndElement()
      '' Reading filename
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Reading Filename")
      oWriter.WriteAttributeString("value", g_sReadingFilename)
      oWriter.WriteEndElement()
      '' Notes path
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Notes Path")
      oWriter.WriteAttributeString("value", g_sNotesPath)
      oWriter.WriteEndElement()
      '' Note filename
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Note Filename")
      oWriter.WriteAttributeString("value", g_sNoteFilename)
      oWriter.WriteEndElement()
      '' Bookmark Collection
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Bookmark Collection")
      oWriter.WriteAttributeString("value", g_sBookmarkCollectionKey)
      oWriter.WriteEndElement()
      '' Bible (g_sBibleKey)
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Bible")
      ' Compare and Parallel are view modes rather than volume keys, so the underlying translation
      ' g_sTranslation is saved in their place.
      If g_sBibleKey = "Compare" Or g_sBibleKey = "Parallel" Then
        oWriter.WriteAttributeString("value", g_sTranslation)
      Else
        oWriter.WriteAttributeString("value", g_sBibleKey)
      End If
      oWriter.WriteEndElement()
      '' Parallel Bible 1
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Parallel Bible 1")
      oWriter.WriteAttributeString("value", g_sParallel1)
      oWriter.WriteEndElement()
      '' Parallel Bible 2
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Parallel Bible 2")
      oWriter.WriteAttributeString("value", g_sParallel2)
      oWriter.WriteEndElement()
      '' Parallel Bible 3
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Parallel Bible 3")
      oWriter.WriteAttributeString("value", g_sParallel3)
      oWriter.WriteEndElement()
      '' Parallel Bible 4
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Parallel Bible 4")
      oWriter.WriteAttributeString("value", g_sParallel4)
      oWriter.WriteEndElement()
      '' Commentary
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Commentary")
      oWriter.WriteAttributeString("value", g_sCommentaryKey)
      oWriter.WriteEndElement()
      '' Dictionary
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Dictionary")
      oWriter.WriteAttributeString("value", g_sDictionaryKey)
      oWriter.WriteEndElement()
      '' Devotional
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Devotional")
      oWriter.WriteAttributeString("value", g_sDevotionalKey)
      oWriter.WriteEndElement()
      '' Strong Popup
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Strong Popup")
      oWriter.WriteAttributeString("value", g_sPopupStrongKey)
      oWriter.WriteEndElement()
      '' Popup Bible
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Popup Bible")
      oWriter.WriteAttributeString("value", g_sPopupBibleKey)
      oWriter.WriteEndElement()
      '' Reading Bible
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Reading Bible")
      oWriter.WriteAttributeString("value", g_sReadingBibleKey)
      oWriter.WriteEndElement()
      '' Reference
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Reference")
      oWriter.WriteAttributeString("value", g_sCurrentReference)
      oWriter.WriteEndElement()
      '' Text Size
      oWriter.WriteStartElement("setting")
      oWriter.WriteAttributeString("key", "Text Size")
      oWriter.WriteAttributeString("value", CStr(g_nHtmlTextSize))
      oWriter.WriteEndElement()
      ' Closes the Settings element.
      oWriter.WriteEndElement()

      '' Save Fonts
      oWriter.WriteStartElement("Fonts")
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Clear Type")
      ' CStr of a Boolean gives "True" or "False".
      oWriter.WriteAttributeString("value", CStr(g_bClearType))
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Default Font")
      oWriter.WriteAttributeString("value", g_sDefaultFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Greek Font")
      oWriter.WriteAttributeString("value", g_sGreekFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Hebrew Font")
      oWriter.WriteAttributeString("value", g_sHebrewFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Latin Font")
      oWriter.WriteAttributeString("value", g_sLatinFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Chinese Font")
      oWriter.WriteAttributeString("value", g_sChineseFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Cyrillic Font")
      oWriter.WriteAttributeString("value", g_sCyrillicFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Korean Font")
      oWriter.WriteAttributeString("value", g_sKoreanFont)
      oWriter.WriteEndElement()
      oWriter.WriteStartElement("font")
      oWriter.WriteAttributeString("key", "Thai Font")
      oWriter.WriteAttributeString("value", g_sThaiFont)
      oWriter.WriteEndElement()
      ' Closes the Fonts element.
      oWriter.WriteEndElement()

      '' Save the users bible modules
      If Bibles.Count > 0 Then
        oWriter.WriteStartElement("Bibles")
        For Each g In Bibles
          oWriter.WriteStartElement("bible")
          oWriter.WriteAttributeString("key", g.Abbreviation)
          oWriter.WriteAttributeString("value", g.Description)
          oWriter.WriteAttributeString("path", g.Path)
          oWriter.WriteAttributeString("language", g.Language)
          ' CInt(True) is -1 in VB, so each product is the positive bit value when the feature is
          ' set. For example, OT and NT set with the rest False gives 1 + 2 = 3; all five set
          ' gives 31.
          flags = 0
          flags += CInt(g.OT) * -1
          flags += CInt(g.NT) * -2
          flags += CInt(g.Apocrypha) * -4
          flags += CInt(g.Strongs) * -8
          flags += CInt(g.Compare) * -16
          oWriter.WriteAttributeString("flags", CStr(flags))
          oWriter.WriteEndElement()
        Next
        oWriter.WriteEndElement()
      End If

      '' Save the users commentary modules
      If Commentaries.Count > 0 Then
        oWriter.WriteStartElement("Commentaries")
        For Each g In Commentaries
          oWriter.WriteStartElement("commentary")
          oWriter.WriteAttributeString("key", g.Abbreviation)
          oWriter.WriteAttributeString("value", g.Description)
          oWriter.WriteAttributeString("path", g.Path)
          oWriter.WriteEndElement()
        Next
        oWriter.WriteEndElement()
      End If

      '' Save the users dictionary modules
      If Dictionaries.Count > 0 Then
        oWriter.WriteStartElement("Dictionaries")
        For Each g In Dictionaries
          oWriter.WriteStartElement("dictionary")
          oWriter.WriteAttributeString("key", g.Abbreviation)
          oWriter.WriteAttributeString("value", g.Description)
          oWriter.WriteAttributeString("path", g.Path)
          ' Dictionaries store a single bit: 1 if the volume has Strong's data, otherwise 0.
          flags = 0
          flags += CInt(g.Strongs) * -1
          oWriter.WriteAttributeString("flags", CStr(flags))
          oWriter.WriteEndElement()
        Next
        oWriter.WriteEndElement()
      End If

      '' Save the users devotional modules
      If Devotionals.Count > 0 Then
        oWriter.WriteStartElement("Devotionals")
        For Each g In Devotionals
          oWriter.WriteStartElement("devotional")
          oWriter.WriteAttributeString("key", g.Abbreviation)
          oWriter.WriteAttributeString("value", g.Description)
          oWriter.WriteAttributeString("path", g.Path)
          oWriter.WriteEndElement()
        Next
        oWriter.WriteEndElement()
      End If

      ' Closes the Configuration root. Flush pushes the buffered XML to disk before Finally closes
      ' the writer.
      oWriter.WriteEndElement()

      '' Make sure everything is written to the file
      oWriter.Flush()

    Catch ex As Exception
      ' Only informs the user; the settings stay in memory unsaved.
      MessageBox.Show("Error saving configuration settings file '" & g_sConfigPath & "'.", _
          "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
    Finally
      '' Close the file
      If Not oWriter Is Nothing Then oWriter.Close()
    End Try

    '' Reset the cursor
    Cursor.Current = Cursors.Default

  End Sub

  ''' <summary>
  ''' Builds one message per SqlCeError and shows a separate message box for each; other exception
  ''' types show nothing. On Error Resume Next lets a failing statement be skipped so the remaining
  ''' details and errors are still shown.
  ''' </summary>
  Sub SqlCeExceptionHandling(ByVal e As Exception)
    ' Enumerate through the errors in the SqlCeErrorCollection; any other exception has none
    If Not TypeOf e Is SqlCeException Then Exit Sub
    Dim sError As SqlCeError
    Dim errorCollection As SqlCeErrorCollection = CType(e, SqlCeException).Errors
    Dim bldErrorMessage As New StringBuilder()

    On Error Resume Next

    For Each sError In errorCollection
      ' Clears the builder so each message box contains only its own error.
      bldErrorMessage.Length = 0
      ' Collect all error information into a string.
      bldErrorMessage.Append(("Error Code: " + sError.HResult.ToString("X")))
      bldErrorMessage.Append((ControlChars.CrLf + "Message : " + sError.Message))
      bldErrorMessage.Append((ControlChars.CrLf + "Minor Err.: " + sError.NativeError.ToString()))
      bldErrorMessage.Append((ControlChars.CrLf & "Source : " & sError.Source))

      ' Notice that the following will be zero in SQL CE, as the names are not  implemented yet.
      Dim sNumPars As Integer
      ' Zero numeric parameters and, below, empty string parameters are left out of the message.
      For Each sNumPars In sError.NumericErrorParameters
        If Not 0 = sNumPars Then
          bldErrorMessage.Append((ControlChars.CrLf & ("\n Num. Par. : " & sNumPars)))
        End If
      Next

      Dim sErrPars As String
      For Each sErrPars In sError.ErrorParameters
        If Not String.Empty = sErrPars Then
          bldErrorMessage.Append((ControlChars.CrLf & "\n Err. Par. : " & sErrPars))
        End If
      Next

      ' Show the user
      MessageBox.Show(bldErrorMessage.ToString(), "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    Next
  End Sub

  ''' <summary>
  ''' Returns True when the caller should retry: only for a SqlCeException whose first error has
  ''' native code 25017. Trace with error parameter P: the first time j differs, so j = P, i = 1,
  ''' True; the second time i = 2, True; the third time i = 3, so i resets to 0 and it returns
  ''' False. A later busy error with the same P starts again at i = 1 and returns True. Any other
  ''' exception or native code returns False.
  ''' </summary>
  Public Function SqlCeExceptionTryAgain(ByVal exc As Exception) As Boolean
    If Not TypeOf exc Is SqlCeException Then Return False
    On Error Resume Next

    ' Take the first error in the SqlCeErrorCollection
    Dim SQLerror As SqlCeError = CType(exc, SqlCeException).Errors(0)
    If SQLerror.NativeError = 25017 Then    '' Database file is busy
      ' The first error parameter identifies which busy resource was reported, so only repeats of
      ' the same one count toward the limit.
      If SQLerror.ErrorParameters(0).ToString() = j Then
        '' Same error, increment the counter
        i = i + 1
        If i = 3 Then
          '' After three times on the same error, let's just get out of here.
          i = 0
          SqlCeExceptionTryAgain = False
          Exit Function
        End If
      Else
        '' New error, reset the counter and set the error variable
        j = SQLerror.ErrorParameters(0).ToString()
        i = 1
      End If
      SqlCeExceptionTryAgain = True
    Else
      SqlCeExceptionTryAgain = False
    End If
  End Function

  ''' <summary>
  ''' Returns the character length of the verse's scripture text, or 0 if no Bible is selected, the
  ''' reference cannot be parsed, the book is unknown, the verse is missing, or a database error
  ''' ends the loop. Parsing example for "1 John 3:16": the last space is at 7, so the book is "1
  ''' John"; the colon is at 9, the chapter is Mid(8, 1) = "3" and the verse is Mid(10, 2) = "16".
  ''' </summary>
  Function ValidateReference(ByVal sReference As String) As Int32
    Dim nBook, nPosition, nColon As Integer
    Dim sBook, sChapter, sVerse As String
    Dim oConnection As SqlCeConnection
    Dim oCommand As SqlCeCommand
    Dim oReader As SqlCeDataReader
    Dim sConnection As String
    Dim v As VolumeClass
    Dim keys(2) As Object

    ValidateReference = 0

    '' Translation must be selected
    If g_sBibleKey.Length = 0 Then Exit Function

    '' Make sure we have something to process
    If sReference.Length = 0 Then Exit Function
    ' Searching from the end keeps book names that contain spaces, such as "1 John", in one piece.
    nPosition = InStrRev(sReference, " ")
    If nPosition = 0 Then Exit Function

    '' Extract and validate the book information
    sBook = Mid(sReference, 1, (nPosition - 1))
    ' A result of 0 from GetBookID is treated as an unknown book.
    nBook = GetBookID(sBook)
    If nBook = 0 Then Exit Function

    '' Extract the chapter and verse
    nColon = InStr(nPosition, sReference, ":")
    If nColon = 0 Then Exit Function
    nPosition = nPosition + 1
    sChapter = Mid(sReference, nPosition, (nColon - nPosition))
    ' The length sReference.Length - nColon takes every character after the colon.
    sVerse = CStr(Mid(sReference, (nColon + 1), (sReference.Length - nColon)))

    '' Use the current translation
    If g_sBibleKey = "Compare" Then
      ' Compare and Parallel are not volume keys, so the lookup uses g_sTranslation or the first
      ' parallel Bible instead.
      v = DirectCast(Bibles.Item(g_sTranslation), VolumeClass)
    ElseIf g_sBibleKey = "Parallel" Then
      v = DirectCast(Bibles.Item(g_sParallel1), VolumeClass)
    Else
      v = DirectCast(Bibles.Item(g_sBibleKey), VolumeClass)
    End If
    sConnection = "Persist Security Info=False; Data Source=" & v.Path & "; Password=" & v.Password & ";"

    Try
      ' Each pass opens a new connection and seeks the verse. The loop repeats only while
      ' SqlCeExceptionTryAgain returns True; any other failure or a successful read exits.
      While True
        '' Attempt to open a connection to the selected bible module
        Try
          oConnection = New SqlCeConnection(sConnection)
          oConnection.Open()

          '' Set up the command object
          keys(0) = nBook
          ' Non-numeric chapter or verse text makes CInt throw InvalidCastException. That is not a
          ' SqlCeException, so there is no retry and the result stays 0.
          keys(1) = CInt(sChapter)
          keys(2) = CInt(sVerse)
          oCommand = oConnection.CreateCommand
          With oCommand
            ' TableDirect reads the Bible table through BookChapterVerseIndex. Setting the range
            ' with the same start and end keys limits the reader to that one book, chapter and
            ' verse.
            .CommandType = CommandType.TableDirect
            .CommandText = "Bible"
            .IndexName = "BookChapterVerseIndex"
            .SetRange(DbRangeOptions.Default, keys, keys)
          End With
          oReader = oCommand.ExecuteReader
          ' Seek moves to the first matching row, and the following Read loads it. A verse that
          ' exists with empty text also gives a result of 0.
          oReader.Seek(DbSeekOptions.FirstEqual, keys)

          '' Extract the scripture text
          If oReader.Read Then ValidateReference = Len(oReader.Item("Scripture"))
          Exit While
        Catch exc As Exception
          If SqlCeExceptionTryAgain(exc) Then
            ' Closes the failed attempt's reader and connection before the next pass opens new
            ' ones.
            If Not oReader Is Nothing Then oReader.Close()
            If Not oConnection Is Nothing Then oConnection.Close()
            Continue While
          Else
            Exit While
          End If
        End Try
      End While
    Finally
      '' Clean up the connections
      If Not oReader Is Nothing Then oReader.Close()
      If Not oConnection Is Nothing Then oConnection.Close()
    End Try

    If Not oCommand Is Nothing Then oCommand.Dispose()
    If Not oReader Is Nothing Then oReader.Dispose()
    If Not oConnection Is Nothing Then oConnection.Dispose()

  End Function

  ''' <summary>
  ''' Returns True only when the resource folder exists; any exception from the check also returns
  ''' False.
  ''' </summary>
  Function ValidateResourcePath() As Boolean
    Try
      ValidateResourcePath = Directory.Exists(g_sResourcePath)
    Catch ex As Exception
      ValidateResourcePath = False
    End Try
  End Function

End Module
