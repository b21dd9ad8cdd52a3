''' <summary>
''' Extends ListViewItem with its own Tag property backed by a private field; both constructors
''' store the caller's object there alongside either a single text or an array of column texts.
''' </summary>
Class ListViewItemExt
  Inherits ListViewItem
  Private m_Tag As Object
#Region "Property Accessors"
  Public Property Tag() As Object
    Get
      Return m_Tag
    End Get
    Set(ByVal value As Object)
      m_Tag = value
    End Set
  End Property
#End Region

  Public Sub New(ByVal Items() As String, ByVal Tag As Object)
    MyBase.New(Items)
    m_Tag = Tag
  End Sub

  Public Sub New(ByVal Text As String, ByVal Tag As Object)
    MyBase.New(Text)
    m_Tag = Tag
  End Sub

End Class
