''' <summary>
''' Callback signature taking a ServerConnection by reference, with no data argument.
''' </summary>
Public Delegate Sub OnDataReceived(ByRef ServerConn As ServerConnection)
