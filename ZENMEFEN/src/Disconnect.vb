''' <summary>
''' Callback signature taking a ServerConnection by reference, shaped like OnDataReceived.
''' </summary>
Public Delegate Sub OnDisconnect(ByRef ServerConn As ServerConnection)
