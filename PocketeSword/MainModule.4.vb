Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports Lantaro.Windows.Forms

Partial Module MainModule

	''' <summary>
	''' Builds the navigation and resource lists: book, chapter and verse pickers for the current
	''' Bible, and the Commentaries, Devotionals and Dictionaries collections with combo boxes over
	''' them. The Bible used for book and verse lists comes from g_sBibleKey, with Compare and
	''' Parallel mapped to g_sTranslation and g_sParallel1. Collection loaders scan g_sResourcePath,
	''' take a matching Settings entry when one exists, and otherwise read the file's first Details
	''' row. When SqlCeExceptionTryAgain accepts an error, they jump back to a label and reopen the
	''' file. Verse lists seek an indexed range of the Bible table, and dictionary topics come from
	''' LIKE patterns built from a filter.
	''' </summary>
	Public Sub FillBooksListBox(ByRef objListBox As ListBox)

		'On Error Resume Next

		If g_sBibleKey.Length = 0 Then

			Exit Sub

		End If

		Dim bOT As Boolean
		Dim bNT As Boolean
		Dim bApoc As Boolean

		Dim objVolume As VolumeClass

		' Compare and Parallel are not Bible keys, so the book list follows g_sTranslation or
		' g_sParallel1 instead.
		If g_sBibleKey = "Compare" Then

			objVolume = Bibles(g_sTranslation)

		ElseIf g_sBibleKey = "Parallel" Then

			objVolume = Bibles(g_sParallel1)

		Else

			objVolume = Bibles(g_sBibleKey)

		End If

		With objVolume

			bOT = .OT
			bNT = .NT
			bApoc = .Apocrypha

		End With

		With objListBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

			.DisplayMember = "Description"

			Dim objBook As BookClass

			' The fixed Insert positions assume the 39 OT books are already listed. There is no
			' error skipping here, so an index past the end raises ArgumentOutOfRangeException to
			' the caller.
			For Each objBook In Books

				Select Case objBook.Description

					Case "Tobit"

						If bApoc Then

							.Items.Insert(16, objBook)

						End If

					Case "Judith"

						If bApoc Then

							.Items.Insert(17, objBook)

						End If

					Case "Wisdom"

						If bApoc Then

							.Items.Insert(24, objBook)

						End If

					Case "Sirach"

						If bApoc Then

							.Items.Insert(25, objBook)

						End If

					Case "Baruch"

						If bApoc Then

							.Items.Insert(29, objBook)

						End If

					Case "1 Maccabees"

						If bApoc Then

							.Items.Insert(44, objBook)

						End If

					Case "2 Maccabees"

						If bApoc Then

							.Items.Insert(45, objBook)

						End If

					Case Else

						If objBook.ID >= 1 And objBook.ID <= 39 And bOT Then

							.Items.Add(objBook)

						ElseIf objBook.ID >= 40 And objBook.ID <= 66 And bNT Then

							.Items.Add(objBook)

						End If

				End Select

			Next

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Adds the chapter numbers 1 through the book's chapter count as Int16 items.
	''' </summary>
	Public Sub FillChaptersComboBox(ByRef objComboBox As ComboBox, nBookID As Integer)

		'On Error Resume Next

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

			' Turns the 1-based book ID into a zero-based index, which finds the right book when
			' Books holds them in the ID order FillBooksCollection uses. ID 19 reads Books(18),
			' Psalms, giving items 1 to 150.
			Dim objBook As BookClass : objBook = Books(nBookID - 1)

			Dim i As Int16

			For i = 1 To objBook.Chapters

				.Items.Add(i)

			Next

			.Enabled = True
			.Visible = True

		End With

	End Sub

	Public Sub FillChaptersListBox(ByRef objListBox As ListBox, nBookID As Integer)

		'On Error Resume Next

		With objListBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

			' A one-chapter book such as Jude (ID 65, Books(64)) yields the single item 1.
			Dim objBook As BookClass : objBook = Books(nBookID - 1)

			Dim i As Int16

			For i = 1 To objBook.Chapters

				.Items.Add(i)

			Next

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Adds a VolumeClass to Commentaries for each .cmt file. It prefers the file's Settings entry
	''' and otherwise reads Description and Abbreviation from the first Details row. Unlike Bibles,
	''' no language or content flags are recorded.
	''' </summary>
	Public Sub FillCommentariesCollection()

		Dim sPath As String
		Dim sConnectionString As String

		Dim sAbbreviation As String
		Dim sDescription As String

		Dim objSetting As SettingClass
		Dim objCommentary As VolumeClass

		Dim objConnection As SqlCeConnection
		Dim objCommand As SqlCeCommand
		Dim objDataReader As SqlCeDataReader

		Dim astrFiles() As String

		Try

			' If the directory cannot be listed, the failure is reported and no commentary is
			' loaded.
			astrFiles = Directory.GetFiles(g_sResourcePath, "*.cmt")

		Catch objException As Exception

			MessageBox.Show("Error listing commentary resources.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

			Application.DoEvents()

			Exit Sub

		End Try

		If astrFiles.Length > 0 Then

			Array.Sort(astrFiles)

			For Each sPath In astrFiles

				objSetting = Settings(Path.GetFileNameWithoutExtension(sPath))

				If Not objSetting Is Nothing Then

					' A setting with an empty Path means the file is neither added nor opened.
					If objSetting.Path.Length > 0 Then

						objCommentary = Commentaries.Add(objSetting.Value, objSetting.Name, objSetting.Path, objSetting.Name)
						objCommentary.Password = ""

					End If

				Else

					sConnectionString = "Persist Security Info=False; Data Source=" & sPath & ""

					Try

' Retry target: after a retryable error the reader and connection are closed, and control jumps
' back here to reopen the file from scratch.
DoCmtAgain:

						objConnection = New SqlCeConnection(sConnectionString)

						objConnection.Open()

						objCommand = New SqlCeCommand("SELECT * FROM Details", objConnection)

						objDataReader = objCommand.ExecuteReader(CommandBehavior.SingleRow)

						If objDataReader.Read() Then

							' Option Strict Off lets the column values convert to String
							' implicitly.
							sDescription = objDataReader.Item("Description")
							sAbbreviation = objDataReader.Item("Abbreviation")

							objCommentary = Commentaries.Add(sDescription, sAbbreviation, sPath, sAbbreviation)
							objCommentary.Password = ""

						End If

					Catch objException As Exception

						If SqlCeExceptionTryAgain(objException) Then

							If Not objDataReader Is Nothing Then objDataReader.Close()
							If Not objConnection Is Nothing Then objConnection.Close()
							GoTo DoCmtAgain

						End If

						' Other errors are reported with the file path, and the loop continues
						' with the next file.
						MessageBox.Show("Error opening commentary module '" & sPath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

					Finally

						' Closes per file, so the next iteration starts with no open connection.
						If Not objDataReader Is Nothing Then objDataReader.Close()
						If Not objConnection Is Nothing Then objConnection.Close()

					End Try

				End If

			Next

		End If

		' Disposes whatever command, reader and connection the variables last referenced.
		If Not objCommand Is Nothing Then objCommand.Dispose()
		If Not objDataReader Is Nothing Then objDataReader.Dispose()
		If Not objConnection Is Nothing Then objConnection.Dispose()

	End Sub

	''' <summary>
	''' Lists every commentary by Abbreviation, in the order Commentaries yields them.
	''' </summary>
	Public Sub FillCommentariesComboBox(ByRef objComboBox As ComboBox)

		'On Error Resume Next

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

			.DisplayMember = "Abbreviation"

			Dim objCommentary As VolumeClass

			For Each objCommentary In Commentaries

				.Items.Add(objCommentary)

			Next

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Loads .dev files into Devotionals by the same Settings-or-Details rule as the commentary
	''' loader.
	''' </summary>
	Public Sub FillDevotionalsCollection()

		Dim sPath As String
		Dim sConnectionString As String

		Dim sAbbreviation As String
		Dim sDescription As String

		Dim objSetting As SettingClass
		Dim objDevotional As VolumeClass

		Dim objConnection As SqlCeConnection
		Dim objCommand As SqlCeCommand
		Dim objDataReader As SqlCeDataReader

		Dim astrFiles() As String

		Try

			astrFiles = Directory.GetFiles(g_sResourcePath, "*.dev")

		Catch objException As Exception

			MessageBox.Show("Error listing devotional resources.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

			Application.DoEvents()

			Exit Sub

		End Try

		If astrFiles.Length > 0 Then

			Array.Sort(astrFiles)

			For Each sPath In astrFiles

				objSetting = Settings(Path.GetFileNameWithoutExtension(sPath))

				If Not objSetting Is Nothing Then

					If objSetting.Path.Length > 0 Then

						objDevotional = Devotionals.Add(objSetting.Value, objSetting.Name, objSetting.Path, objSetting.Name)
						objDevotional.Password = ""

					End If

				Else

					sConnectionString = "Persist Security Info=False; Data Source=" & sPath & ""

					Try

' The file is reopened from here when SqlCeExceptionTryAgain accepts the error.
DoDevAgain:

						objConnection = New SqlCeConnection(sConnectionString)

						objConnection.Open()

						objCommand = New SqlCeCommand("SELECT * FROM Details", objConnection)

						objDataReader = objCommand.ExecuteReader(CommandBehavior.SingleRow)

						If objDataReader.Read() Then

							sDescription = objDataReader.Item("Description")
							sAbbreviation = objDataReader.Item("Abbreviation")

							objDevotional = Devotionals.Add(sDescription, sAbbreviation, sPath, sAbbreviation)
							objDevotional.Password = ""

						End If

					Catch objException As Exception

						If SqlCeExceptionTryAgain(objException) Then

							If Not objDataReader Is Nothing Then objDataReader.Close()
							If Not objConnection Is Nothing Then objConnection.Close()
							GoTo DoDevAgain

						End If

						MessageBox.Show("Error opening devotional module '" & sPath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

					Finally

						If Not objDataReader Is Nothing Then objDataReader.Close()
						If Not objConnection Is Nothing Then objConnection.Close()

					End Try

				End If

			Next

		End If

		If Not objCommand Is Nothing Then objCommand.Dispose()
		If Not objDataReader Is Nothing Then objDataReader.Dispose()
		If Not objConnection Is Nothing Then objConnection.Dispose()

	End Sub

	Public Sub FillDevotionalsComboBox(ByRef objComboBox As ComboBox)

		'On Error Resume Next

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

			.DisplayMember = "Abbreviation"

			Dim objDevotional As VolumeClass

			For Each objDevotional In Devotionals

				' Volumes whose Strongs is set are left out of this list.
				If Not objDevotional.Strongs Then

					.Items.Add(objDevotional)

				End If

			Next

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Loads .dct files into Dictionaries and records which ones are Strongs dictionaries. Finding
	''' any sets g_bHasStrongs, which this routine only ever sets to True.
	''' </summary>
	Public Sub FillDictionariesCollection()

		Dim sPath As String
		Dim sConnectionString As String

		Dim sAbbreviation As String
		Dim sDescription As String
		Dim bStrongs As Boolean

		Dim objSetting As SettingClass
		Dim objDictionary As VolumeClass

		Dim objConnection As SqlCeConnection
		Dim objCommand As SqlCeCommand
		Dim objDataReader As SqlCeDataReader

		Dim astrFiles() As String

		Try

			astrFiles = Directory.GetFiles(g_sResourcePath, "*.dct")

		Catch objException As Exception

			MessageBox.Show("Error listing dictionary resources.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

			Application.DoEvents()

			Exit Sub

		End Try

		If astrFiles.Length > 0 Then

			Array.Sort(astrFiles)

			For Each sPath In astrFiles

				objSetting = Settings(Path.GetFileNameWithoutExtension(sPath))

				If Not objSetting Is Nothing Then

					If objSetting.Path.Length > 0 Then

						objDictionary = Dictionaries.Add(objSetting.Value, objSetting.Name, objSetting.Path, objSetting.Name)
						objDictionary.Password = ""
						objDictionary.Language = objSetting.Language

						' Bit 1 of Flags marks a Strongs dictionary. With Option Strict Off the
						' Integer result converts to Boolean, so nonzero gives True: Flags 3 marks
						' it, Flags 2 does not.
						bStrongs = objSetting.Flags And 1

						objDictionary.Strongs = bStrongs
						If bStrongs = True Then g_bHasStrongs = True

					End If

				Else

					sConnectionString = "Persist Security Info=False; Data Source=" & sPath & ""

					Try

DoDctAgain:

						objConnection = New SqlCeConnection(sConnectionString)

						objConnection.Open()

						objCommand = New SqlCeCommand("SELECT * FROM Details", objConnection)

						objDataReader = objCommand.ExecuteReader(CommandBehavior.SingleRow)

						If objDataReader.Read() Then

							sDescription = objDataReader.Item("Description")
							sAbbreviation = objDataReader.Item("Abbreviation")
							' When the file itself is read, the Strongs column of Details decides
							' the same flag.
							bStrongs = objDataReader.Item("Strongs")

							objDictionary = Dictionaries.Add(sDescription, sAbbreviation, sPath, sAbbreviation)
							objDictionary.Password = ""
							objDictionary.Strongs = bStrongs
							If bStrongs = True Then g_bHasStrongs = True

						End If

					Catch objException As Exception

						If SqlCeExceptionTryAgain(objException) Then

							If Not objDataReader Is Nothing Then objDataReader.Close()
							If Not objConnection Is Nothing Then objConnection.Close()
							GoTo DoDctAgain

						End If

						MessageBox.Show("Error opening dictionary module '" & sPath & "'.", "Pocket e-Sword", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

					Finally

						If Not objDataReader Is Nothing Then objDataReader.Close()
						If Not objConnection Is Nothing Then objConnection.Close()

					End Try

				End If

			Next

		End If

		If Not objCommand Is Nothing Then objCommand.Dispose()
		If Not objDataReader Is Nothing Then objDataReader.Dispose()
		If Not objConnection Is Nothing Then objConnection.Dispose()

	End Sub

	''' <summary>
	''' With bStrongsOnly set, only dictionaries whose Strongs is set are listed; otherwise all of
	''' them are, by Abbreviation.
	''' </summary>
	Public Sub FillDictionariesComboBox(ByRef objComboBox As ComboBox, bStrongsOnly As Boolean)

		'On Error Resume Next

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

			.DisplayMember = "Abbreviation"

			Dim objDictionary As VolumeClass

			For Each objDictionary In Dictionaries

				If Not bStrongsOnly Then

					.Items.Add(objDictionary)

				Else

					If objDictionary.Strongs Then

						.Items.Add(objDictionary)

					End If

				End If

			Next

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Fills the box with the Topic values of the dictionary keyed by g_sDictionaryKey that match
	''' sFilter.
	''' </summary>
	Public Sub FillDictionaryTopicsComboBox(ByRef objComboBox As ComboBox, Optional sFilter As String = "")

		' An empty filter, or no selected dictionary, returns before the box is cleared, so its
		' old items stay.
		If sFilter.Length = 0 Then Exit Sub
		If g_sDictionaryKey.Length = 0 Then Exit Sub

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

		End With

		Dim sSQL As String
		Dim sPattern As String = ""
		Dim objDictionary As VolumeClass = Dictionaries(g_sDictionaryKey)

		If objDictionary.Strongs Then

			Select Case sFilter

				' In a Strongs dictionary, H1-999 matches H followed by one to three characters,
				' such as H7, H70 and H700 but not H7000. G1-999 does the same for G.
				Case "H1-999"

					sSQL = "SELECT Topic FROM Dictionary WHERE ((Topic LIKE 'H_') OR (Topic LIKE 'H__') OR (Topic LIKE 'H___'))"

				Case "G1-999"

					sSQL = "SELECT Topic FROM Dictionary WHERE ((Topic LIKE 'G_') OR (Topic LIKE 'G__') OR (Topic LIKE 'G___'))"

				Case Else

					' Other Strongs filters treat # as a one-character wildcard. H1### becomes
					' H1___, matching any five-character topic starting with H1, such as H1234.
					sFilter = sFilter.Replace("#", "_")

					sPattern = sFilter
					sSQL = "SELECT Topic FROM Dictionary WHERE Topic LIKE @Filter"

			End Select

		Else

			' Non-Strongs dictionaries do a prefix match: the filter Abr becomes Abr% and matches
			' every topic starting with Abr.
			sPattern = sFilter & "%"
			sSQL = "SELECT Topic FROM Dictionary WHERE Topic LIKE @Filter"

		End If

		Cursor.Current = Cursors.WaitCursor

		Dim sConnectionString As String

		sConnectionString = "Persist Security Info=False; Data Source=" & objDictionary.Path & "; Password=" & objDictionary.Password & ";"

		Dim objConnection As SqlCeConnection
		Dim objCommand As SqlCeCommand
		Dim objDataReader As SqlCeDataReader

		Try

DoTopicsAgain:

			objConnection = New SqlCeConnection(sConnectionString)

			objConnection.Open()

			objCommand = New SqlCeCommand(sSQL, objConnection)

			' The H1-999 and G1-999 queries carry no parameter, so one is added only when a
			' pattern was built.
			If sPattern.Length > 0 Then objCommand.Parameters.Add(New SqlCeParameter("@Filter", sPattern))

			objDataReader = objCommand.ExecuteReader(CommandBehavior.SingleResult)

			Do While objDataReader.Read()

				objComboBox.Items.Add(objDataReader.Item("Topic"))

			Loop

		Catch objException As Exception

			' Errors that are not retried produce no message, and the box is shown with whatever
			' topics were read.
			If SqlCeExceptionTryAgain(objException) Then

				If Not objDataReader Is Nothing Then objDataReader.Close()
				If Not objConnection Is Nothing Then objConnection.Close()
				' Clearing before the retry keeps topics read before the failure from being listed
				' twice.
				objComboBox.Items.Clear()
				GoTo DoTopicsAgain

			End If

		Finally

			If Not objDataReader Is Nothing Then objDataReader.Close()
			If Not objConnection Is Nothing Then objConnection.Close()

		End Try

		With objComboBox

			.Enabled = True
			.Visible = True

		End With

		If Not objCommand Is Nothing Then objCommand.Dispose()
		If Not objDataReader Is Nothing Then objDataReader.Dispose()
		If Not objConnection Is Nothing Then objConnection.Dispose()

		Cursor.Current = Cursors.Default

	End Sub

	''' <summary>
	''' Lists the base names of the .rtf files in g_sNotesPath, sorted. If the folder cannot be
	''' listed, the routine exits with the box cleared, hidden and disabled.
	''' </summary>
	Public Sub FillFilesComboBox(ByRef objComboBox As ComboBox)

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

		End With

		Dim astrFiles() As String
		Dim sFile As String

		Try

			astrFiles = Directory.GetFiles(g_sNotesPath, "*.rtf")

		Catch objException As Exception

			Exit Sub

		End Try

		If astrFiles.Length > 0 Then

			Array.Sort(astrFiles)

			For Each sFile In astrFiles

				objComboBox.Items.Add(Path.GetFileNameWithoutExtension(sFile))

			Next

		End If

		With objComboBox

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Lists the base names of the .brp files in g_sAppPath. As with the notes list, a listing
	''' failure leaves the box cleared, hidden and disabled.
	''' </summary>
	Public Sub FillReadingsComboBox(ByRef objComboBox As ComboBox)

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

		End With

		Dim astrFiles() As String
		Dim sFile As String

		Try

			astrFiles = Directory.GetFiles(g_sAppPath, "*.brp")

		Catch objException As Exception

			Exit Sub

		End Try

		If astrFiles.Length > 0 Then

			Array.Sort(astrFiles)

			For Each sFile In astrFiles

				objComboBox.Items.Add(Path.GetFileNameWithoutExtension(sFile))

			Next

		End If

		With objComboBox

			.Enabled = True
			.Visible = True

		End With

	End Sub

	''' <summary>
	''' Lists the verse numbers the current Bible holds for one book and chapter, reading them
	''' through the BookChapterVerseIndex index rather than a SQL query.
	''' </summary>
	Public Sub FillVersesComboBox(ByRef objComboBox As ComboBox, nBookID As Integer, nChapter As Integer)

		Dim sConnectionString As String

		If g_sBibleKey.Length = 0 Then Exit Sub

		Dim objBible As VolumeClass

		If g_sBibleKey = "Compare" Then

			objBible = Bibles(g_sTranslation)

		ElseIf g_sBibleKey = "Parallel" Then

			objBible = Bibles(g_sParallel1)

		Else

			objBible = Bibles(g_sBibleKey)

		End If

		With objComboBox

			.Visible = False
			.Enabled = False

			.Items.Clear()

		End With

		sConnectionString = "Persist Security Info=False; Data Source=" & objBible.Path & "; Password=" & objBible.Password & ";"

		Dim objConnection As SqlCeConnection
		Dim objCommand As SqlCeCommand
		Dim objDataReader As SqlCeDataReader

		' aArgs holds the two leading key values of the index: book, then chapter.
		Dim aArgs(1) As Object

		Try

DoVerseAgain:

			objConnection = New SqlCeConnection(sConnectionString)

			objConnection.Open()

			aArgs(0) = nBookID
			aArgs(1) = nChapter

			objCommand = objConnection.CreateCommand

			With objCommand

				' TableDirect opens the Bible table itself. SetRange with the same start and end
				' key, both inclusive, limits rows to exactly this book and chapter; book 43 and
				' chapter 3 give the verses of John 3 in index order.
				.CommandType = CommandType.TableDirect
				.CommandText = "Bible"

				.IndexName = "BookChapterVerseIndex"
				.SetRange(DbRangeOptions.InclusiveStart Or DbRangeOptions.InclusiveEnd, aArgs, aArgs)

			End With

			objDataReader = objCommand.ExecuteReader()
			' Seek positions the reader on the first row equal to the key, and Read then walks the
			' range.
			objDataReader.Seek(DbSeekOptions.FirstEqual, aArgs)

			Do While objDataReader.Read()

				objComboBox.Items.Add(objDataReader.Item("Verse"))

			Loop

		Catch objException As Exception

			If SqlCeExceptionTryAgain(objException) Then

				If Not objDataReader Is Nothing Then objDataReader.Close()
				If Not objConnection Is Nothing Then objConnection.Close()
				' Cleared so that a retry does not add verses already read a second time.
				objComboBox.Items.Clear()
				GoTo DoVerseAgain

			End If

		Finally

			If Not objDataReader Is Nothing Then objDataReader.Close()
			If Not objConnection Is Nothing Then objConnection.Close()

		End Try

		With objComboBox

			.Enabled = True
			.Visible = True

		End With

		If Not objCommand Is Nothing Then objCommand.Dispose()
		If Not objDataReader Is Nothing Then objDataReader.Dispose()
		If Not objConnection Is Nothing Then objConnection.Dispose()

	End Sub

	Public Sub FillVersesListBox(ByRef objListBox As ListBox, nBookID As Integer, nChapter As Integer)

		Dim sConnectionString As String

		If g_sBibleKey.Length = 0 Then Exit Sub

		With objListBox

			.Visible = False
			.Enabled = False

			objListBox.Items.Clear()

		End With

		Dim objBible As VolumeClass

		If g_sBibleKey = "Compare" Then

			objBible = Bibles(g_sTranslation)

		ElseIf g_sBibleKey = "Parallel" Then

			objBible = Bibles(g_sParallel1)

		Else

			objBible = Bibles(g_sBibleKey)

		End If

		sConnectionString = "Persist Security Info=False; Data Source=" & objBible.Path & "; Password=" & objBible.Password & ";"

		Dim objConnection As SqlCeConnection
		Dim objCommand As SqlCeCommand
		Dim objDataReader As SqlCeDataReader

		Dim aArgs(1) As Object

		Try

DoVerseAgain:

			objConnection = New SqlCeConnection(sConnectionString)

			objConnection.Open()

			aArgs(0) = nBookID
			aArgs(1) = nChapter

			objCommand = objConnection.CreateCommand

			With objCommand

				.CommandType = CommandType.TableDirect
				.CommandText = "Bible"

				.IndexName = "BookChapterVerseIndex"

				.SetRange(DbRangeOptions.InclusiveStart Or DbRangeOptions.InclusiveEnd, aArgs, aArgs)

			End With

			objDataReader = objCommand.ExecuteReader()
			' Uses the same seek-and-range read as FillVersesComboBox, filling a ListBox instead.
			objDataReader.Seek(DbSeekOptions.FirstEqual, aArgs)

			Do While objDataReader.Read()

				objListBox.Items.Add(objDataReader.Item("Verse"))

			Loop

		Catch objException As Exception

			If SqlCeExceptionTryAgain(objException) Then

				If Not objDataReader Is Nothing Then objDataReader.Close()
				If Not objConnection Is Nothing Then objConnection.Close()
				objListBox.Items.Clear()
				GoTo DoVerseAgain

			End If

		Finally

			If Not objDataReader Is Nothing Then objDataReader.Close()
			If Not objConnection Is Nothing Then objConnection.Close()

		End Try

		With objListBox

			.Enabled = True
			.Visible = True

		End With

		If Not objCommand Is Nothing Then objCommand.Dispose()
		If Not objDataReader Is Nothing Then objDataReader.Dispose()
		If Not objConnection Is Nothing Then objConnection.Dispose()

	End Sub

End Module
