''' <summary>
''' On-screen keyboard preference: none, automatic, preferring TabTip or OSK, or only one of them.
''' </summary>
Public Enum OnScreenKeyboardPreferenceEnum As Integer
  NoKeyboard
  Automatic
  PreferTabTip
  PreferOSK
  TabTipOrNothing
  OSKOrNothing
End Enum
