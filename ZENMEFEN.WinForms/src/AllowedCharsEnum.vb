''' <summary>
''' Choices for which characters an input accepts, including a Custom option.
''' </summary>
Public Enum AllowedCharsEnum As Integer
  Alphanumeric
  IntNumeric
  DecNumeric
  Custom
End Enum
