' Keeps VolumeClass entries in string-keyed collections built on NameObjectCollectionBase, which
' also gives each entry a position in insertion order. Callers can reach an entry by key or by
' index, and both views share one store, so removing an entry shifts the indices of later entries.
' Add builds the VolumeClass from its parts and stores it under the given key. Each collection's
' GetEnumerator returns a nested enumerator that walks the stored values by index, so For Each
' yields VolumeClass objects rather than the base class's keys. CommentariesCollection reuses the
' dictionaries behaviour unchanged.
Option Explicit On 
Option Strict On

Public Class DictionariesCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    ''' <summary>
    ''' Reading a key that is not stored gives Nothing. Assigning to a key that is not stored adds a
    ''' new entry.
    ''' </summary>
    Public Default Property Item(ByVal Key As String) As VolumeClass
        Get
            Return CType(BaseGet(Key), VolumeClass)
        End Get
        Set(ByVal Value As VolumeClass)
            BaseSet(Key, Value)
        End Set
    End Property

    ''' <summary>
    ''' Index is the position in insertion order, from 0 to Count - 1. A position outside that range
    ''' raises an error instead of returning Nothing.
    ''' </summary>
    Public Default Property Item(ByVal Index As Integer) As VolumeClass
        Get
            Return CType(BaseGet(Index), VolumeClass)
        End Get
        Set(ByVal Value As VolumeClass)
            BaseSet(Index, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the new VolumeClass, so the caller can set more fields on the stored object.
    ''' </summary>
    Public Function Add(ByVal Description As String, ByVal Abbreviation As String, ByVal Path As String, ByVal Key As String) As VolumeClass
        Dim objVolumeClass As New VolumeClass

        With objVolumeClass
            .Description = Description
            .Abbreviation = Abbreviation
            .Path = Path
        End With

        ' BaseAdd does not reject a key that is already stored. A second entry is appended, and
        ' lookup by key returns the first one.
        BaseAdd(Key, objVolumeClass)

        Add = objVolumeClass
    End Function

    ''' <summary>
    ''' Removes every entry stored under Key and shifts the indices of the entries after them.
    ''' </summary>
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

    ''' <summary>
    ''' Works only through Target's integer indexer and Count, so it sees the collection as it is at
    ''' each call.
    ''' </summary>
    Public Class DictionariesCollectionEnumerator ' The IEnumerator object that client code will use for enumeration.
        Implements System.Collections.IEnumerator

        ''' <summary>
        ''' Starts one before the first item, so the first MoveNext lands on index 0.
        ''' </summary>
        Private intPosition As Integer = -1
        Private Target As DictionariesCollection

        Public Sub New(ByVal EnumerationTarget As DictionariesCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Valid only after MoveNext has returned True. At -1 the index lookup raises an
                ' error.
                Return Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' With Count = 3, the position moves -1→0→1→2, and the fourth call returns False. With
            ' Count = 0 the test is -1 < -1, so there are no iterations.
            If intPosition < Target.Count - 1 Then
                intPosition += 1
                Return True
            Else
                Return False
            End If
        End Function

        ' Reset enumeration to the beginning of the collection.
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            intPosition = -1
        End Sub

    End Class

    ' The following method is used by consumers to retrieve the enumerator.
    Public Function GetEnumerator() As DictionariesCollectionEnumerator
        ' Each call starts a fresh pass at position -1.
        Return New DictionariesCollectionEnumerator(Me)
    End Function

End Class
''' <summary>
''' Same layout and rules as DictionariesCollection, kept as a separate type with its own
''' enumerator.
''' </summary>
Public Class DevotionalsCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    Public Default Property Item(ByVal Key As String) As VolumeClass
        Get
            Return CType(BaseGet(Key), VolumeClass)
        End Get
        Set(ByVal Value As VolumeClass)
            BaseSet(Key, Value)
        End Set
    End Property

    Public Default Property Item(ByVal Index As Integer) As VolumeClass
        Get
            Return CType(BaseGet(Index), VolumeClass)
        End Get
        Set(ByVal Value As VolumeClass)
            BaseSet(Index, Value)
        End Set
    End Property

    Public Function Add(ByVal Description As String, ByVal Abbreviation As String, ByVal Path As String, ByVal Key As String) As VolumeClass
        Dim objVolumeClass As New VolumeClass

        With objVolumeClass
            .Description = Description
            .Abbreviation = Abbreviation
            .Path = Path
        End With

        BaseAdd(Key, objVolumeClass)

        Add = objVolumeClass
    End Function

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

    Public Class DevotionalsCollectionEnumerator   ' The IEnumerator object that client code will use for enumeration.
        Implements System.Collections.IEnumerator

        Private intPosition As Integer = -1
        Private Target As DevotionalsCollection

        Public Sub New(ByVal EnumerationTarget As DevotionalsCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If intPosition < Target.Count - 1 Then
                intPosition += 1
                Return True
            Else
                Return False
            End If
        End Function

        ' Reset enumeration to the beginning of the collection.
        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            intPosition = -1
        End Sub

    End Class

    ' The following method is used by consumers to retrieve the enumerator.
    Public Function GetEnumerator() As DevotionalsCollectionEnumerator
        Return New DevotionalsCollectionEnumerator(Me)
    End Function

End Class

''' <summary>
''' Adds no members, and its enumerator is DictionariesCollectionEnumerator, which accepts this
''' subclass.
''' </summary>
Public Class CommentariesCollection
    Inherits DictionariesCollection
End Class
