''' <summary>
''' Holds the settings for one installed volume. No value is checked, so strings start as Nothing
''' and flags as False.
''' </summary>
Public Class VolumeClass

    ''' <summary>
    ''' Each private field backs exactly one public property, named as the field without its m_
    ''' prefix and its s or b letter; s marks a String and b a Boolean.
    ''' </summary>
    Private m_sAbbreviation As String
    Private m_bApocrypha As Boolean
    Private m_sComments As String
    Private m_bCompare As Boolean
    Private m_sDescription As String
    Private m_sLanguage As String
    Private m_bNT As Boolean
    Private m_bOT As Boolean
    Private m_sPassword As String
    Private m_sPath As String
    Private m_bStrongs As Boolean

    Public Property Abbreviation() As String
        Get
            ' Assigning to the property name sets the value the Get returns. Every getter in this
            ' class uses this Visual Basic idiom and adds no logic.
            Abbreviation = m_sAbbreviation
        End Get
        Set(ByVal Value As String)
            ' The setter overwrites the field outright, so the last assignment wins, and Nothing
            ' is accepted and later returned.
            m_sAbbreviation = Value
        End Set
    End Property

    ''' <summary>
    ''' Apocrypha, like the other Boolean flags, has no link to any other field, so setting it
    ''' changes nothing else.
    ''' </summary>
    Public Property Apocrypha() As Boolean
        Get
            Apocrypha = m_bApocrypha
        End Get
        Set(ByVal Value As Boolean)
            m_bApocrypha = Value
        End Set
    End Property

    Public Property Comments() As String
        Get
            Comments = m_sComments
        End Get
        Set(ByVal Value As String)
            m_sComments = Value
        End Set
    End Property

    Public Property Compare() As Boolean
        Get
            Compare = m_bCompare
        End Get
        Set(ByVal Value As Boolean)
            m_bCompare = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value
        End Set
    End Property

    Public Property Language() As String
        Get
            Language = m_sLanguage
        End Get
        Set(ByVal Value As String)
            m_sLanguage = Value
        End Set
    End Property

    ''' <summary>
    ''' NT and OT are independent flags, so a volume may cover one testament, both or neither.
    ''' </summary>
    Public Property NT() As Boolean
        Get
            NT = m_bNT
        End Get
        Set(ByVal Value As Boolean)
            m_bNT = Value
        End Set
    End Property

    Public Property OT() As Boolean
        Get
            OT = m_bOT
        End Get
        Set(ByVal Value As Boolean)
            m_bOT = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = m_sPassword
        End Get
        Set(ByVal Value As String)
            ' Stored and returned as given, with no transformation.
            m_sPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Path is kept only as a String: nothing here joins, normalises or tests it, so a caller gets
    ''' back exactly the text that was set.
    ''' </summary>
    Public Property Path() As String
        Get
            Path = m_sPath
        End Get
        Set(ByVal Value As String)
            m_sPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Strongs is independent of NT, OT, Apocrypha and Compare, so any combination of these five
    ''' flags can be stored.
    ''' </summary>
    Public Property Strongs() As Boolean
        Get
            Strongs = m_bStrongs
        End Get
        Set(ByVal Value As Boolean)
            m_bStrongs = Value
        End Set
    End Property

End Class
