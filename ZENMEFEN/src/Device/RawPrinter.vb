' Sends raw, unformatted data to a printer, either through the Windows print spooler or over a TCP
' socket. Every spooler path ends in the Friend SendBytes overload. It opens the named printer,
' writes an unmanaged buffer as one RAW document with one page, and closes the handle. The public
' overloads first copy byte arrays, files or ANSI strings into CoTaskMem and free it afterwards.
' The network overloads write text encoded with code page 850 to a TCP connection. Failures are
' raised as RawPrinterException, with the original exception kept as the inner exception.
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Namespace Device
	Public Class RawPrinter
#Region "API"
		''' <summary>
		''' Layout passed to StartDocPrinterW at level 1. This class only sets pDocName and
		''' pDataType, so pOutputFile stays Nothing.
		''' </summary>
		<StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
		Friend Structure DOCINFOW
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
			Public pDocName As String
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
			Public pOutputFile As String
			<MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
			Public pDataType As String
		End Structure

		Friend Declare Unicode Function OpenPrinter Lib "winspool.Drv" Alias "OpenPrinterW" (ByVal src As String, ByRef hPrinter As IntPtr, ByVal pDefaults As IntPtr) As System.Boolean
		Friend Declare Unicode Function ClosePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As System.Boolean
		Friend Declare Unicode Function StartDocPrinter Lib "winspool.Drv" Alias "StartDocPrinterW" (ByVal hPrinter As IntPtr, ByVal level As Int32, ByRef pDI As DOCINFOW) As System.Boolean
		Friend Declare Unicode Function EndDocPrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As System.Boolean
		Friend Declare Unicode Function StartPagePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As System.Boolean
		Friend Declare Unicode Function EndPagePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As System.Boolean
		Friend Declare Unicode Function WritePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr, ByVal pBytes As IntPtr, ByVal dwCount As Int32, ByRef dwWritten As Int32) As System.Boolean
