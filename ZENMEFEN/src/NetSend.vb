' Sends a text message through the netapi32 NetMessageBufferSend function and turns numeric
' results into English text. SendMessage packs its four strings into a NetMessageData value and
' hands it to NetSendMessage, which checks and normalises the fields before the native call.
' GetResultString describes the codes that call or the checks can return.
Imports System.Runtime.InteropServices

''' <summary>
''' Classe di invio dei messaggi di testo
''' </summary>
Public Class NetSend

    ''' <summary>
    ''' Windows error codes, from the native call or, for ERROR_INVALID_PARAMETER, from
    ''' NetSendMessage itself.
    ''' </summary>
    Const ERROR_ACCESS_DENIED As Long = 5&
    Const ERROR_BAD_NETPATH As Long = 53&
    Const ERROR_INVALID_PARAMETER As Long = 87&
    Const ERROR_NOT_SUPPORTED As Long = 50&
    Const ERROR_INVALID_NAME As Long = 123&

    ''' <summary>
    ''' Network codes are offsets from NERR_BASE, so NERR_NameNotFound is 2100 + 173 = 2273.
    ''' </summary>
    Const NERR_BASE As Long = 2100&
    Const NERR_SUCCESS As Long = 0&
    Const NERR_NetworkError As Long = NERR_BASE + 36&
    Const NERR_NameNotFound As Long = NERR_BASE + 173&
    Const NERR_UseNotFound As Long = NERR_BASE + 150&
    Const MAX_COMPUTERNAME As Long = 15&

    Const VER_PLATFORM_WIN32s As Long = 0&
    Const VER_PLATFORM_WIN32_WINDOWS As Long = 1&
    Const VER_PLATFORM_WIN32_NT As Long = 2&

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Private Structure OSVERSIONINFO
        Dim OSVSize As Long
        Dim dwVerMajor As Long
        Dim dwVerMinor As Long
        Dim dwBuildNumber As Long
        Dim PlatformID As Long
        Public szCSDVersion As String
    End Structure

    Private Structure NetMessageData
        Dim ServerName As String
        Dim SendTo As String
        Dim SendFrom As String
        Dim Message As String
    End Structure

    ''' <summary>
    ''' The caller supplies the message buffer length in bytes, not characters.
    ''' </summary>
    Private Declare Unicode Function NetMessageBufferSend Lib "netapi32" ( _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef servername As String, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef msgname As String, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef fromname As String, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef msgbuf As String, _
    ByVal msgbuflen As Integer) As Integer


    Public Shared Function SendMessage(ByVal ServerName As String, _
    ByVal SendTo As String, ByVal SendFrom As String, ByVal Message As String) As Integer

        Dim MsgData As New NetMessageData

        MsgData.ServerName = ServerName
        MsgData.SendTo = SendTo
        MsgData.SendFrom = SendFrom
        MsgData.Message = Message

        Return NetSendMessage(MsgData)

    End Function

    Private Shared Function NetSendMessage(ByVal msgData As NetMessageData) As Integer

        ' An empty recipient is rejected before any native call, returning 87.
        If msgData.SendTo = "" Then
            Return ERROR_INVALID_PARAMETER
        End If

        ' A nonzero Len counts as True, so an empty or Nothing message sends nothing and falls
        ' through to NERR_SUCCESS.
        If Len(msgData.Message) Then
            ' Empty server and sender names are passed as Nothing rather than as empty strings.
            If Len(msgData.ServerName) = 0 Then
                msgData.ServerName = Nothing
            End If

            If Len(msgData.SendFrom) = 0 Then
                msgData.SendFrom = Nothing
            End If

            ' The length is doubled because each UTF-16 character takes two bytes, so "Hi" is sent
            ' as 4 bytes.
            Return NetMessageBufferSend( _
            msgData.ServerName, _
            msgData.SendTo, _
            msgData.SendFrom, _
            msgData.Message, _
            Len(msgData.Message) * 2)
        End If

        Return NERR_SUCCESS

    End Function

    Public Shared Function GetResultString(ByVal nError As Long) As String

        Select Case nError
            Case NERR_SUCCESS
                Return "The message was successfully sent"

            Case NERR_NameNotFound
                Return "Send To not found"

            Case NERR_NetworkError
                Return "General network error occurred"

            Case NERR_UseNotFound
                Return "Network connection not found"

            Case ERROR_ACCESS_DENIED
                Return "Access to computer denied"

            Case ERROR_BAD_NETPATH
                Return "Sent From server name not found."

            Case ERROR_INVALID_PARAMETER
                Return "Invalid parameter(s) specified."

            Case ERROR_NOT_SUPPORTED
                Return "Network request not supported."

            Case ERROR_INVALID_NAME
                Return "Illegal character or malformed name."

            ' Any code not listed above, including other native errors, gets this generic text.
            Case Else
                Return "Unknown error executing command."

        End Select

    End Function

    ''' <summary>
    ''' Cuts a string at its first null character; InStr is 1-based, so Result - 1 is the number of
    ''' characters kept, and a string with no null is returned whole.
    ''' </summary>
    Private Function TrimNull(ByVal item As String) As String

        Dim Result As Integer

        Result = InStr(item, vbNullChar)

        If (Result) Then
            Return Left$(item, Result - 1)
        Else
            Return item
        End If
    End Function

End Class
