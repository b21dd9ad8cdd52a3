''' <summary>
''' Holds one memory entry as plain read-write properties with no checks, so any value, including
''' Nothing, is stored as given.
''' </summary>
Public Class MemoryClass

    Private m_nID As Integer
    Private m_sReference As String
    Private m_sTranslation As String
    Private m_sCategory As String
    ''' <summary>
    ''' Until Start is set, this keeps the Date default of midnight, 1 January 0001, as do entries
    ''' from MemoryCollection.Add, which fills only ID and Reference.
    ''' </summary>
    Private m_dateStart As Date
    ''' <summary>
    ''' No range check applies, and zero is both the default and a storable value, so unset and zero
    ''' look alike.
    ''' </summary>
    Private m_nFrequency As Integer

    Public Property Category() As String
        Get
            Return m_sCategory
        End Get
        Set(ByVal Value As String)
            m_sCategory = Value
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

    Public Property ID() As Integer
        Get
            Return m_nID
        End Get
        Set(ByVal Value As Integer)
            m_nID = Value
        End Set
    End Property

    Public Property Reference() As String
        Get
            Return m_sReference
        End Get
        Set(ByVal Value As String)
            m_sReference = Value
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

    Public Property Translation() As String
        Get
            Return m_sTranslation
        End Get
        Set(ByVal Value As String)
            m_sTranslation = Value
        End Set
    End Property

End Class
