''' <summary>
''' Selectable performance counters: process working set or process CPU percentage.
''' </summary>
Public Enum PerformanceCounterEnum As Integer
  ProcessWorkingSet
  ProcessCPUPercent
End Enum
