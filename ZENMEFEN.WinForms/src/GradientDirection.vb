''' <summary>
''' Four gradient directions whose values step by 90, with opposite directions 180 apart.
''' </summary>
Public Enum GradientDirection As Integer
  UpDown = 90
  DownUp = 270
  LeftRight = 0
  RightLeft = 180
End Enum
