Imports System.Collections.Specialized
Public Class MemoryCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    ' A strongly-typed accessor returns casts the Object returned by BaseGet() as a MemoryClass object.
    Default Public Property Item(ByVal Key As String) As MemoryClass
        Get
            ' A missing key yields Nothing here, not an exception, so callers must test the
            ' result.
            Return CType(Me.BaseGet(Key), MemoryClass)
        End Get
        Set(ByVal Value As MemoryClass)
            ' Setting an unknown key adds a new entry instead of failing.
            Me.BaseSet(Key, Value)
        End Set
    End Property

    ' This strongly-typed accessor allows you to use integer ordinals to access the elements of the collection.
    Default Public Property Item(ByVal Index As Integer) As MemoryClass
        Get
            ' Positions follow insertion order and shift down after RemoveAt, so an index held
            ' across a removal may point at a different entry.
            Return CType(Me.BaseGet(Index), MemoryClass)
        End Get
        Set(ByVal Value As MemoryClass)
            Me.BaseSet(Index, Value)
        End Set
    End Property
    ' This method adds MemoryClass objects to the collection, using a specified key.

    Public Function Add(ByVal ID As Integer, ByVal Reference As String, ByVal Key As String) As MemoryClass
        Dim NewMemory As New MemoryClass
        With NewMemory
            .ID = ID
            .Reference = Reference
        End With
        ' BaseAdd does not reject a key already present; the duplicate is stored and reading by
        ' key returns the first match.
        Me.BaseAdd(Key, NewMemory)

        Return NewMemory
    End Function
    ' Allow removal of objects by key or index.
    Public Sub Remove(ByVal Key As String)
        Me.BaseRemove(Key)
    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        Me.BaseRemoveAt(Index)
    End Sub

    ' This property exposes an array of all the keys in the collection.
    Public ReadOnly Property AllKeys() As String()
        Get
            Return Me.BaseGetAllKeys
        End Get
    End Property

    Public Sub Clear()
        Me.BaseClear()
    End Sub

    ''' <summary>
    ''' This shadows the base enumerator, so For Each yields MemoryClass objects here but keys when
    ''' the collection is typed as its base.
    ''' </summary>
    Public Function GetEnumerator() As MemoryCollectionEnumerator
        Return New MemoryCollectionEnumerator(Me)
    End Function

    Public Class MemoryCollectionEnumerator
        Implements System.Collections.IEnumerator
        ' Enumerators are positioned before the first element until the first MoveNext() call.
        Private intPosition As Integer = -1
        Private Target As MemoryCollection

        Public Sub New(ByVal EnumerationTarget As MemoryCollection)
            Target = EnumerationTarget
        End Sub

        ''' <summary>
        ''' Valid only after MoveNext has returned True.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Current is a property, not a method.
                Return Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Count is read on each call. On an empty collection -1 < -1 is false, so the first
            ' call returns False.
            If intPosition < Target.Count - 1 Then
                intPosition += 1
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
