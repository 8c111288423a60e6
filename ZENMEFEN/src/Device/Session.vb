' Reports whether the process runs in a remote desktop session, treating any nonzero
' GetSystemMetrics result for RDP_IP as true.
Imports System.Runtime.InteropServices

Namespace Device
	Public Class Session
#Region "API"
		<DllImport("user32.dll")> _
		Private Shared Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
		End Function
#End Region

		Private Sub New()
			MyBase.New()
		End Sub

		Public Shared Function IsRDP() As Boolean
			Const RDP_IP As Integer = 4096
			Return (GetSystemMetrics(RDP_IP) <> 0)
		End Function
	End Class
End Namespace
