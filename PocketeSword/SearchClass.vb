''' <summary>
''' Holds search hits as reference, translation and scripture text, stored by string key in
''' SearchesCollection. Entries keep the order they were added in, and you can reach them by key or
''' by position. The collection also keeps a cursor: SetIndex places it by key, GetNext and
''' GetPrevious move it with wraparound, and GetCurrent reads it. The nested enumerator walks
''' positions independently of that cursor.
''' </summary>
Public Class SearchClass
    Private m_sReference As String
    Public Property Reference() As String
        Get
            Return m_sReference
        End Get
        Set(ByVal Value As String)
            m_sReference = Value
        End Set
    End Property
    Private m_sTranslation As String
    Public Property Translation() As String
        Get
            Return m_sTranslation
        End Get
        Set(ByVal Value As String)
            m_sTranslation = Value
        End Set
    End Property
    Private m_sScripture As String
    Public Property Scripture() As String
        Get
            Return m_sScripture
        End Get
        Set(ByVal Value As String)
            m_sScripture = Value
        End Set
    End Property
End Class

Public Class SearchesCollection
    Inherits Collections.Specialized.NameObjectCollectionBase

    ''' <summary>
    ''' Starts at -1 before any cursor move; GetNext from -1 lands on position 0.
    ''' </summary>
    Private m_nIndex As Integer = -1
    Public Default Property Item(ByVal Key As String) As SearchClass
        Get
            Return BaseGet(Key)
        End Get
        Set(ByVal BookInst As SearchClass)
            BaseSet(Key, BookInst)
        End Set
    End Property
    Public Default Property Item(ByVal Index As Integer) As SearchClass
        Get
            Return BaseGet(Index)
        End Get
        Set(ByVal BookInst As SearchClass)
            BaseSet(Index, BookInst)
        End Set
    End Property

    ''' <summary>
    ''' Only Reference and Scripture are filled; the caller sets Translation on the returned object.
    ''' Because BaseAdd accepts duplicate keys, the key indexer then returns the first entry with
    ''' that key.
    ''' </summary>
    Public Function Add(ByVal Reference As String, ByVal Scripture As String, ByVal Key As String) As SearchClass

        Dim objSearch As New SearchClass

        With objSearch
            .Reference = Reference
            .Scripture = Scripture
        End With

        BaseAdd(Key, objSearch)

        Add = objSearch

    End Function

    Public Function GetCurrent() As SearchClass
        Return BaseGet(m_nIndex)
    End Function

    Public Function GetNext() As SearchClass
        ' Wraps to the start: with 3 entries, GetNext at position 2 returns position 0.
        If m_nIndex >= (BaseGetAllKeys().Length - 1) Then
            m_nIndex = 0
        Else
            m_nIndex = m_nIndex + 1
        End If
        Return BaseGet(m_nIndex)
    End Function

    Public Function GetPrevious() As SearchClass
        ' From position 0 or the initial -1, the cursor wraps to the last entry; an empty
        ' collection leaves it at -1.
        If m_nIndex <= 0 Then
            m_nIndex = BaseGetAllKeys().Length - 1
        Else
            m_nIndex = m_nIndex - 1
        End If
        Return BaseGet(m_nIndex)
    End Function

    ''' <summary>
    ''' Scans the keys in order, so lookup time grows with the collection. If the key is absent, the
    ''' index ends one past the last entry, and GetNext then wraps it to 0.
    ''' </summary>
    Public Sub SetIndex(ByVal Key As String)
        m_nIndex = 0
        For Each Item As String In BaseGetAllKeys()
            If Item = Key Then Exit For
            m_nIndex = m_nIndex + 1
        Next
    End Sub

    Public Sub Remove(ByVal Key As String)
        BaseRemove(Key)
    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        BaseRemoveAt(Index)
    End Sub

    Public ReadOnly Property AllKeys() As String()
        Get
            Return BaseGetAllKeys()
        End Get
    End Property

    Public Sub Clear()
        BaseClear()
    End Sub

    Public Function GetEnumerator() As SearchesCollectionEnumerator
        GetEnumerator = New SearchesCollectionEnumerator(Me)
    End Function

    Public Class SearchesCollectionEnumerator
        Implements System.Collections.IEnumerator
        ''' <summary>
        ''' Starts before the first entry; Current is only meaningful after MoveNext returns True.
        ''' </summary>
        Dim intPosition As Integer = -1
        Private Target As SearchesCollection
        Public Sub New(ByVal EnumerationTarget As SearchesCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target(intPosition)
            End Get
        End Property


        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Reads Count on every call, so the limit follows the collection's current size.
            If intPosition < Target.Count - 1 Then
                intPosition = intPosition + 1
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            intPosition = -1
        End Sub
    End Class

End Class
