Namespace DateTimePickerControl
''' <summary>
''' The date picker the forms host: Windows Forms' own, with Format taken as this project's
''' DateTimePickerFormat, Value read as the chosen day at midnight and CloseUp raised on Mono too.
''' </summary>
Public Class DateTimePicker
  Inherits System.Windows.Forms.DateTimePicker

  Public Sub New()
    ' Mono's picker never raises CloseUp: it is raised here when the drop-down calendar hides.
    Dim oCalendar As Control = CType(GetType(System.Windows.Forms.DateTimePicker).GetField("month_calendar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Me), Control)
    AddHandler oCalendar.VisibleChanged, Sub(sender As Object, e As EventArgs) If Not oCalendar.Visible Then OnCloseUp(EventArgs.Empty)
  End Sub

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
