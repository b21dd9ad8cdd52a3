' -----------------------------------------------------------------------------------------------
' System.Data.SqlServerCe: a STAND-IN for SQL Server Compact's ADO.NET provider.
'
' The real provider runs on a Windows-only native engine that cannot be had here, so this small
' replacement hands all the work to SQLite through Mono.Data.Sqlite (Debian's
' libmono-sqlite4.0-cil, over libsqlite3). It carries only the members Pocket e-Sword calls, in the
' form it calls them, written from those callers and from SQL Server Compact's documented
' behaviour:
'   - SQL text passes through to SQLite. Two dialect points are translated: a column
'     "INT IDENTITY(1,1) PRIMARY KEY" becomes an auto-numbered INTEGER PRIMARY KEY, and
'     "@@IDENTITY" becomes last_insert_rowid(), returned by ExecuteScalar as a Decimal.
'   - Text compares case-insensitively (SQL Server Compact's default collation): text columns of
'     tables created here get COLLATE NOCASE, and TableDirect ranges and Seek compare text without
'     case (ASCII letters, as SQLite's NOCASE does).
'   - TableDirect with IndexName and SetRange reads the rows whose leading index columns fall in
'     the range (equal start and end keys: equal to them), in index order. Seek FirstEqual and
'     LastEqual make the next Read return the first or last matching row, or throw.
'   - Values come back as the program casts them: INT as Integer, BIT as Boolean, text as String.
'   - Every failure surfaces as a SqlCeException with Errors(0) set. NativeError is 25017 only
'     when the file is busy (SQLite BUSY or LOCKED); the other numbers are this stand-in's own.
' -----------------------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Imports System.Collections
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>Range options of SqlCeCommand.SetRange (the bounds are always taken inclusively).</summary>
    <Flags>
    Public Enum DbRangeOptions
        [Default] = 0
        InclusiveStart = 1
        InclusiveEnd = 2
    End Enum

    ''' <summary>Where SqlCeDataReader.Seek places the reader, relative to the given index key.</summary>
    Public Enum DbSeekOptions
        FirstEqual = 1
        LastEqual = 2
    End Enum

    ''' <summary>One error of a SqlCeException.</summary>
    Public NotInheritable Class SqlCeError
        Friend Sub New(message As String, nativeError As Integer, parameter As String)
            Me.Message = message
            Me.NativeError = nativeError
            Me.ErrorParameters = New String() {If(parameter, ""), "", ""}
        End Sub

        Public ReadOnly Property HResult As Integer = -2147467259 ' E_FAIL
        Public ReadOnly Property Message As String
        Public ReadOnly Property NativeError As Integer
        Public ReadOnly Property Source As String = "System.Data.SqlServerCe (SQLite stand-in)"
        Public ReadOnly Property ErrorParameters As String()
        Public ReadOnly Property NumericErrorParameters As Integer() = New Integer() {0, 0, 0}
    End Class

    ''' <summary>The errors of a SqlCeException (always at least one).</summary>
    Public NotInheritable Class SqlCeErrorCollection
        Implements IEnumerable

        Private ReadOnly _errors As New List(Of SqlCeError)

        Friend Sub New(firstError As SqlCeError)
            _errors.Add(firstError)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As SqlCeError
            Get
                Return _errors(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _errors.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _errors.GetEnumerator()
        End Function
    End Class

    ''' <summary>The one exception type every failure of this provider surfaces as.</summary>
    Public Class SqlCeException
        Inherits DbException

        Friend Sub New(message As String, nativeError As Integer, parameter As String, inner As Exception)
            MyBase.New(message, inner)
            Errors = New SqlCeErrorCollection(New SqlCeError(message, nativeError, parameter))
            HResult = Errors(0).HResult
        End Sub

        Public ReadOnly Property Errors As SqlCeErrorCollection

        Public ReadOnly Property NativeError As Integer
            Get
                Return Errors(0).NativeError
            End Get
        End Property
    End Class

    ''' <summary>Shared helpers: errors, connection strings, value conversion and comparison.</summary>
    Friend NotInheritable Class CeShared

        Friend Const NativeBusy As Integer = 25017          ' the file is busy: worth a retry
        Friend Const NativeGeneral As Integer = 25900       ' anything SQLite or the stand-in refused
        Friend Const NativeFileNotFound As Integer = 25901
        Friend Const NativeFileExists As Integer = 25902
        Friend Const NativeNotOpen As Integer = 25903
        Friend Const NativeNoIndex As Integer = 25904
        Friend Const NativeSeekNotFound As Integer = 25905
        Friend Const NativeNoData As Integer = 25906
        Friend Const NativeNoColumn As Integer = 25907

        Private Sub New()
        End Sub

        Friend Shared Function Fail(message As String, nativeError As Integer, Optional parameter As String = "") As SqlCeException
            Return New SqlCeException(message, nativeError, parameter, Nothing)
        End Function

        ''' <summary>Turns any failure into a SqlCeException; SQLite's BUSY and LOCKED become 25017.</summary>
        Friend Shared Function Wrap(ex As Exception, file As String) As SqlCeException
            Dim ce = TryCast(ex, SqlCeException)
            If ce IsNot Nothing Then Return ce
            Dim native = NativeGeneral
            Dim sx = TryCast(ex, SqliteException)
            If sx IsNot Nothing Then
                Dim code = CInt(sx.ErrorCode)
                If code = 5 OrElse code = 6 Then native = NativeBusy ' SQLITE_BUSY, SQLITE_LOCKED
            End If
            Return New SqlCeException(ex.Message, native, file, ex)
        End Function

        ''' <summary>The file named by a connection string's Data Source, with "\" made "/" here.</summary>
        Friend Shared Function DataSourceOf(connectionString As String) As String
            Dim b As New DbConnectionStringBuilder()
            Try
                b.ConnectionString = connectionString
            Catch ex As Exception
                Throw Wrap(ex, "")
            End Try
            Dim value As Object = Nothing
            If Not b.TryGetValue("Data Source", value) OrElse CStr(value).Trim().Length = 0 Then
                Throw Fail("The connection string names no Data Source.", NativeGeneral)
            End If
            Dim file = CStr(value).Trim()
            If Path.DirectorySeparatorChar <> "\"c Then file = file.Replace("\"c, Path.DirectorySeparatorChar)
            Return file
        End Function

        ''' <summary>Values as SQL Server Compact hands them out: SQLite's 64-bit integers as Integer
        ''' unless the column is declared BIGINT (Mono.Data.Sqlite already gives INT as Integer,
        ''' BIT as Boolean and text as String).</summary>
        Friend Shared Function ValueOut(value As Object, declaredType As String) As Object
            If TypeOf value Is Long Then
                Dim n = CLng(value)
                If n >= Integer.MinValue AndAlso n <= Integer.MaxValue AndAlso
                   (declaredType Is Nothing OrElse declaredType.IndexOf("BIG", StringComparison.OrdinalIgnoreCase) < 0) Then
                    Return CInt(n)
                End If
            End If
            Return value
        End Function

        ''' <summary>Orders two values as SQLite does (NULL, numbers, text), text without regard
        ''' to the case of ASCII letters (SQLite's NOCASE).</summary>
        Friend Shared Function CompareValues(a As Object, b As Object) As Integer
            Dim ra = Rank(a), rb = Rank(b)
            If ra <> rb Then Return ra.CompareTo(rb)
            Select Case ra
                Case 0
                    Return 0
                Case 1
                    If IsIntegral(a) AndAlso IsIntegral(b) Then Return Convert.ToInt64(a).CompareTo(Convert.ToInt64(b))
                    Return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b))
                Case Else
                    Return String.CompareOrdinal(FoldAscii(a.ToString()), FoldAscii(b.ToString()))
            End Select
        End Function

        Private Shared Function Rank(v As Object) As Integer
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0
            If IsIntegral(v) OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return 1
            Return 2
        End Function

        Private Shared Function IsIntegral(v As Object) As Boolean
            Return TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse
                   TypeOf v Is SByte OrElse TypeOf v Is UShort OrElse TypeOf v Is UInteger OrElse TypeOf v Is Boolean
        End Function

        Private Shared Function FoldAscii(s As String) As String
            Dim sb As New StringBuilder(s)
            For i = 0 To sb.Length - 1
                If sb(i) >= "A"c AndAlso sb(i) <= "Z"c Then sb(i) = ChrW(AscW(sb(i)) + 32)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Quotes an SQLite identifier.</summary>
        Friend Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function
    End Class

    ''' <summary>A connection to one database file, opened through SQLite.</summary>
    Public Class SqlCeConnection
        Implements IDisposable

        Private ReadOnly _file As String
        Private _conn As SqliteConnection

        ''' <summary>Data Source names the file; Persist Security Info and Password are accepted and
        ''' ignored (SQLite files carry no password).</summary>
        Public Sub New(connectionString As String)
            _file = CeShared.DataSourceOf(connectionString)
        End Sub

        Public Sub Open()
            If _conn IsNot Nothing Then Exit Sub
            If Not File.Exists(_file) Then
                Throw CeShared.Fail("The database file cannot be found: " & _file, CeShared.NativeFileNotFound, _file)
            End If
            Dim conn As SqliteConnection = Nothing
            Try
                ' FailIfMissing keeps SQLite from making an empty file under a name it cannot find;
                ' a 2 second busy wait mirrors SQL Server Compact's default lock timeout.
                conn = New SqliteConnection("Data Source=" & _file & ";Version=3;FailIfMissing=True;Default Timeout=2")
                conn.Open()
                _conn = conn
            Catch ex As Exception
                If conn IsNot Nothing Then conn.Dispose()
                Throw CeShared.Wrap(ex, _file)
            End Try
        End Sub

        Public Sub Close()
            If _conn Is Nothing Then Exit Sub
            Dim conn = _conn
            _conn = Nothing
            Try
                conn.Dispose()
            Catch ex As Exception
                Throw CeShared.Wrap(ex, _file)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function CreateCommand() As SqlCeCommand
            Return New SqlCeCommand("", Me)
        End Function

        Friend ReadOnly Property FilePath As String
            Get
                Return _file
            End Get
        End Property

        Friend ReadOnly Property Native As SqliteConnection
            Get
                If _conn Is Nothing Then Throw CeShared.Fail("The connection is not open.", CeShared.NativeNotOpen, _file)
                Return _conn
            End Get
        End Property
    End Class

    ''' <summary>Creates database files.</summary>
    Public Class SqlCeEngine
        Implements IDisposable

        Private ReadOnly _file As String

        Public Sub New(connectionString As String)
            _file = CeShared.DataSourceOf(connectionString)
        End Sub

        ''' <summary>Creates the empty database file; throws if it exists already.</summary>
        Public Sub CreateDatabase()
            If File.Exists(_file) Then
                Throw CeShared.Fail("The database file already exists: " & _file, CeShared.NativeFileExists, _file)
            End If
            Try
                File.Create(_file).Dispose() ' SQLite takes an empty file as an empty database
            Catch ex As Exception
                Throw CeShared.Wrap(ex, _file)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SqlCeParameter
        Public Sub New(parameterName As String, value As Object)
            Me.ParameterName = parameterName
            Me.Value = value
        End Sub

        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class SqlCeParameterCollection
        Private ReadOnly _items As New List(Of SqlCeParameter)

        Friend Sub New()
        End Sub

        Public Function Add(value As SqlCeParameter) As SqlCeParameter
            _items.Add(value)
            Return value
        End Function

        Public Function AddWithValue(parameterName As String, value As Object) As SqlCeParameter
            Return Add(New SqlCeParameter(parameterName, value))
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub

        Friend ReadOnly Property Items As List(Of SqlCeParameter)
            Get
                Return _items
            End Get
        End Property
    End Class

    ''' <summary>An SQL statement (CommandType.Text) or a table read through an index
    ''' (CommandType.TableDirect, CommandText = table name).</summary>
    Public Class SqlCeCommand
        Implements IDisposable

        Private Shared ReadOnly IdentityColumn As New Regex(
            "\bINT(?:EGER)?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)\s*(?:NOT\s+NULL\s+)?PRIMARY\s+KEY",
            RegexOptions.IgnoreCase)
        Private Shared ReadOnly TextType As New Regex(
            "(?<=[\w\]""`]\s+)(?>(?:N?VARCHAR|N?CHAR|NTEXT|TEXT)\b(?:\s*\(\s*(?:\d+|MAX)\s*\))?)(?!\s*COLLATE\b)",
            RegexOptions.IgnoreCase)
        Private Shared ReadOnly CreateTable As New Regex("^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase)
        Private Shared ReadOnly AtAtIdentity As New Regex("@@IDENTITY\b", RegexOptions.IgnoreCase)

        Private _connection As SqlCeConnection
        Private _rangeStart As Object()
        Private _rangeEnd As Object()

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As SqlCeConnection)
            Me.CommandText = commandText
            _connection = connection
        End Sub

        Public Property CommandText As String = ""
        Public Property CommandType As Global.System.Data.CommandType = Global.System.Data.CommandType.Text
        Public Property IndexName As String = ""
        Public ReadOnly Property Parameters As New SqlCeParameterCollection()

        ''' <summary>Limits a TableDirect read to the rows whose leading IndexName columns lie between
        ''' the start and end keys (Nothing: no bound). The bounds count as inclusive whatever the
        ''' options say, so equal start and end keys select the rows equal to them.</summary>
        Public Sub SetRange(rangeOptions As DbRangeOptions, startData As Object(), endData As Object())
            _rangeStart = startData
            _rangeEnd = endData
        End Sub

        Public Function ExecuteReader() As SqlCeDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(behavior As CommandBehavior) As SqlCeDataReader
            Dim maxRows = If((behavior And CommandBehavior.SingleRow) <> 0, 1, Integer.MaxValue)
            Try
                If CommandType = Global.System.Data.CommandType.TableDirect Then Return ReadTable()
                Using cmd = NewSqlite(Translate(CommandText))
                    Return Materialize(cmd, maxRows, Nothing)
                End Using
            Catch ex As Exception
                Throw CeShared.Wrap(ex, FileOf())
            End Try
        End Function

        ''' <summary>The first column of the first row, or Nothing; @@IDENTITY comes as Decimal (numeric), as from SQL Server Compact.</summary>
        Public Function ExecuteScalar() As Object
            Try
                Dim result As Object = Nothing
                Using cmd = NewSqlite(Translate(CommandText))
                    Using r = cmd.ExecuteReader()
                        If r.Read() AndAlso r.FieldCount > 0 Then result = CeShared.ValueOut(r.GetValue(0), r.GetDataTypeName(0))
                    End Using
                End Using
                If AtAtIdentity.IsMatch(CommandText) AndAlso result IsNot Nothing AndAlso Not TypeOf result Is DBNull Then
                    result = Convert.ToDecimal(result)
                End If
                Return result
            Catch ex As Exception
                Throw CeShared.Wrap(ex, FileOf())
            End Try
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Using cmd = NewSqlite(Translate(CommandText))
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Throw CeShared.Wrap(ex, FileOf())
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _connection = Nothing
        End Sub

        Private Function FileOf() As String
            Return If(_connection Is Nothing, "", _connection.FilePath)
        End Function

        ''' <summary>SQL Server Compact's dialect points, said in SQLite's.</summary>
        Private Shared Function Translate(sql As String) As String
            If sql Is Nothing Then Return ""
            If CreateTable.IsMatch(sql) Then
                sql = IdentityColumn.Replace(sql, "INTEGER PRIMARY KEY AUTOINCREMENT")
                Dim open = sql.IndexOf("("c)
                If open > 0 Then sql = sql.Substring(0, open) & TextType.Replace(sql.Substring(open), "$0 COLLATE NOCASE")
            End If
            Return AtAtIdentity.Replace(sql, "last_insert_rowid()")
        End Function

        Private Function NewSqlite(sql As String) As SqliteCommand
            If _connection Is Nothing Then Throw CeShared.Fail("The command has no connection.", CeShared.NativeNotOpen)
            Dim cmd As New SqliteCommand(sql, _connection.Native)
            For Each p In Parameters.Items
                cmd.Parameters.Add(New SqliteParameter(p.ParameterName, If(p.Value, DBNull.Value)))
            Next
            Return cmd
        End Function

        ''' <summary>Runs a command and holds all its rows (so no SQLite lock outlives the call).</summary>
        Private Shared Function Materialize(cmd As SqliteCommand, maxRows As Integer, keyColumns As String()) As SqlCeDataReader
            Using r = cmd.ExecuteReader()
                Dim names(r.FieldCount - 1) As String
                For i = 0 To names.Length - 1
                    names(i) = r.GetName(i)
                Next
                Dim rows As New List(Of Object())
                While rows.Count < maxRows AndAlso r.Read()
                    Dim row(names.Length - 1) As Object
                    For i = 0 To names.Length - 1
                        row(i) = CeShared.ValueOut(r.GetValue(i), r.GetDataTypeName(i))
                    Next
                    rows.Add(row)
                End While
                Return New SqlCeDataReader(names, rows, keyColumns)
            End Using
        End Function

        ''' <summary>TableDirect: the table's rows in IndexName order, limited by SetRange.</summary>
        Private Function ReadTable() As SqlCeDataReader
            Dim table = CommandText.Trim()
            If String.IsNullOrEmpty(IndexName) Then
                Using cmd = NewSqlite("SELECT * FROM " & CeShared.Quote(table))
                    Return Materialize(cmd, Integer.MaxValue, Nothing)
                End Using
            End If

            ' The index's columns, in key order, and which of the table's columns hold text.
            Dim keyCols As New List(Of String)
            Using cmd = NewSqlite("PRAGMA index_info(" & CeShared.Quote(IndexName) & ")")
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        keyCols.Add(Convert.ToString(r.GetValue(2)))
                    End While
                End Using
            End Using
            If keyCols.Count = 0 Then
                Throw CeShared.Fail("The index " & IndexName & " was not found.", CeShared.NativeNoIndex, IndexName)
            End If
            Dim textCols As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using cmd = NewSqlite("PRAGMA table_info(" & CeShared.Quote(table) & ")")
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim t = Convert.ToString(r.GetValue(2)).ToUpperInvariant()
                        If t.Length = 0 OrElse t.Contains("CHAR") OrElse t.Contains("TEXT") OrElse t.Contains("CLOB") Then
                            textCols.Add(Convert.ToString(r.GetValue(1)))
                        End If
                    End While
                End Using
            End Using

            Dim startKey = If(_rangeStart, New Object() {})
            Dim endKey = If(_rangeEnd, New Object() {})
            If Math.Max(startKey.Length, endKey.Length) > keyCols.Count Then
                Throw CeShared.Fail("The range has more values than the index has columns.", CeShared.NativeGeneral, IndexName)
            End If

            ' Leading columns whose start and end values agree go to SQLite as equalities (so the
            ' index finds them); any bound beyond that is applied to the rows afterwards.
            Dim where As New StringBuilder()
            Dim equalPrefix = 0
            Using cmd = NewSqlite("")
                While equalPrefix < Math.Min(startKey.Length, endKey.Length) AndAlso
                      Not IsNullKey(startKey(equalPrefix)) AndAlso Not IsNullKey(endKey(equalPrefix)) AndAlso
                      CeShared.CompareValues(startKey(equalPrefix), endKey(equalPrefix)) = 0
                    Dim col = keyCols(equalPrefix)
                    where.Append(If(equalPrefix = 0, " WHERE ", " AND ")).Append(CeShared.Quote(col)).Append(" = @k").Append(equalPrefix)
                    If TypeOf startKey(equalPrefix) Is String Then where.Append(" COLLATE NOCASE")
                    equalPrefix += 1
                End While
                Dim order As New StringBuilder()
                For Each col In keyCols
                    order.Append(If(order.Length = 0, " ORDER BY ", ", ")).Append(CeShared.Quote(col))
                    If textCols.Contains(col) Then order.Append(" COLLATE NOCASE")
                Next
                cmd.CommandText = "SELECT * FROM " & CeShared.Quote(table) & where.ToString() & order.ToString()
                cmd.Parameters.Clear()
                For i = 0 To equalPrefix - 1
                    cmd.Parameters.Add(New SqliteParameter("@k" & i, startKey(i)))
                Next
                Dim reader = Materialize(cmd, Integer.MaxValue, keyCols.ToArray())
                If equalPrefix < Math.Max(startKey.Length, endKey.Length) Then
                    reader.KeepRange(If(_rangeStart Is Nothing, Nothing, startKey), If(_rangeEnd Is Nothing, Nothing, endKey))
                End If
                Return reader
            End Using
        End Function

        Private Shared Function IsNullKey(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function
    End Class

    ''' <summary>The rows a command returned, read forward; for TableDirect also Seek.</summary>
    Public Class SqlCeDataReader
        Implements IDisposable

        Private ReadOnly _ordinals As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private _rows As List(Of Object())
        Private ReadOnly _keyOrdinals As Integer()
        Private _position As Integer = -1
        Private _closed As Boolean

        Friend Sub New(names As String(), rows As List(Of Object()), keyColumns As String())
            For i = 0 To names.Length - 1
                If Not _ordinals.ContainsKey(names(i)) Then _ordinals.Add(names(i), i)
            Next
            _rows = rows
            If keyColumns IsNot Nothing Then
                _keyOrdinals = New Integer(keyColumns.Length - 1) {}
                For i = 0 To keyColumns.Length - 1
                    If Not _ordinals.TryGetValue(keyColumns(i), _keyOrdinals(i)) Then
                        Throw CeShared.Fail("The index column " & keyColumns(i) & " is not in the table.", CeShared.NativeNoIndex, keyColumns(i))
                    End If
                Next
            End If
        End Sub

        ''' <summary>Keeps only the rows whose key lies between start and end (inclusive; Nothing =
        ''' no bound).</summary>
        Friend Sub KeepRange(startKey As Object(), endKey As Object())
            _rows = _rows.FindAll(Function(row) _
                (startKey Is Nothing OrElse CompareKey(row, startKey) >= 0) AndAlso
                (endKey Is Nothing OrElse CompareKey(row, endKey) <= 0))
        End Sub

        ''' <summary>Compares a row's leading key columns with the given values (Nothing values are
        ''' not compared).</summary>
        Private Function CompareKey(row As Object(), key As Object()) As Integer
            For i = 0 To key.Length - 1
                If key(i) Is Nothing OrElse TypeOf key(i) Is DBNull Then Continue For
                Dim c = CeShared.CompareValues(row(_keyOrdinals(i)), key(i))
                If c <> 0 Then Return c
            Next
            Return 0
        End Function

        Public Function Read() As Boolean
            If _closed Then Throw CeShared.Fail("The data reader is closed.", CeShared.NativeNoData)
            If _position < _rows.Count Then _position += 1
            Return _position < _rows.Count
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                If _closed OrElse _position < 0 OrElse _position >= _rows.Count Then
                    Throw CeShared.Fail("No data exists for the row or column.", CeShared.NativeNoData, name)
                End If
                Dim ordinal As Integer
                If name Is Nothing OrElse Not _ordinals.TryGetValue(name, ordinal) Then
                    Throw CeShared.Fail("The column " & name & " was not found.", CeShared.NativeNoColumn, name)
                End If
                Return _rows(_position)(ordinal)
            End Get
        End Property

        ''' <summary>Places the reader so that the next Read returns the row the option asks for
        ''' (FirstEqual: the first row whose leading index columns equal the keys; LastEqual: the
        ''' last such row). Throws SqlCeException when there is no such row.</summary>
        Public Function Seek(seekOptions As DbSeekOptions, index As Object()) As Boolean
            If _closed Then Throw CeShared.Fail("The data reader is closed.", CeShared.NativeNoData)
            If _keyOrdinals Is Nothing Then
                Throw CeShared.Fail("Seek needs a TableDirect command with an IndexName.", CeShared.NativeNoIndex)
            End If
            Dim key = If(index, New Object() {})
            If key.Length > _keyOrdinals.Length Then
                Throw CeShared.Fail("The seek has more values than the index has columns.", CeShared.NativeGeneral)
            End If
            Dim found = -1
            For i = 0 To _rows.Count - 1
                If CompareKey(_rows(i), key) = 0 Then
                    found = i
                    If seekOptions = DbSeekOptions.FirstEqual Then Exit For
                End If
            Next
            If found < 0 Then
                Throw CeShared.Fail("No row matches the seek.", CeShared.NativeSeekNotFound)
            End If
            _position = found - 1
            Return True
        End Function

        Public Sub Close()
            _closed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
