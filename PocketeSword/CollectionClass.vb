Option Explicit On
Option Strict On

''' <summary>
''' An ID with its title: a bookmark collection, or one verse of the Compare and Parallel views.
''' </summary>
Public Class CollectionClass

	Private m_nID As Integer
	Private m_sTitle As String

	Public Property ID() As Integer
		Get
			ID = m_nID
		End Get
		Set(ByVal value As Integer)
			m_nID = value
		End Set
	End Property

	Public Property Title() As String
		Get
			Title = m_sTitle
		End Get
		Set(ByVal value As String)
			m_sTitle = value
		End Set
	End Property

End Class
