' Stores SettingClass objects in a NameObjectCollectionBase, reachable by a string key or by
' position, and enumerates them through its own typed enumerator. Add builds each setting from a
' name and a value but files it under a separate key, so lookups use that key and not the
' setting's Name.
Imports System.Collections.Specialized

Public Class SettingsCollection
    Inherits NameObjectCollectionBase

    Default Public Property Item(ByVal Key As String) As SettingClass
        Get
            ' Returns Nothing when no entry has this key.
            Return CType(BaseGet(Key), SettingClass)
        End Get
        Set(ByVal Value As SettingClass)
            ' Setting a key that is not present adds a new entry; an existing entry is
            ' overwritten.
            BaseSet(Key, Value)
        End Set
    End Property
    Default Public Property Item(ByVal Index As Integer) As SettingClass
        Get
            Return CType(BaseGet(Index), SettingClass)
        End Get
        Set(ByVal Value As SettingClass)
            BaseSet(Index, Value)
        End Set
    End Property

    Public Function Add(ByVal Name As String, ByVal Value As String, ByVal Key As String) As SettingClass
        Dim m_Setting As New SettingClass

        With m_Setting
            .Name = Name
            .Value = Value
        End With

        BaseAdd(Key, m_Setting)

        Return m_Setting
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

    ''' <summary>
    ''' For Each on a SettingsCollection picks this method, so a loop yields SettingClass values
    ''' instead of the base class's keys.
    ''' </summary>
    Public Function GetEnumerator() As SettingsCollectionEnumerator
        Return New SettingsCollectionEnumerator(Me)
    End Function

    Public Class SettingsCollectionEnumerator
        Implements System.Collections.IEnumerator

        ''' <summary>
        ''' Starts before the first item, so MoveNext must be called before Current is read.
        ''' </summary>
        Private intPosition As Integer = -1
        Private Target As SettingsCollection

        Public Sub New(ByVal EnumerationTarget As SettingsCollection)
            Target = EnumerationTarget
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Target.Item(intPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Count is read on each call, so the loop sees items added or removed while it runs; a
            ' removal shifts later items down one position.
            If (intPosition < (Target.Count() - 1)) Then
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
