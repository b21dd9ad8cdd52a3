''' <summary>
''' Holds VolumeClass objects by string key, and also by position in the order they were added.
''' </summary>
Public Class BiblesCollection
    Inherits System.Collections.Specialized.NameObjectCollectionBase

    Public Sub New()
        ' Purpose: Initializes a new instance of the BiblesCollection class.
        ' Inputs: None.
        ' Returns: Nothing.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Get returns Nothing for an unknown key. Set with an unknown key adds a new entry.
    ''' </summary>
    Default Public Property Item(ByVal Key As String) As VolumeClass
        ' Purpose: Gets or sets a specific member of the collection, supporting a
        '          String key only.
        ' Inputs: The string key of the item.
        ' Returns: The specified VolumeClass object.

        Get
            Return CType(Me.BaseGet(Key), VolumeClass)
        End Get

        Set(ByVal Value As VolumeClass)
            Me.BaseSet(Key, Value)
        End Set

    End Property

    ''' <summary>
    ''' An index outside 0 to Count-1 throws.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As VolumeClass
        ' Purpose: Gets or sets a specific member of the collection, supporting an
        '          Integer index only.
        ' Inputs: The integer index of the item.
        ' Returns: The specified VolumeClass object.

        Get
            Return CType(Me.BaseGet(Index), VolumeClass)
        End Get

        Set(ByVal Value As VolumeClass)
            Me.BaseSet(Index, Value)
        End Set

    End Property

    ''' <summary>
    ''' Keys are compared case-insensitively and duplicates are not rejected. With a duplicate key,
    ''' lookup by key returns the first match.
    ''' </summary>
    Public Function Add(ByVal Description As String, ByVal Abbreviation As String, ByVal Path As String, ByVal Key As String) As VolumeClass
        ' Purpose: Adds a VolumeClass object to the collection.
        ' Inputs: -Description...Description of item.
        '         -Abbreviation...Abbreviation of item.
        '         -Path...Path to module file.
        '         -Key...Identifier to use as key in name/object collection.
        ' Returns: The created VolumeClass object.

        Dim port As New VolumeClass

        With port
            .Description = Description
            .Abbreviation = Abbreviation
            .Path = Path
        End With

        Me.BaseAdd(Key, port)

        Add = port

    End Function

    Public Sub Remove(ByVal Key As String)
        ' Purpose: Removes a member from the collection.
        ' Inputs: Key for the item to remove.
        ' Returns: Nothing.

        MyBase.BaseRemove(Key)

    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        ' Purpose: Removes a member from the collection.
        ' Inputs: Index for item to remove.
        ' Returns: Nothing.

        MyBase.BaseRemoveAt(Index)

    End Sub

    ReadOnly Property AllKeys() As String()

        Get
            Return MyBase.BaseGetAllKeys()
        End Get

    End Property

    Public Sub Clear()
        Me.BaseClear()
    End Sub

    ''' <summary>
    ''' Walks the items by position. Adding or removing items while enumerating shifts positions, so
    ''' items can be skipped or repeated.
    ''' </summary>
    Public Class BiblesCollectionEnumerator
        Implements System.Collections.IEnumerator

        Private intPosition As Integer = -1
        Private Target As BiblesCollection

        Public Sub New(ByVal EnumerationTarget As BiblesCollection)
            Target = EnumerationTarget
        End Sub

        ''' <summary>
        ''' Reading before the first MoveNext uses index -1 and throws.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' With an empty collection this returns False at once.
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
    ''' For Each over this collection yields VolumeClass values, not the string keys the base
    ''' enumerator returns.
    ''' </summary>
    Public Function GetEnumerator() As BiblesCollectionEnumerator
        Return New BiblesCollectionEnumerator(Me)
    End Function

End Class
