''' <summary>
''' Thirteen counter number themes, each valued with the digits in its name.
''' </summary>
Public Enum CounterNumbersTheme As Integer
  n01 = 1
  n02 = 2
  n03 = 3
  n04 = 4
  n05 = 5
  n06 = 6
  n07 = 7
  n08 = 8
  n09 = 9
  n10 = 10
  n11 = 11
  n12 = 12
  n13 = 13
End Enum
