''' <summary>
''' Bit flags for the input dialog, powers of two so they combine with Or.
''' </summary>
Public Enum InputBox2Options As Integer
  None = 0
  Password = 1
  OnlyIntNumbers = 2
  OnlyDecNumbers = 4
  UpperCase = 8
End Enum