#End Region

		Public Class RawPrinterException
			Inherits Exception

			Public Sub New()
			End Sub

			Public Sub New(ByVal Message As String)
				MyBase.New(Message)
			End Sub

			Public Sub New(ByVal Message As String, ByVal [InnerException] As Exception)
				MyBase.New(Message, [InnerException])
			End Sub
		End Class

		''' <summary>
		''' Runs the spooler calls in a fixed order: open, start document, start page, write, end
		''' page, end document, close. Any call that returns False throws API.ApiException naming
		''' the printer. The function returns True only after every step succeeds and otherwise
		''' never returns normally.
		''' </summary>
		Friend Shared Function SendBytes(ByVal PrinterName As String, ByVal pBytes As IntPtr, ByVal dwCount As Int32, Optional ByVal DocumentName As String = "RAW Document") As Boolean
			Dim hPrinter As IntPtr = IntPtr.Zero
			Dim di As New DOCINFOW With {.pDocName = DocumentName, .pDataType = "RAW"}
			Dim dwWritten As Int32

			Try
				If Not OpenPrinter(PrinterName, hPrinter, IntPtr.Zero) Then
					Throw New API.ApiException(String.Format("Errore apertura stampante {0}", PrinterName))
				End If
				If Not StartDocPrinter(hPrinter, 1, di) Then
					Throw New API.ApiException(String.Format("Errore inizio documento di stampa su {0}", PrinterName))
				End If
				If Not StartPagePrinter(hPrinter) Then
					Throw New API.ApiException(String.Format("Errore inizio pagina di stampa su {0}", PrinterName))
				End If
				If Not WritePrinter(hPrinter, pBytes, dwCount, dwWritten) Then
					Throw New API.ApiException(String.Format("Errore invio dati RAW a stampante {0}", PrinterName))
				End If
				' WritePrinter can report success yet accept fewer bytes than asked. For example,
				' 300 written of 512 requested is treated as an error.
				If dwWritten < dwCount Then
					Throw New API.ApiException(String.Format("Inviati {0} dei {1} byte alla stampante {2}", dwWritten, dwCount, PrinterName))
				End If
				If Not EndPagePrinter(hPrinter) Then
					Throw New API.ApiException(String.Format("Errore fine pagina di stampa su {0}", PrinterName))
				End If
				If Not EndDocPrinter(hPrinter) Then
					Throw New API.ApiException(String.Format("Errore fine documento di stampa su {0}", PrinterName))
				End If
				' The handle is cleared before the result is checked so that the Finally block
				' does not close it a second time.
				Dim bClosed As Boolean = ClosePrinter(hPrinter)
				hPrinter = IntPtr.Zero
				If Not bClosed Then
					Throw New API.ApiException(String.Format("Errore chiusura stampante {0}", PrinterName))
				End If

				Return True
			Finally
				' The handle is still nonzero here only when a step after OpenPrinter threw.
				' Closing it prevents a leaked handle, and its result is ignored so the original
				' exception carries on.
				If hPrinter <> IntPtr.Zero Then ClosePrinter(hPrinter)
			End Try
		End Function

		''' <summary>
		''' Sends the whole array. Buffer must not be Nothing, because its Length is read outside
		''' any Try.
		''' </summary>
		Public Shared Sub SendBytes(ByVal PrinterName As String, ByVal Buffer() As Byte, Optional ByVal DocumentName As String = "RAW Document")
			SendBytes(PrinterName, Buffer, 0, Buffer.Length, DocumentName)
		End Sub

		''' <summary>
		''' The bytes are copied into a CoTaskMem block because WritePrinter takes an unmanaged
		''' pointer. If StartIndex or Length is out of range, Marshal.Copy fails and the error is
		''' wrapped as RawPrinterException. A RawPrinterException passes through unchanged. The
		''' block is freed in Finally on every path.
		''' </summary>
		Public Shared Sub SendBytes(ByVal PrinterName As String, ByVal Buffer() As Byte, ByVal StartIndex As Int32, ByVal Length As Int32, Optional ByVal DocumentName As String = "RAW Document")
			Dim pBytes As IntPtr = IntPtr.Zero

			Try
				pBytes = Marshal.AllocCoTaskMem(Length)
				Marshal.Copy(Buffer, StartIndex, pBytes, Length)
				SendBytes(PrinterName, pBytes, Length, DocumentName)
			Catch ex As RawPrinterException
				Throw
			Catch ex As Exception
				Throw New RawPrinterException(String.Format("Errore stampa su {0}: {1}", PrinterName, ex.Message), ex)
			Finally
				If pBytes <> IntPtr.Zero Then Marshal.FreeCoTaskMem(pBytes)
			End Try
		End Sub

		''' <summary>
		''' Reads the whole file into memory with BinaryReader and hands it to the byte-array
		''' overload. The length goes through CInt, so a length above Int32.MaxValue raises an
		''' overflow, which is wrapped like any other failure.
		''' </summary>
		Public Shared Sub SendFile(ByVal PrinterName As String, ByVal FileName As String, Optional ByVal DocumentName As String = "RAW Document")
			Dim fStream As IO.FileStream = Nothing

			Try
				fStream = New System.IO.FileStream(FileName, IO.FileMode.Open)
				Dim BinaryReader As New System.IO.BinaryReader(fStream)
				Dim FileBuf(CInt(fStream.Length)) As Byte

				FileBuf = BinaryReader.ReadBytes(CInt(fStream.Length))
				SendBytes(PrinterName, FileBuf, DocumentName)
			Catch ex As RawPrinterException
				Throw
			Catch ex As Exception
				Throw New RawPrinterException(String.Format("Errore invio file {0} su {1}: {2}", FileName, PrinterName, ex.Message), ex)
			Finally
				' Disposing the FileStream releases the file that the BinaryReader was reading.
				If fStream IsNot Nothing Then
					fStream.Dispose()
					fStream = Nothing
				End If
			End Try
		End Sub

		''' <summary>
		''' StringToCoTaskMemAnsi makes a null-terminated ANSI copy. The count passed on is
		''' String.Length, so the terminating null is not sent.
		''' </summary>
		Public Shared Sub SendString(ByVal PrinterName As String, ByVal [String] As String, Optional ByVal DocumentName As String = "RAW Document")
			Dim pString As IntPtr = IntPtr.Zero

			Try
				Dim len As Int32 = [String].Length

				pString = Marshal.StringToCoTaskMemAnsi([String])
				SendBytes(PrinterName, pString, len, DocumentName)
			Catch ex As RawPrinterException
				Throw
			Catch ex As Exception
				Throw New RawPrinterException(String.Format("Errore invio stringa a {0}: {1}", PrinterName, ex.Message), ex)
			Finally
				If pString <> IntPtr.Zero Then Marshal.FreeCoTaskMem(pString)
			End Try
		End Sub

		Public Shared Sub SendFile(ByVal IPAddress As System.Net.IPAddress, ByVal Port As Integer, ByVal FileName As String)
			SendFile(New System.Net.IPEndPoint(IPAddress, Port), FileName)
		End Sub

		''' <summary>
		''' Reads the file as text, so its bytes are decoded by File.ReadAllText and then re-encoded
		''' by the socket overload rather than sent unchanged.
		''' </summary>
		Public Shared Sub SendFile(ByVal EndPoint As System.Net.IPEndPoint, ByVal FileName As String)
			Dim [String] As String = System.IO.File.ReadAllText(FileName)

			SendString(EndPoint, [String])
		End Sub

		Public Shared Sub SendString(ByVal IPAddress As System.Net.IPAddress, ByVal Port As Integer, ByVal [String] As String)
			SendString(New System.Net.IPEndPoint(IPAddress, Port), [String])
		End Sub

		''' <summary>
		''' Opens a TCP connection, writes the string encoded with code page 850, flushes, and
		''' closes everything. The socket is created as InterNetwork, so the endpoint must be IPv4
		''' for Connect to succeed. Any failure, including a refused connection, becomes a
		''' RawPrinterException naming the endpoint.
		''' </summary>
		Public Shared Sub SendString(ByVal EndPoint As System.Net.IPEndPoint, ByVal [String] As String)
			Dim ClientSocket As Socket = Nothing
			Dim NetworkStream As NetworkStream = Nothing
			Dim StreamWriter As IO.StreamWriter = Nothing

			Try
				ClientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
				ClientSocket.Connect(EndPoint)
				NetworkStream = New System.Net.Sockets.NetworkStream(ClientSocket)
				StreamWriter = New IO.StreamWriter(NetworkStream, System.Text.Encoding.GetEncoding(850))
				StreamWriter.Write([String])
				' Pushes the encoded bytes still held in the StreamWriter's buffer onto the socket
				' before disposal begins.
				StreamWriter.Flush()
			Catch ex As Exception
				Throw New RawPrinterException("Errore stampa su " & EndPoint.ToString & ": " & ex.Message, ex)
			Finally
				' Objects are disposed in reverse order of creation: writer, then stream, then
				' socket.
				If StreamWriter IsNot Nothing Then
					StreamWriter.Dispose()
					StreamWriter = Nothing
				End If
				If NetworkStream IsNot Nothing Then NetworkStream.Dispose()
				If ClientSocket IsNot Nothing Then ClientSocket.Dispose()
			End Try
		End Sub

	End Class
End Namespace
