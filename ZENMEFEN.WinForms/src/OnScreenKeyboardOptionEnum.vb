''' <summary>
''' Three-way on-screen keyboard setting: off, on, or Automatic.
''' </summary>
Public Enum OnScreenKeyboardOptionEnum As Integer
  No
  Yes
  Automatic
End Enum
