''' <summary>
''' Holds one note together with the book, chapter and verse numbers it belongs to, as read-write
''' properties that accept any value without checking.
''' </summary>
Public Class VerseNoteClass
    Private m_nBook As Integer
    Private m_nChapter As Integer
    Private m_nVerse As Integer
    Private m_sNote As String

    Public Property Book() As Integer
        Get
            Return m_nBook
        End Get
        Set(ByVal Value As Integer)
            m_nBook = Value
        End Set
    End Property

    Public Property Chapter() As Integer
        Get
            Return m_nChapter
        End Get
        Set(ByVal Value As Integer)
            m_nChapter = Value
        End Set
    End Property

    Public Property Verse() As Integer
        Get
            Return m_nVerse
        End Get
        Set(ByVal Value As Integer)
            m_nVerse = Value
        End Set
    End Property

    ''' <summary>
    ''' Note stays Nothing until it is set, and the three numbers start at zero.
    ''' </summary>
    Public Property Note() As String
        Get
            Return m_sNote
        End Get
        Set(ByVal Value As String)
            m_sNote = Value
        End Set
    End Property

End Class
