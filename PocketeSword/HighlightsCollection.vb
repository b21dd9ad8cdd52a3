' Holds HighlightClass entries, each with book, chapter, verse and colour, in a keyed and indexed
' store built on NameObjectCollectionBase. Typed Item properties, Add, Remove and Clear forward to
' the base methods, casting values back to HighlightClass. The nested enumerator walks entries by
' index, so enumerating yields the stored objects in insertion order.
Option Explicit On 

Public Class HighlightsCollection

    Inherits System.Collections.Specialized.NameObjectCollectionBase

    Public Sub New()
    MyBase.New  ' call mybase new to make sure the base class is initialized                       

    End Sub

    Default Public Property Item(ByVal Key As String) As HighlightClass
        Get

            ' BaseGet by key returns the first entry with that key, or Nothing when the key is
            ' absent, and CType passes Nothing through.
            Item = CType(MyBase.BaseGet(Key), HighlightClass)
        End Get
        Set(ByVal Value As HighlightClass)

            ' BaseSet replaces the first entry with this key or adds a new one when the key is
            ' absent.
            MyBase.BaseSet(Key, Value)
        End Set
    End Property

    Default Public Property Item(ByVal Index As Integer) As HighlightClass
        Get

            ' An index outside 0 to Count-1 makes the base throw.
            Item = CType(MyBase.BaseGet(Index), HighlightClass)
        End Get
        Set(ByVal Value As HighlightClass)

            MyBase.BaseSet(Index, Value)
        End Set
    End Property

    Public Function Add(ByVal Book As Integer, ByVal Chapter As Integer, ByVal Verse As Integer, ByVal Color As String, ByVal Key As String) As HighlightClass
        Dim objNewMember As New HighlightClass

        With objNewMember
            .Book = Book
            .Chapter = Chapter
            .Verse = Verse
            .Color = Color
        End With

        ' BaseAdd does not reject a key that is already present, so the same key may be added
        ' twice and lookup by key then finds the first.
        MyBase.BaseAdd(Key, objNewMember)
        Add = objNewMember
    End Function

    Public Sub Remove(ByVal Key As String)

        ' BaseRemove removes every entry stored under the key.
        MyBase.BaseRemove(Key)
    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)

        MyBase.BaseRemoveAt(Index)
    End Sub

    Public ReadOnly Property AllKeys() As String()
        Get

            AllKeys = MyBase.BaseGetAllKeys
        End Get
    End Property

    Public Sub Clear()

        MyBase.BaseClear()
    End Sub

    ''' <summary>
    ''' Returns values rather than the keys the base enumerator gives, so loops over the collection
    ''' see HighlightClass objects.
    ''' </summary>
    Public Function GetEnumerator() As HighlightsCollectionEnumerator

        GetEnumerator = New HighlightsCollectionEnumerator(Me)
    End Function

    Public Class HighlightsCollectionEnumerator
        Implements System.Collections.IEnumerator
        ''' <summary>
        ''' Starts at -1 so the first MoveNext lands on index 0; reading Current before that indexes
        ''' -1 and fails.
        ''' </summary>
        Private intPosition As Integer = -1
        Private Target As HighlightsCollection

        Public Sub New(ByVal EnumerationTarget As HighlightsCollection)

            MyBase.New()
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get

                Current = Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Count is read on each call: with 3 entries the positions run 0, 1, 2 and then it
            ' returns False; with none, -1 < -1 fails at once.
            If intPosition < (Target.Count - 1) Then
                intPosition = intPosition + 1
                MoveNext = True
            Else
                MoveNext = False
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            intPosition = -1
        End Sub
    End Class

End Class
