''' <summary>
''' Factory signature taking a client socket plus disconnect, data-sent and data-received callbacks,
''' all ByRef, returning a ServerConnection.
''' </summary>
Public Delegate Function CreateConnection(ByRef ClientSocket As System.Net.Sockets.Socket, _
                                           ByRef DisconnectDelegate As OnDisconnect, _
                                           ByRef DataSentDelegate As OnDataSent, _
                                           ByRef DataReceivedDelegate As OnDataReceived) As ServerConnection
