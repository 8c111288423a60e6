Imports System.Runtime.InteropServices

Namespace Device
    ''' <summary>Hardware identification</summary>
    Public Class Identification
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function GetVolumeInformation(ByVal RootPathName As String, ByVal VolumeNameBuffer As System.Text.StringBuilder, ByVal VolumeNameSize As Integer,
                                                     ByRef VolumeSerialNumber As UInteger, ByRef MaximumComponentLength As UInteger, ByRef FileSystemFlags As UInteger,
                                                     ByVal FileSystemNameBuffer As System.Text.StringBuilder, ByVal FileSystemNameSize As Integer) As Boolean
        End Function

        ''' <summary>Serial number of the volume of a drive ("C:"), as bytes</summary>
        Public Shared Function GetHardDiskID(ByVal Drive As String) As Byte()
            Dim Serial, MaxLen, Flags As UInteger
            If Not GetVolumeInformation(Drive.TrimEnd("\"c) & "\", Nothing, 0, Serial, MaxLen, Flags, Nothing, 0) Then Throw New ComponentModel.Win32Exception
            Return BitConverter.GetBytes(Serial)
        End Function
    End Class
End Namespace
