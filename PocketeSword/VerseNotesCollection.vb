''' <summary>
''' Keeps verse notes in an ordered store reachable both by string key and by position, built on the
''' framework's name-object collection base. Add builds a note from book, chapter and verse numbers
''' plus text, files it under the caller's key and returns it. The default Item properties read or
''' replace entries, and Remove, RemoveAt and Clear drop them. GetEnumerator hands out a nested
''' enumerator that walks entries by index through the index property, so it yields notes in
''' insertion order.
''' </summary>
Public Class VerseNotesCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    Default Public Property Item(ByVal Key As String) As VerseNoteClass
        Get
            ' A key lookup returns the first entry stored under that key, or Nothing when no entry
            ' matches.
            Item = BaseGet(Key)
        End Get
        Set(ByVal Value As VerseNoteClass)
            BaseSet(Key, Value)
        End Set
    End Property

    Default Public Property Item(ByVal Index As Integer) As VerseNoteClass
        Get
            Return BaseGet(Index)
        End Get
        Set(ByVal Value As VerseNoteClass)
            BaseSet(Index, Value)
        End Set
    End Property

    Public Function Add(ByVal Book As Integer, ByVal Chapter As Integer, ByVal Verse As Integer, ByVal Note As String, ByVal Key As String) As VerseNoteClass

        Dim VerseNote As New VerseNoteClass
        With VerseNote
            .Book = Book
            .Chapter = Chapter
            .Verse = Verse
            .Note = Note
        End With
        BaseAdd(Key, VerseNote)
        Add = VerseNote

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

    Public Function GetEnumerator() As VerseNotesCollectionEnumerator
        Return New VerseNotesCollectionEnumerator(Me)
    End Function

    Public Class VerseNotesCollectionEnumerator : Implements System.Collections.IEnumerator

        ''' <summary>
        ''' Starting at -1 puts the cursor before the first entry, so the first MoveNext lands on
        ''' index 0.
        ''' </summary>
        Private intPosition As Integer = -1
        Private Target As VerseNotesCollection

        Public Sub New(ByVal EnumerationTarget As VerseNotesCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext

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
