''' <summary>
''' Holds BookClass objects by their abbreviation, and also by position in the order they were added.
''' </summary>
Public Class BooksCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    ''' <summary>
    ''' A missing key makes BaseGet return Nothing, so this returns Nothing rather than failing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As BookClass
        Get
            Return CType(Me.BaseGet(Key), BookClass)
        End Get
    End Property

    ''' <summary>
    ''' Positions follow the order of adding; an index outside 0 to Count - 1 throws.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As BookClass
        Get
            Return CType(Me.BaseGet(Index), BookClass)
        End Get
    End Property

    ''' <summary>
    ''' Key and Abbreviation are stored apart and need not match; adding an existing key keeps both
    ''' entries, and the key lookup returns the first.
    ''' </summary>
    Public Function Add(ByVal ID As Integer, ByVal Description As String, ByVal Chapters As Integer, ByVal Abbreviation As String, ByVal Key As String) As BookClass
        Dim objBook As New BookClass

        With objBook
            .ID = ID
            .Description = Description
            .Chapters = Chapters
            .Abbreviation = Abbreviation
        End With

        Me.BaseAdd(Key, objBook)

        Add = objBook
    End Function

    ReadOnly Property AllKeys() As String()
        Get
            Return MyBase.BaseGetAllKeys()
        End Get
    End Property

    Public Class BooksCollectionEnumerator
        Implements System.Collections.IEnumerator

        ''' <summary>
        ''' Starting at -1 keeps Current invalid until the first MoveNext.
        ''' </summary>
        Private intPosition As Integer = -1
        Private Target As BooksCollection

        Public Sub New(ByVal EnumerationTarget As BooksCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' With Count 3, calls move through 0, 1 and 2, then the fourth returns False and
            ' leaves the position at 2.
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

    ''' <summary>
    ''' For Each over a BooksCollection variable uses this method, so it yields books by position;
    ''' the base enumerator yields keys.
    ''' </summary>
    Public Function GetEnumerator() As BooksCollectionEnumerator
        Return New BooksCollectionEnumerator(Me)
    End Function

End Class
