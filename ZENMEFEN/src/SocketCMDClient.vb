' Client for a line-based text command protocol over TCP. Connect opens the TcpClient and reads a
' greeting line to fill ServerVersion. SendCMD writes one "CMD:" line built from its arguments,
' then collects the following "REP:" lines into the shared Reply until the end marker arrives.
' SocketCMDReply keeps each reply line as a StringCollection of comma-separated fields, and its
' STD properties read the first field of the first line as an OK/ERR status. Auth is a SendCMD
' whose OK result sets the authenticated flag; Disconnect sends QUIT and replaces the TcpClient so
' the instance can connect again.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Collections.Specialized

''' <summary>
''' Ordered list of parsed reply lines; each element is a StringCollection holding one line's
''' fields.
''' </summary>
Public Class SocketCMDReply
    Inherits Collections.CollectionBase
    Implements ICloneable

    'ERROR HANDLING FUNCTIONS
    Public ReadOnly Property STDResult() As SocketCMDResult
        Get
            If Me.List.Count > 0 Then
                Dim SCMD As StringCollection = List.Item(0)                              'SE C'è una risposta
                If SCMD.Count > 0 Then
                    ' Example: the line "REP:ERR,Bad user" is stored as ERR and Bad user and
                    ' yields ReplyERR; a first field of " ok " yields ReplyOK because it is
                    ' trimmed and upper-cased.
                    Select Case SCMD.Item(0).ToUpper.Trim
                        Case "OK"
                            Return SocketCMDResult.ReplyOK
                        Case "ERR"
                            Return SocketCMDResult.ReplyERR
                        Case Else
                            Return SocketCMDResult.ReplyOther
                    End Select
                Else
                    Return SocketCMDResult.NoReply
                End If
            Else
                Return SocketCMDResult.NoReply
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the second field of the first line when the status is ERR, an empty string if that
    ''' line has no second field, and "No Error!" for any other status.
    ''' </summary>
    Public ReadOnly Property STDErrDesc() As String
        Get
            If Me.STDResult = SocketCMDResult.ReplyERR Then
                Dim SCMD As StringCollection = List.Item(0)
                If SCMD.Count > 1 Then
                    Return SCMD.Item(1)
                Else
                    Return ""
                End If
            Else
                Return "No Error!"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Falls back to DefaultDescription only when an ERR line carries no description; for any other
    ''' status the non-empty "No Error!" is returned instead.
    ''' </summary>
    Public ReadOnly Property STDErrDesc(ByVal DefaultDescription As String) As String
        Get
            STDErrDesc = Me.STDErrDesc
            If STDErrDesc = "" Then Return DefaultDescription
        End Get
    End Property
   

    Public Function Add(ByVal value As StringCollection) As Integer
        Return Me.List.Add(value)
    End Function

   Default Public Property Item(ByVal index As Integer) As StringCollection
      Get
         Return List(index)
      End Get
      Set(ByVal Value As StringCollection)
         List(index) = Value
      End Set
   End Property

    ''' <summary>
    ''' Each field is quoted and followed by a comma, one reply line per text line; for example, OK
    ''' and 3 render as 'OK','3', followed by a newline.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim StrBuff As New StringBuilder
        For Each Col As StringCollection In List
            For Each RepLine As String In Col
                StrBuff.Append("'" & CStr(RepLine) & "'")
                StrBuff.Append(",")
            Next
            StrBuff.Append(vbNewLine)
        Next
        Return StrBuff.ToString
    End Function

    ''' <summary>
    ''' Accepts only lines that start with the exact, case-sensitive prefix "REP:" and returns False
    ''' for others; Split keeps empty fields, so "REP:a,,b" gives three fields.
    ''' </summary>
    Friend Function AddReply(ByVal ReplyStr As String) As Boolean
        Dim CReply As New StringCollection
        If ReplyStr.StartsWith("REP:", StringComparison.Ordinal) Then
            Dim SplCom() As String = ReplyStr.Substring(4).Split(",")
            CReply.AddRange(SplCom)
            Me.List.Add(CReply)
            AddReply = True
        Else
            AddReply = False
        End If
    End Function

    ''' <summary>
    ''' Deep copy into new StringCollections, so the clone survives the Reply.Clear that SendCMD
    ''' runs before each command.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim TmpCMDReply As New SocketCMDReply

        For Each EL As Specialized.StringCollection In Me
            Dim SCol As New StringCollection
            For Item As Integer = 0 To EL.Count - 1
                SCol.Add(EL.Item(Item))
            Next
            TmpCMDReply.Add(SCol)
        Next

        Return TmpCMDReply

    End Function

