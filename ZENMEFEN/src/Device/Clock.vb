Imports ZENMEFEN.API

Namespace Device
''' <summary>
''' Gets the accurate time and provides methods to set time on device clock.
''' </summary>
''' <remarks>
''' This opens an easier way to handle higher resolution timings
''' and ensures native ZENMEFEN instead of users on MS with System.DateTime.Now
''' </remarks>
''' <example>
''' <code>
'''Dim Ticks1 as integer =Clock.AccurateCounter
'''Sleep(600)
'''Dim Ticks2 as integer =Clock.AccurateCounter
'''Dim CounterPerSecond as Integer = Clock.AccurateFrequency
'''SecondsElapsed = (Ticks2-Ticks1)/CounterPerSecond
'''MessageBox.Show(string.Format("Sleep of 600ms took {0}s" ,SecondsElapsed))
''' </code>
''' This example opens a MessageBox showing approximately 600msec.
''' There are many alternatives: System.Diagnostics.StopWatch, 
''' another QueryPerformance() but with this it becomes a "classic"
''' way to measure time with high accuracy in Visual Basic.
''' </example>
Public Class Clock
	Private Sub New()
		' class can not be instantiated, only used statically
	End Sub
	''' <summary>
	''' Set Date and Time into local time of player
	''' </summary>
	''' <param name="NewDateTime"></param>
	''' <remarks></remarks>
	Public Shared Sub SetDeviceTime(ByVal NewDateTime As System.DateTime)
		' Every field is copied as it stands, whatever NewDateTime.Kind is, so a UTC value is
		' written as if it were local time. DayOfWeek converts directly because the .NET enum also
		' counts Sunday as 0.
		Dim st As New PInvoke.SYSTEMTIME()
		st.Year = CShort(NewDateTime.Year)
		st.Month = CShort(NewDateTime.Month)
		st.DayOfWeek = CShort(NewDateTime.DayOfWeek)
		st.Day = CShort(NewDateTime.Day)
		st.Hour = CShort(NewDateTime.Hour)
		st.Minute = CShort(NewDateTime.Minute)
		st.Second = CShort(NewDateTime.Second)
		st.Milliseconds = CShort(NewDateTime.Millisecond)

		' using external function call declared in PInvoke
		' NOTE: on CE the time will not be displayed correctly
		' in taskbar - only system time will change.
		Call PInvoke.SetLocalTime(st)
	End Sub
	''' <summary>
	''' Get Counter with Highest Accuracy of the Device
	''' </summary>
	''' <returns>Long containing the counter</returns>
	''' <remarks>This function is used to get elapsed time of something</remarks>
	Public Shared Function AccurateCounter() As Long
		' Raw reading, meaningful only as the difference between two calls divided by
		' AccurateFrequency: 1,800,000 ticks at 3,000,000 per second is 0.6 s. A False return from
		' the API throws ApiException instead of returning a value.
		Dim ReturnValue, currentticks As Long 'Use Long for more accuracy
		If PInvoke.QueryPerformanceCounter(currentticks) Then
			ReturnValue = currentticks
		Else
			Throw New ApiException("Error in QueryPerformanceCounter()")
		End If

		Return ReturnValue
	End Function
	''' <summary>
	''' Gets the Highest Accuracy Frequency of the Device
	''' </summary>
	''' <returns>Long containing the accurate frequency</returns>
	''' <remarks>Should be divided to counter results</remarks>
	Public Shared Function AccurateFrequency() As Long
		' Counter ticks per second. A value is returned only after a successful call; a failure
		' throws ApiException.
		Dim ReturnValue, frequencyticks As Long 'Use Long for more accuracy
		If PInvoke.QueryPerformanceFrequency(frequencyticks) Then
			ReturnValue = frequencyticks
		Else
			Throw New ApiException("Error in QueryPerformaceFrequency()")
		End If

		Return ReturnValue
	End Function

End Class
End Namespace
