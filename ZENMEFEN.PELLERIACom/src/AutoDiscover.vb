Imports System.Net
Imports System.Net.Sockets


''' <summary>
''' Informazioni su un dispositivo scoperto in rete
''' </summary>
Public Class DeviceNetworkInfo
  ''' <summary>
  ''' The argument must be an IPEndPoint, because it is stored in an IPEndPoint field; any other
  ''' EndPoint type throws InvalidCastException.
  ''' </summary>
  Sub New(EndPoint As EndPoint)
    Me.EndPoint = EndPoint
  End Sub
  Public EndPoint As IPEndPoint
End Class


''' <summary>
''' Insieme di <see cref="DeviceNetworkInfo"/>
''' </summary>
Public Class DeviceNetworkList
  Inherits ObjectModel.Collection(Of DeviceNetworkInfo)

  Sub New()
    MyBase.New
  End Sub


  Sub New(EndPointList As List(Of IPEndPoint))
    For Each ep In EndPointList
      Add(New DeviceNetworkInfo(ep))
    Next
  End Sub

End Class