End Class

''' <summary>
''' AcquireVersion fills Major, Minor and Build from the three greeting parts and sets Revision to
''' 0.
''' </summary>
Public Structure SocketCMDServerVersionInfo
    Public Major As Short
    Public Minor As Short
    Public Revision As Short
    Public Build As Short
    Friend Sub Assign(ByVal Major As Short, ByVal Minor As Short, ByVal Revision As Short, ByVal Build As Short)
        Me.Major = Major
        Me.Minor = Minor
        Me.Revision = Revision
        Me.Build = Build
    End Sub
End Structure

Public Class SocketCMDClient
    Implements IDisposable

    Private HostAddr As String
    Private HostPort As Integer = 0
    ''' <summary>
    ''' Disconnect replaces this with a fresh instance because a closed TcpClient cannot connect
    ''' again; Dispose sets it to Nothing.
    ''' </summary>
    Private TCP As New TcpClient()
    ''' <summary>
    ''' Set by Dispose so that Disconnect does not create a new TcpClient afterwards.
    ''' </summary>
    Private Destroyed As Boolean = False
    Private prvAuth As Boolean = False
    Public ServerVersion As SocketCMDServerVersionInfo

    ''' <summary>
    ''' Parsed lines of the most recent command's reply; SendCMD clears it before each command, so
    ''' callers who need an older reply should Clone it.
    ''' </summary>
    Public Reply As New SocketCMDReply

    Public Sub New(ByVal ServerAddress As String, ByVal ServerPort As Integer)
        Me.HostAddr = ServerAddress
        Me.HostPort = ServerPort
        ' With a 7000 ms read timeout, a ReadLine that waits longer throws, and AcquireVersion or
        ' SendCMD then returns False.
        TCP.ReceiveTimeout = 7000
    End Sub

    Public Sub New()
        TCP.ReceiveTimeout = 7000
    End Sub

    ''' <summary>
    ''' Reads the greeting line and parses the text after the fixed prefix as major.minor.build; for
    ''' example, the prefix followed by "2.5.31" gives Major 2, Minor 5, Revision 0, Build 31. A
    ''' shorter line, a missing line or a non-numeric part throws and is caught, returning False.
    ''' </summary>
    Private Function AcquireVersion() As Boolean
        Dim TCPReader As New StreamReader(TCP.GetStream)
        Const keyString As String = "INF:PW-Net ver. "
        Try
            Dim Reply As String = TCPReader.ReadLine
            AcquireVersion = False

            If Reply.Substring(0, keyString.Length) = keyString Then
                Dim splitVersionPart() As String = Reply.Substring(keyString.Length).Split(".")
                If splitVersionPart.Length = 3 Then
                    Me.ServerVersion.Assign(CShort(splitVersionPart(0)), CShort(splitVersionPart(1)), 0, CShort(splitVersionPart(2)))
                    AcquireVersion = True
                End If
            End If

        Catch ex As System.Net.Sockets.SocketException
            AcquireVersion = False
        Catch ex As Exception
            AcquireVersion = False
        End Try
    End Function

    Public Function Connect() As Boolean
        ' Uses the address and port given to the constructor; after the parameterless constructor
        ' HostAddr is Nothing, so the method returns False without connecting.
        If Me.HostAddr Is Nothing Or Me.HostPort = 0 Then
            Return False
        Else
            Try
                Me.TCP.Connect(Me.HostAddr, Me.HostPort)
                ' Success needs both the TCP connect and a well-formed version greeting.
                Connect = AcquireVersion()
            Catch
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' The address and port given here are not stored, so ServerAddress and ServerPort keep their
    ''' constructor values.
    ''' </summary>
    Public Function Connect(ByVal ServerAddress As String, ByVal ServerPort As Integer) As Boolean
        Try
            TCP.Connect(ServerAddress, ServerPort)
            Connect = AcquireVersion()
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends AUTH with the two credentials as fields; only an OK first field in the reply sets the
    ''' flag.
    ''' </summary>
    Public Function Auth(ByVal Username As String, ByVal Password As String) As Boolean
        Try
            If SendCMD("AUTH", Username, Password) Then
                If Me.Reply.STDResult = SocketCMDResult.ReplyOK Then
                    prvAuth = True
                End If
            End If

            Return prvAuth
        Catch
            prvAuth = False
            Return False
        End Try

    End Function

    ReadOnly Property IsAuthenticated() As Boolean
        Get
            Return Me.prvAuth
        End Get
    End Property

    ''' <summary>
    ''' True whenever GetStream succeeds, which throws if the client is not connected or has been
    ''' disposed; the CanWrite value itself is not used.
    ''' </summary>
    ReadOnly Property IsConnected() As Boolean
        Get
            Try
                Dim CanWrite As Boolean = TCP.GetStream.CanWrite
                Return True
            Catch
                Return False
            End Try
        End Get
    End Property

    ReadOnly Property ServerAddress() As String
        Get
            Return Me.HostAddr
        End Get
    End Property

    ReadOnly Property ServerPort() As Integer
        Get
            Return Me.HostPort
        End Get
    End Property

    Public Function SendCMD(ByVal ParamArray Args() As String) As Boolean
        Dim TCPOut As StreamWriter
        Dim TCPIn As StreamReader
        ' Example: SendCMD("AUTH","u","p") writes the line CMD:AUTH,u,p.
        Dim RawCMD As String = "CMD:" & String.Join(",", Args)

        Try

            TCPOut = New StreamWriter(TCP.GetStream)
            Dim ReadLine As String
            Dim KeepScanning As Boolean = True
            Dim strBuilder As New StringBuilder(1024)
            ' Cleared before writing, so Reply holds only lines from this command; after a failure
            ' it keeps whatever lines were read before the error.
            Reply.Clear()
            TCPOut.WriteLine(RawCMD)
            TCPOut.Flush()
            TCPIn = New StreamReader(TCP.GetStream)

            Do
                ReadLine = TCPIn.ReadLine
                ' Reading stops only at the exact end-marker line, and AddReply drops lines
                ' without the REP prefix; a closed stream, which makes ReadLine return Nothing, or
                ' a receive timeout throws and the method returns False.
                If ReadLine.Substring(0) <> "REP:-+[END]+-" Then
                    Reply.AddReply(ReadLine)
                Else
                    KeepScanning = False
                End If
            Loop While KeepScanning = True

            ' True means a complete reply was read, not that the server accepted the command;
            ' Reply.STDResult tells that.
            SendCMD = True
        Catch ex As Exception
            SendCMD = False
        End Try

    End Function

    ''' <summary>
    ''' Sends QUIT on a best-effort basis, ignoring write errors, and then closes the client; unless
    ''' Dispose has run, a new TcpClient with the same timeout replaces it so Connect can be called
    ''' again.
    ''' </summary>
    Public Sub Disconnect()
        Try
            Dim TmpTCPOutWriter As New StreamWriter(TCP.GetStream)
            TmpTCPOutWriter.WriteLine("QUIT")
            TmpTCPOutWriter.Flush()
        Catch
        Finally
            If Not (TCP Is Nothing) Then TCP.Close()
        End Try
        If Not Destroyed Then
            TCP = New TcpClient()
            TCP.ReceiveTimeout = 7000
        End If
    End Sub

    ''' <summary>
    ''' Afterwards IsConnected returns False, and SendCMD and Connect fail inside their catch blocks
    ''' and return False.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not (TCP Is Nothing) Then TCP.Close()
        TCP = Nothing
        Destroyed = True
    End Sub

End Class
