Namespace DateTimePickerControl
''' <summary>
''' The date picker the forms host: Windows Forms' own, with Format taken as this project's
''' DateTimePickerFormat and Value read as the chosen day at midnight.
''' </summary>
Public Class DateTimePicker
  Inherits System.Windows.Forms.DateTimePicker

  Public Shadows WriteOnly Property Format() As DateTimePickerFormat
    Set(ByVal value As DateTimePickerFormat)
      MyBase.Format = CType([Enum].Parse(GetType(System.Windows.Forms.DateTimePickerFormat), value.ToString()), System.Windows.Forms.DateTimePickerFormat)
    End Set
  End Property

  Public Shadows Property Value() As Date
    Get
      Return MyBase.Value.Date
    End Get
    Set(ByVal value As Date)
      MyBase.Value = value
    End Set
  End Property
End Class
End Namespace
