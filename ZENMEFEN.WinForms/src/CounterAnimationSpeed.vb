''' <summary>
''' Counter animation speeds: NoAnimation is zero, and the values rise from Slow to Fast.
''' </summary>
Public Enum CounterAnimationSpeed As Integer
  NoAnimation = 0
  Slow = 40
  Normal = 60
  Fast = 100
End Enum
