' Lists the three display formats a date-time picker can use: long, short or custom.
Namespace DateTimePickerControl
Public Enum DateTimePickerFormat
  [Long]
  [Short]
  Custom
End Enum
End Namespace
