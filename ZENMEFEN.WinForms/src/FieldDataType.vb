''' <summary>
''' Tipo originale di dato
''' </summary>
Public Enum FieldDataType As Integer
  ''' <summary>
  ''' Explicit values 0 to 3; String is the default zero value.
  ''' </summary>
  [String] = 0
  Number = 1
  [Decimal] = 2
  [Date] = 3
End Enum
