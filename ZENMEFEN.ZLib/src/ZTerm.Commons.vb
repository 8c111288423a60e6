Imports System.Threading.Thread
Imports System.Threading
Imports System.Text
Imports System.Windows.Forms

Partial Public MustInherit Class ZTerm
    Implements IDisposable
    Implements ICloneable

#Region "Commons"

    Private Shared Function GetPrivilegedUserKey(ByVal Address As String) As String
        Dim C32 As New CRC.CRC32

        Address = Address.Trim.ToUpper
        Return Binary.GetHexStr(Crypt.Encrypt(C32.GetBytes(System.Text.Encoding.Default.GetBytes(Address)), Crypt.EncryptionType.Standard))
    End Function

    Private Shared Function GetPrivilegedAddress(ByVal Address As String) As String
        Return Address & "{" & GetPrivilegedUserKey(Address) & "}"
    End Function

    Private Sub InternalCheckAuth()
        If Not PrivilegedUser AndAlso pFailedAuth Then
            Disconnect(False)
            Throw New ZTermCommException(ZTermCommException.ErrorEnum.FailedAuthentication, "Terminale non riconosciuto")
        End If
    End Sub

    Private Shared Function CheckPrivilegedUserKey(ByVal Address As String, ByVal Key As String) As Boolean
        Dim NewKey As String

        NewKey = GetPrivilegedUserKey(Address)
        Return (Key = NewKey)
    End Function

    Protected Function CheckConnected(Optional ByVal ThrowException As Boolean = True, Optional ByVal CheckAuth As Boolean = True) As Boolean
        If CheckAuth Then InternalCheckAuth()
        If Not pConnected Then
            If ThrowException Then
                Throw New ZTermCommException(ZTermCommException.ErrorEnum.DeviceNotConnected, "Device not connected")
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    Protected Function ReadData(ByVal Command As ZPacket.CommandEnum, Optional ByVal UserBuf() As Byte = Nothing) As Byte()
        Dim ReadP As ZPacket, Buf() As Byte, Out() As Byte
        Dim BufLen As Integer, FragLen As Integer

        Dim nParts As Integer = 0
        Dim CurDataLen As Integer, End_Of_Data As Boolean = False

        OnDataDownloadStart(New DataDownloadStartEventArgs(Command))

        ReDim Buf(10)
        Buf(0) = 0
        Array.Copy(BitConverter.GetBytes(CInt(Command)), 0, Buf, 1, 2)
        If UserBuf IsNot Nothing AndAlso UserBuf.Length > 0 Then
            If UserBuf.Length > 8 Then Throw New ArgumentException("UserBuf can be at maximum 8 bytes")
            Array.Copy(UserBuf, 0, Buf, 3, UserBuf.Length)
        End If

        ReadP = SendAndWaitReply(ZPacket.CommandEnum.QueryData, Buf, 5000, ZPacket.CommandEnum.NoCommand, ZPacket.CommandEnum.NoCommand)
        If ReadP Is Nothing Then
            Return Nothing
        End If

        Select Case ReadP.Command
            Case ZPacket.CommandEnum.Data
                Out = ReadP.Data
                nParts += 1

                OnDataDownloadProgress(New DataDownloadProgressEventArgs(Command, ReadP.Data, ReadP.Data.Length, ReadP.Data.Length))

            Case ZPacket.CommandEnum.Reply_OK
                Dim BufOK() As Byte, IsUnicode As Boolean, Hash As UInt32
                BufOK = ReadP.Data
                IsUnicode = (BufOK(0) <> 0)
                BufLen = BitConverter.ToInt32(BufOK, 1)
                FragLen = BitConverter.ToInt32(BufOK, 5)
                Hash = BitConverter.ToUInt32(BufOK, 9)

                If BufLen < 0 Then
                    Throw New ZTermCommException(ZTermCommException.ErrorEnum.UnknownError, "Dimensione dati dichiarata dal terminale non valida: " & BufLen.ToString)
                End If

                ' The terminal is going to send one packet with command DATA,
                '  or N packet, with PreareData (1500)

                ReDim Out(BufLen - 1)
                ReDim Buf(7)
                Array.Copy(BitConverter.GetBytes(BufLen), 0, Buf, 4, 4)
                ReadP = SendAndWaitReply(ZPacket.CommandEnum.ReadData, Buf, 0, ZPacket.CommandEnum.PrepareData, ZPacket.CommandEnum.NoCommand)

                BufLen = BitConverter.ToInt32(ReadP.Data, 0)
                FragLen = BitConverter.ToInt32(ReadP.Data, 4)

                If FragLen > 262144 Then
                    Throw New ApplicationException("Dimensione pacchetti richiesti dal terminale troppo grande per il buffer allocato")
                End If
                If BufLen < 0 OrElse BufLen > Out.Length OrElse FragLen <= 0 Then
                    Throw New ZTermCommException(ZTermCommException.ErrorEnum.UnknownError, "Dimensioni dati dichiarate dal terminale non valide")
                End If

                Do
                    ReadP = WaitReply(0, ReadP.ReplyID, 0, ZPacket.CommandEnum.Data, ZPacket.CommandEnum.Reply_OK)

                    Select Case ReadP.Command
                        Case ZPacket.CommandEnum.Data
                            Dim Offset As Long = CLng(ReadP.SessionID) * CLng(FragLen)
                            If Offset < 0 OrElse Offset + ReadP.Data.Length > Out.Length Then
                                Throw New ZTermCommException(ZTermCommException.ErrorEnum.UnknownError, "Frammento dati ricevuto dal terminale fuori dai limiti del buffer")
                            End If
                            Array.Copy(ReadP.Data, 0, Out, CInt(Offset), ReadP.Data.Length)
                            CurDataLen += ReadP.Data.Length
                            nParts += 1

                            OnDataDownloadProgress(New DataDownloadProgressEventArgs(Command, ReadP.Data, BufLen, CurDataLen))
                        Case ZPacket.CommandEnum.Reply_OK
                            'Data sent
                            End_Of_Data = True
                    End Select
                Loop Until (End_Of_Data And CurDataLen >= BufLen)

            Case ZPacket.CommandEnum.Reply_Error, ZPacket.CommandEnum.Reply_AttLogNoData
                Return Nothing
            Case ZPacket.CommandEnum.Reply_NoData
                'No Data Stored
                Return Nothing
            Case Else
                Throw New ZTermCommException(ZTermCommException.ErrorEnum.UnknownError, "Reply to QueryData unknown: " & ReadP.Command.ToString)
        End Select

        Return Out
    End Function

    Public Shared Function ParseAttLog(ByVal Buf() As Byte, ByVal Format As AttendanceLogFormat) As AttendanceRecord()
        Dim Record As AttendanceRecord
        Dim Cnt As Integer = 0
        Dim Res() As AttendanceRecord
        Dim Pos As Integer = 4 'Skip datalen

        ReDim Res(BitConverter.ToInt32(Buf, 0) \ AttendanceRecord.RecordLen(Format) - 1)

        Do While Pos <= Buf.Length - AttendanceRecord.RecordLen(Format)
            Record = New AttendanceRecord(Buf, Pos, Format)
            Res(Cnt) = Record
            Pos += AttendanceRecord.RecordLen(Format)
            Cnt += 1
        Loop

        Return Res
    End Function

    Public Shared Function ParseAttLogPermissive(ByVal Buf() As Byte, ByVal Format As AttendanceLogFormat, ByRef WrongRecords() As ZTermWrongAttendanceRecord) As AttendanceRecord()
        Dim Record As AttendanceRecord
        Dim Res As New List(Of AttendanceRecord)
        Dim Cnt As Integer = 0
        Dim Pos As Integer = 4 'Skip datalen
        Dim Wrong As New List(Of ZTermWrongAttendanceRecord)
        Dim TotRecs As Integer

        TotRecs = BitConverter.ToInt32(Buf, 0) \ AttendanceRecord.RecordLen(Format)

        Do While Pos <= Buf.Length - AttendanceRecord.RecordLen(Format)
            Try
                Record = New AttendanceRecord(Buf, Pos, Format)
                Res.Add(Record)
            Catch ex As Exception
                Dim BadBits(AttendanceRecord.RecordLen(Format) - 1) As Byte

                Array.Copy(Buf, Pos, BadBits, 0, AttendanceRecord.RecordLen(Format))
                Wrong.Add(New ZTermWrongAttendanceRecord(ex, BadBits))
            End Try
            Pos += AttendanceRecord.RecordLen(Format)
            Cnt += 1
        Loop

        WrongRecords = Wrong.ToArray

        Return Res.ToArray
    End Function

    Protected Function ParseUsersBuf(ByVal Buf() As Byte) As UserInfo()
        Dim Record As UserInfo
        Dim Cnt As Integer = 0
        Dim Res() As UserInfo
        Dim Pos As Integer = 4 'Skip datalen

        ReDim Res(BitConverter.ToInt32(Buf, 0) \ UserInfo.RecordLen(UserFormat) - 1)

        Do While Pos <= Buf.Length - UserInfo.RecordLen(UserFormat)
            Record = New UserInfo(Buf, Pos, UserFormat)
            Res(Cnt) = Record
            Pos += UserInfo.RecordLen(UserFormat)
            Cnt += 1
        Loop

        Return Res
    End Function

    Protected Function ParseFingerprintTemplates(ByVal Buf() As Byte) As FingerprintInfo()
        Dim FPList As New List(Of FingerprintInfo)
        Dim ItemDataLen As UShort
        Dim Fingerprint As FingerprintInfo
        Dim Pos As Integer = 4 'Skip datalen

        Do While Pos < Buf.Length
            ItemDataLen = BitConverter.ToUInt16(Buf, Pos)

            If Pos + ItemDataLen > Buf.Length Then
                Throw New ArgumentException("Buffer too short parsing fingerprint templates")
            End If

            Fingerprint = New FingerprintInfo(Buf, Pos + 2, ItemDataLen - 2)
            FPList.Add(Fingerprint)

            Pos += ItemDataLen
        Loop

        Return FPList.ToArray
    End Function

    Protected Function CalcHash(ByVal Buf() As Byte, Optional ByVal StartOffset As Integer = 0, Optional ByVal Length As Integer = -1) As Integer
        Dim Hash As UInt32 = 0
        Dim G As UInt32

        For i As Integer = StartOffset To If(Length < 0, Buf.Length - 1, StartOffset + Length - 1)
            Hash = (Hash << 4) + Buf(i)
            G = Hash And &HF0000000
            If G Then
                Hash = Hash Xor (G >> 24)
                Hash = Hash Xor G
            End If
        Next
        Return Hash Mod 16711679
    End Function

    ''' <summary>
    ''' Utility function to convert a TransitionTime to an Absolute Date
    ''' in the current year
    ''' </summary>
    ''' <param name="TT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetThisYearTransitionDateTime(ByVal TT As TimeZoneInfo.TransitionTime) As Date
        'Works only for special TimeZoneInfo
        Static CalendarX As System.Globalization.Calendar = System.Globalization.CultureInfo.CurrentCulture.Calendar
        Dim StartW, FirstWN, SecondWN As Integer
        Dim WD1, WD2 As Integer
        Dim MD2 As Date

        StartW = (TT.Week - 1) * 7 + 1

        WD1 = CalendarX.GetDayOfWeek(New Date(Now.Year, TT.Month, 1))
        WD2 = TT.DayOfWeek

        If WD1 <= WD2 Then
            FirstWN = StartW + (WD2 - WD1)
        Else
            FirstWN = StartW + (7 - WD1 + WD2)
        End If
        If FirstWN > CalendarX.GetDaysInMonth(Now.Year, TT.Month) Then
            SecondWN = FirstWN - 7
        Else
            SecondWN = FirstWN
        End If

        MD2 = New Date(Now.Year, TT.Month, SecondWN, TT.TimeOfDay.Hour, TT.TimeOfDay.Minute, TT.TimeOfDay.Second)
        Return MD2
    End Function

    Friend Shared Function DecodeDateTime(ByVal Value As UInt32) As Date
        Dim Second, Minutes, Hours, Days, Months, Years As Integer

        'Stored in compact form: second * 60 + Minutes * 60 * 60 ...

        Second = (Value Mod 60)
        Value \= 60
        Minutes = Value Mod 60
        Value \= 60
        Hours = Value Mod 24
        Value \= 24
        Days = Value Mod 31 + 1
        Value \= 31
        Months = Value Mod 12 + 1
        Value \= 12
        Years = Value + 2000

        If Minutes < 0 Then Minutes = 0
        Return New Date(Years, Months, Days, Hours, Minutes, Second)
    End Function

    Protected Function EncodeDateTime(ByVal DateTime As Date) As UInt32
        Return DateTime.Second + (DateTime.Minute * 60) + (DateTime.Hour * 60 * 60) + (DateTime.Day - 1 + (DateTime.Month - 1) * 31 + (DateTime.Year - 2000) * 12 * 31) * 24 * 60 * 60
    End Function

    Protected Function DecodeDaylightSavingTime(ByVal Value As Integer) As DaylightTime
        Dim Bytes() As Byte = BitConverter.GetBytes(Value)

        Return New DaylightTime(Bytes(3), Bytes(2), Bytes(1), Bytes(0))
    End Function

    Protected Function EncodeDaylightSavingTime(ByVal Month As Integer, ByVal Day As Integer, ByVal Hour As Integer, ByVal Minute As Integer) As Integer
        Dim Bytes(3) As Byte

        Bytes(3) = CByte(Month)
        Bytes(2) = CByte(Day)
        Bytes(1) = CByte(Hour)
        Bytes(0) = CByte(Minute)
        Return BitConverter.ToInt32(Bytes, 0)
    End Function

    Protected Function EncodeDaylightSavingTime(ByVal Time As DaylightTime) As Integer
        Return EncodeDaylightSavingTime(Time.Month, Time.Day, Time.Hour, Time.Minute)
    End Function

    Protected Function GetBinString(ByRef Buf() As Byte, ByVal Index As Integer, Optional ByVal Length As Integer = -1) As String
        If Length = -1 AndAlso Buf IsNot Nothing Then Length = Buf.Length - Index

        If Buf IsNot Nothing AndAlso Index < Buf.Length AndAlso Index + Length <= Buf.Length Then
            If Buf(Index + Length - 1) = 0 Then
                Length -= 1
                If Length > 0 Then
                    Return System.Text.Encoding.Default.GetString(Buf, Index, Length)
                Else
                    Return ""
                End If
            Else
                Return System.Text.Encoding.Default.GetString(Buf, Index, Length)
            End If
        Else
            Return ""
        End If
    End Function

    Protected Function NewReplyID() As Long
        If pLastReplyID < 65535 Then
            pLastReplyID += 1
        Else
            pLastReplyID = 0
        End If
        Return pLastReplyID
    End Function

    Protected Sub RaiseException(ByVal ex As ZTermCommException)
        pLastError = ex
        pLastErrDate = Now
        Throw ex
    End Sub

    Protected Shared Function MakeKey(ByVal SessionID As Integer, ByVal Key As Integer) As Byte()
        Dim RandomByte As Byte
        Dim Swap(1) As Byte

        If Key < 0 Then
            Throw New ArgumentOutOfRangeException("Key", "Il Pin non può essere negativo")
        End If
        If CStr(Key).Length > 6 Then
            Throw New ArgumentOutOfRangeException("Key", "Il pin non può avere più di sei cifre")
        End If

        Dim Buf() As Byte = BitConverter.GetBytes(Key)
        Binary.InvertBits(Buf)
        Buf = BitConverter.GetBytes(BitConverter.ToInt32(BitConverter.GetBytes(BitConverter.ToUInt32(Buf, 0) + SessionID), 0))

        Buf(0) = Buf(0) Xor 90
        Buf(1) = Buf(1) Xor 75
        Buf(2) = Buf(2) Xor 83
        Buf(3) = Buf(3) Xor 79

        Swap(0) = Buf(2)
        Swap(1) = Buf(3)
        Buf(2) = Buf(0)
        Buf(3) = Buf(1)
        Buf(0) = Swap(0)
        Buf(1) = Swap(1)

        RandomByte = CByte(SHA.GetRandomValue(0, 255))
        Buf(0) = Buf(0) Xor RandomByte
        Buf(1) = Buf(1) Xor RandomByte
        Buf(2) = RandomByte
        Buf(3) = Buf(3) Xor RandomByte

        Return Buf
    End Function

    Protected Overridable Function ConvertFirmwareMonth(ByVal OriginalStr As String) As String
        Dim MonthIndex As Integer = 0
        Static MonthNames() As String = {"JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}

        If OriginalStr.Length < 20 Then
            Throw New ArgumentException("Versione firmware troppo corta, previsti 20 caratteri")
        End If

        Do
            If OriginalStr.Substring(9, 3).ToUpper = MonthNames(MonthIndex) Then Exit Do
            MonthIndex += 1
        Loop While MonthIndex <= 11

        If MonthIndex > 11 Then
            Throw New ArgumentException("Versione firmware in formato non previsto: " & OriginalStr)
        End If

        Return String.Format("{0} {1}-{2}-{3}", OriginalStr.Substring(0, 8), OriginalStr.Substring(16, 4), (MonthIndex + 1).ToString("00"), CInt(OriginalStr.Substring(13, 2)).ToString("00"))
    End Function

    Protected Sub OnRTFingerPress(ByVal Packet As ZPacket)
        If pSynchroForm Is Nothing OrElse Not pSynchroForm.InvokeRequired Then   'Not initialized or not invokerequired, just run it
            OnRTFingerPressEx(New ZTermRealTimeEventEventArgs(Packet))
        Else 'Synchro form under a different thread, marshall code
            pSynchroForm.BeginInvoke(OnRTFingerPressMarshaller, New ZTermRealTimeEventEventArgs(Packet))
        End If
    End Sub
    Private Sub OnRTFingerPressEx(ByVal EA As ZTermRealTimeEventEventArgs)
        RaiseEvent RTFingerPress(Me, EA)
    End Sub

#End Region

End Class
