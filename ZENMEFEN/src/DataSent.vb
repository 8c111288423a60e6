''' <summary>
''' Callback signature taking a ServerConnection and TXBuffer by reference, plus SentSynchro.
''' </summary>
Public Delegate Sub OnDataSent(ByRef ServerConn As ServerConnection, ByRef TXBuffer As Byte(), ByVal SentSynchro As Boolean)
