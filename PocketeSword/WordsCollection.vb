''' <summary>
''' Tallies how often each string is added. Each description passed to Add becomes one WordClass
''' entry, keyed by that description, and adding it again raises its Count instead of creating a
''' second entry. WordsCollection keeps these entries in a NameObjectCollectionBase and lets callers
''' read them by key or by position. The nested enumerator walks the entries by position, from 0 up
''' to the last entry, using the integer indexer.
''' </summary>
Public Class WordClass

    Private m_sDescription As String 'local copy
    Private m_nCount As Integer 'local copy
    Public Property Description() As String
        Get
            Return m_sDescription
        End Get
        Set(ByVal value As String)
            m_sDescription = value
        End Set
    End Property

    Public Property Count() As Integer
        Get
            Return m_nCount
        End Get
        Set(ByVal value As Integer)
            m_nCount = value
        End Set
    End Property
End Class

Public Class WordsCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase


    Default Public Property Item(ByVal Key As String) As WordClass
        Get
            Item = CType(BaseGet(Key), WordClass)
        End Get
        Set(ByVal Value As WordClass)
            BaseSet(Key, Value)
        End Set
    End Property
    Default Public Property Item(ByVal Index As Integer) As WordClass
        Get
            Item = CType(BaseGet(Index), WordClass)
        End Get
        Set(ByVal Value As WordClass)
            BaseSet(Index, Value)
        End Set
    End Property

    Public Function Add(ByVal Description As String) As WordClass
        On Error Resume Next
        ' A key that is not present yields Nothing, which takes the new-entry branch below.
        Dim Word As WordClass = Item(Description)
        If Word Is Nothing Then
            Word = New WordClass

            With Word
                ' A new entry starts at 1, so calling Add("a") twice leaves one entry for "a" with
                ' Count 2.
                .Count = 1
                .Description = Description
            End With
            BaseAdd(Description, Word)
        Else
            With Word
                .Count += 1
            End With
        End If
        Return Word
    End Function

    Public Sub Remove(ByVal Key As String)
        BaseRemove(Key)
    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        BaseRemoveAt(Index)
    End Sub

ReadOnly Property AllKeys() As String()

        Get
            AllKeys = BaseGetAllKeys()
        End Get

    End Property


    Public Sub Clear()
        BaseClear()
    End Sub

    ''' <summary>
    ''' Each item this enumerator returns through Current is the WordClass at the current position.
    ''' </summary>
    Public Function GetEnumerator() As WordsCollectionEnumerator
        GetEnumerator = New WordsCollectionEnumerator(Me)
    End Function

    Public Class WordsCollectionEnumerator
        Implements IEnumerator

        ''' <summary>
        ''' Starting at -1 places the enumerator before the first entry, so MoveNext must be called
        ''' before Current is read.
        ''' </summary>
        Dim intPosition As Integer = -1
        Private Target As WordsCollection

        Public Sub New(ByVal EnumerationTarget As WordsCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                Current = Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            ' With 3 entries, MoveNext moves to positions 0, 1 and 2, then returns False and
            ' leaves the position at 2.
            If intPosition < Target.Count - 1 Then
                intPosition = intPosition + 1
                MoveNext = True
            Else
                MoveNext = False
            End If
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            intPosition = -1
        End Sub
    End Class
End Class
