Imports System.Data.SqlServerCe
Imports System.Reflection
Imports Lantaro.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program in a temporary folder as Sub Main and MainForm_Load do, makes small modules
''' in the formats the program reads, and answers the dialogs a job opens.
''' </summary>
Public Module Host

    Public Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "pes-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>Runs each statement on the file, creating the database first when it is missing.</summary>
    Public Sub Execute(ByVal sFile As String, ByVal ParamArray asSQL() As String)
        If Not File.Exists(sFile) Then
            Using oEngine As New SqlCeEngine("Data Source=" & sFile)
                oEngine.CreateDatabase()
            End Using
        End If
        Using oConnection As New SqlCeConnection("Data Source=" & sFile)
            oConnection.Open()
            For Each sSQL As String In asSQL
                Using oCommand As New SqlCeCommand(sSQL, oConnection)
                    oCommand.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Inserts rows of nColumns values each into the table, as parameters.</summary>
    Public Sub Insert(ByVal sFile As String, ByVal sTable As String, ByVal nColumns As Integer, ByVal ParamArray aValues() As Object)
        Using oConnection As New SqlCeConnection("Data Source=" & sFile)
            oConnection.Open()
            For nRow As Integer = 0 To aValues.Length - 1 Step nColumns
                Using oCommand As New SqlCeCommand("", oConnection)
                    Dim asNames As New List(Of String)
                    For n As Integer = 0 To nColumns - 1
                        asNames.Add("@p" & n)
                        oCommand.Parameters.Add(New SqlCeParameter("@p" & n, aValues(nRow + n)))
                    Next
                    oCommand.CommandText = "INSERT INTO " & sTable & " VALUES (" & String.Join(", ", asNames) & ")"
                    oCommand.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>A Bible module; aVerses holds Book, Chapter, Verse, Scripture for each verse.</summary>
    Public Function MakeBible(ByVal sFolder As String, ByVal sAbbreviation As String, ByVal bOT As Boolean, ByVal bNT As Boolean, ByVal ParamArray aVerses() As Object) As String
        Dim sFile As String = Path.Combine(sFolder, sAbbreviation & ".bbl")
        Execute(sFile, "CREATE TABLE Details (Description NVARCHAR(255), Abbreviation NVARCHAR(50), Font NVARCHAR(50), OT BIT, NT BIT, Apocrypha BIT, Strongs BIT, Comments NTEXT)", _
            "CREATE TABLE Bible (Book INT, Chapter INT, Verse INT, Scripture NTEXT)", _
            "CREATE INDEX BookChapterVerseIndex ON Bible (Book, Chapter, Verse)")
        Insert(sFile, "Details", 8, sAbbreviation & " Bible", sAbbreviation, "DEFAULT", bOT, bNT, False, True, "About " & sAbbreviation)
        Insert(sFile, "Bible", 4, aVerses)
        Return sFile
    End Function

    ''' <summary>A commentary module; aEntries holds Book, Chapter, StartVerse, EndVerse, Comments.</summary>
    Public Function MakeCommentary(ByVal sFolder As String, ByVal sAbbreviation As String, ByVal ParamArray aEntries() As Object) As String
        Dim sFile As String = Path.Combine(sFolder, sAbbreviation & ".cmt")
        Execute(sFile, "CREATE TABLE Details (Description NVARCHAR(255), Abbreviation NVARCHAR(50), Comments NTEXT)", _
            "CREATE TABLE Commentary (Book INT, Chapter INT, StartVerse INT, EndVerse INT, Comments NTEXT)", _
            "CREATE INDEX BookChapterVerseIndex ON Commentary (Book, Chapter, StartVerse)")
        Insert(sFile, "Details", 3, sAbbreviation & " Commentary", sAbbreviation, "About " & sAbbreviation)
        Insert(sFile, "Commentary", 5, aEntries)
        Return sFile
    End Function

    ''' <summary>A dictionary module; aTopics holds Topic, Definition pairs.</summary>
    Public Function MakeDictionary(ByVal sFolder As String, ByVal sAbbreviation As String, ByVal bStrongs As Boolean, ByVal ParamArray aTopics() As Object) As String
        Dim sFile As String = Path.Combine(sFolder, sAbbreviation & ".dct")
        Execute(sFile, "CREATE TABLE Details (Description NVARCHAR(255), Abbreviation NVARCHAR(50), Strongs BIT, Comments NTEXT)", _
            "CREATE TABLE Dictionary (Topic NVARCHAR(100), Definition NTEXT)", _
            "CREATE INDEX TopicIndex ON Dictionary (Topic)")
        Insert(sFile, "Details", 4, sAbbreviation & " Dictionary", sAbbreviation, bStrongs, "About " & sAbbreviation)
        Insert(sFile, "Dictionary", 2, aTopics)
        Return sFile
    End Function

    ''' <summary>A devotional module; aDays holds Month, Day, Devotion.</summary>
    Public Function MakeDevotional(ByVal sFolder As String, ByVal sAbbreviation As String, ByVal ParamArray aDays() As Object) As String
        Dim sFile As String = Path.Combine(sFolder, sAbbreviation & ".dev")
        Execute(sFile, "CREATE TABLE Details (Description NVARCHAR(255), Abbreviation NVARCHAR(50), Comments NTEXT)", _
            "CREATE TABLE Devotional (Month INT, Day INT, Devotion NTEXT)", _
            "CREATE INDEX MonthDayIndex ON Devotional (Month, Day)")
        Insert(sFile, "Details", 3, sAbbreviation & " Devotional", sAbbreviation, "About " & sAbbreviation)
        Insert(sFile, "Devotional", 3, aDays)
        Return sFile
    End Function

    ''' <summary>Starts the program with its exe's folder at sFolder, as Sub Main does, and shows the main window.</summary>
    Public Function Start(ByVal sFolder As String) As MainForm
        ForgetForms()
        g_sAppPath = sFolder
        g_sConfigPath = sFolder & "\PocketeSword.config"
        FormMain = New MainForm
        FormMain.Show()
        Application.DoEvents()
        Return FormMain
    End Function

    ''' <summary>Closes the main window, which saves the settings, and lets the next start make its forms anew.</summary>
    Public Sub [Stop]()
        If FormMain IsNot Nothing Then
            FormMain.Close()
            FormMain.Dispose()
            Application.DoEvents()
        End If
        ForgetForms()
    End Sub

    ''' <summary>Gives the program's globals the values a new process starts with.</summary>
    Private Sub ForgetForms()
        Dim oModule As Type = GetType(MainForm).Assembly.GetType("Pocket_e_Sword.MainModule")
        For Each oField As FieldInfo In oModule.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
            If Not oField.IsLiteral AndAlso Not oField.IsInitOnly Then oField.SetValue(Nothing, If(oField.FieldType.IsValueType, Activator.CreateInstance(oField.FieldType), Nothing))
        Next
        oModule.TypeInitializer.Invoke(Nothing, Nothing)
    End Sub

    ''' <summary>Runs act on the first visible form of type T once it is shown (a dialog's own message loop runs it).</summary>
    Public Sub WhenShown(Of T As Form)(ByVal act As Action(Of T))
        Dim oTimer As New Timer With {.Interval = 20}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        If TypeOf oForm Is T AndAlso oForm.Visible Then
                                            oTimer.Stop()
                                            oTimer.Dispose()
                                            act(DirectCast(oForm, T))
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>Answers the next message box (Mono's MessageBoxForm), or with bEvery each one until the
    ''' timer given back is disposed, with the button sButton, keeping its text in asTexts.</summary>
    Public Function AnswerMessageBox(ByVal sButton As String, Optional ByVal asTexts As List(Of String) = Nothing, Optional ByVal bEvery As Boolean = False) As Timer
        Dim oTimer As New Timer With {.Interval = 20}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        If oForm.Visible AndAlso oForm.GetType().Name = "MessageBoxForm" Then
                                            If Not bEvery Then oTimer.Dispose()
                                            If asTexts IsNot Nothing Then asTexts.Add(oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm))
                                            For Each oControl As Control In oForm.Controls
                                                If TypeOf oControl Is Button AndAlso oControl.Text.Replace("&", "") = sButton Then DirectCast(oControl, Button).PerformClick()
                                            Next
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    ''' <summary>Raises a control's event the way Windows Forms does, through its protected method sMethod (OnClick, OnMouseUp, ...).</summary>
    Public Sub Raise(ByVal oControl As Object, ByVal sMethod As String, Optional ByVal e As EventArgs = Nothing)
        oControl.GetType().GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oControl, New Object() {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Clicks a control the way a tap does, through its protected OnClick.</summary>
    Public Sub Tap(ByVal oControl As Control)
        Raise(oControl, "OnClick")
    End Sub

    ''' <summary>Picks a radio button as a tap does: it takes the focus, then the click.</summary>
    Public Sub TapRadio(ByVal oButton As RadioButton)
        oButton.Focus()
        Tap(oButton)
    End Sub

    ''' <summary>Taps the control found at oControl's centre on its form, once that point is inside the
    ''' form's client area and the control found there is oControl itself, uncovered.</summary>
    Public Sub TapWhereShown(ByVal oControl As Control)
        Dim oFound As Control = oControl.FindForm()
        Dim oPoint As Drawing.Point = oFound.PointToClient(oControl.PointToScreen(New Drawing.Point(oControl.Width \ 2, oControl.Height \ 2)))
        Assert.True(oFound.ClientRectangle.Contains(oPoint), oControl.Text & " lies outside the client area")
        Dim oChild As Control = oFound.GetChildAtPoint(oPoint, GetChildAtPointSkip.Invisible)
        Do While oChild IsNot Nothing AndAlso oFound IsNot oControl
            oPoint = oChild.PointToClient(oFound.PointToScreen(oPoint))
            oFound = oChild
            oChild = oFound.GetChildAtPoint(oPoint, GetChildAtPointSkip.Invisible)
        Loop
        Assert.Same(oControl, oFound)
        Tap(oControl)
    End Sub

    ''' <summary>The PictureButtons on a form, in the order its constructor adds them.</summary>
    Public Function PictureButtons(ByVal oForm As Control) As List(Of PictureButton)
        Dim aButtons As New List(Of PictureButton)
        For Each oControl As Control In oForm.Controls
            If TypeOf oControl Is PictureButton Then aButtons.Add(DirectCast(oControl, PictureButton))
            aButtons.AddRange(PictureButtons(oControl))
        Next
        Return aButtons
    End Function

    ''' <summary>Presses a toolbar button, as the ToolBar raises ButtonClick for a tap.</summary>
    Public Sub Press(ByVal oButton As ToolBarButton)
        Raise(oButton.Parent, "OnButtonClick", New ToolBarButtonClickEventArgs(oButton))
    End Sub

    ''' <summary>The text a viewer shows.</summary>
    Public Function Shown(ByVal oViewer As HTMLViewer) As String
        Return oViewer.Controls(0).Text
    End Function

    ''' <summary>Clicks the viewer's first link to sTarget with the left button, where the link's text stands on screen.</summary>
    Public Sub ClickLink(ByVal oViewer As HTMLViewer, ByVal sTarget As String)
        Dim oBox As RichTextBox = DirectCast(oViewer.Controls(0), RichTextBox)
        Dim oLinks As IList = GetType(HTMLViewer).GetField("links", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oViewer)
        For Each oMark As Object In oLinks
            If oMark.GetType().GetField("Name", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oMark) = sTarget Then
                Dim nStart As Integer = oMark.GetType().GetField("Start", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oMark)
                oBox.Select(nStart, 0)
                oBox.ScrollToCaret()
                Application.DoEvents()
                Dim oPoint As Drawing.Point = oBox.GetPositionFromCharIndex(nStart)
                Raise(oBox, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, oPoint.X + 2, oPoint.Y + 3, 0))
                Return
            End If
        Next
        Throw New ArgumentException("No link to " & sTarget)
    End Sub

End Module
