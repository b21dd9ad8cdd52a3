''' <summary>
''' Holds one verse position (book, chapter and verse numbers) paired with a color kept as a string.
''' Each property stores and returns its backing field unchanged, with no range check.
''' </summary>
Public Class HighlightClass
    Private m_nBook As Integer
    Private m_nChapter As Integer
    Private m_nVerse As Integer
    ''' <summary>
    ''' Any text is accepted here, and it stays Nothing until it is set.
    ''' </summary>
    Private m_sColor As String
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
    Public Property Color() As String
        Get
            Return m_sColor
        End Get
        Set(ByVal Value As String)
            m_sColor = Value
        End Set
    End Property
End Class
