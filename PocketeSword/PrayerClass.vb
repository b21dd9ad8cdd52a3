''' <summary>
''' Holds one prayer record as six read-write properties, each backed by its own private field with
''' no checks, so any value, Nothing strings included, is stored and returned unchanged. No property
''' reads or writes another property's field, and nothing here is validated or computed; what the
''' Frequency and Type numbers mean is decided by the code that fills and reads these objects.
''' </summary>
Public Class PrayerClass
    Private m_nID As Integer
    Private m_nFrequency As Integer
    Private m_sRequest As String
    Private m_dateStart As Date
    Private m_sTitle As String
    Private m_nType As Integer

    Public Property ID() As Integer
        Get
            Return m_nID
        End Get
        Set(ByVal Value As Integer)
            m_nID = Value
        End Set
    End Property

    Public Property Frequency() As Integer
        Get
            Return m_nFrequency
        End Get
        Set(ByVal Value As Integer)
            m_nFrequency = Value
        End Set
    End Property

    Public Property Request() As String
        Get
            Return m_sRequest
        End Get
        Set(ByVal Value As String)
            m_sRequest = Value
        End Set
    End Property

    Public Property Start() As Date
        Get
            Return m_dateStart
        End Get
        Set(ByVal Value As Date)
            m_dateStart = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return m_nType
        End Get
        Set(ByVal Value As Integer)
            m_nType = Value
        End Set
    End Property
End Class
