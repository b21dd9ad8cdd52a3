' Holds one book's abbreviation, chapter count, description and numeric ID as plain read/write
' properties backed by private fields, with no checks on any value set.
Option Explicit On
Option Strict On

Public Class BookClass

	Private m_sAbbreviation As String
	''' <summary>
	''' Stored exactly as given; nothing here keeps it positive or in step with the book's text.
	''' </summary>
	Private m_nChapters As Integer
	Private m_sDescription As String
	Private m_nID As Integer

	Public Property Abbreviation() As String
		Get
			Abbreviation = m_sAbbreviation
		End Get
		Set(ByVal value As String)
			m_sAbbreviation = value
		End Set
	End Property

	Public Property Chapters() As Integer
		Get
			Chapters = m_nChapters
		End Get
		Set(ByVal value As Integer)
			m_nChapters = value
		End Set
	End Property

	Public Property Description() As String
		Get
			Description = m_sDescription
		End Get
		Set(ByVal value As String)
			m_sDescription = value
		End Set
	End Property

	Public Property ID() As Integer
		Get
			ID = m_nID
		End Get
		Set(ByVal value As Integer)
			m_nID = value
		End Set
	End Property

End Class
