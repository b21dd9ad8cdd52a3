''' <summary>
''' Plain holder for one named setting. Strings stay Nothing and Flags stays 0 until set, and
''' SettingsCollection.Add fills only Name and Value.
''' </summary>
Public Class SettingClass
    ''' <summary>
    ''' Backing fields for the properties below. Each property reads and writes its own field
    ''' directly, with no checks or conversion.
    ''' </summary>
    Private m_nFlags As Integer
    Private m_sLanguage As String
    Private m_sName As String
    Private m_sPath As String
    Private m_sValue As String

    ''' <summary>
    ''' Any Integer is stored as given, and nothing in this class gives any bit a meaning.
    ''' </summary>
    Public Property Flags() As Integer
        Get
            Return m_nFlags
        End Get
        Set(ByVal value As Integer)
            m_nFlags = value
        End Set
    End Property

    Public Property Language() As String
        Get
            Return m_sLanguage
        End Get
        Set(ByVal value As String)
            m_sLanguage = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_sName
        End Get
        Set(ByVal value As String)
            m_sName = value
        End Set
    End Property

    Public Property Path() As String
        Get
            Return m_sPath
        End Get
        Set(ByVal value As String)
            m_sPath = value
        End Set
    End Property

    ''' <summary>
    ''' The setting is kept as text, so callers convert it to and from other types themselves.
    ''' </summary>
    Public Property Value() As String
        Get
            Return m_sValue
        End Get
        Set(ByVal value As String)
            m_sValue = value
        End Set
    End Property

End Class
