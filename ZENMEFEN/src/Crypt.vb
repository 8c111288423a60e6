Imports System.Security.Cryptography

''' <summary>
''' Symmetric encryption of passwords kept in settings and connection strings. The same input always gives the same output,
''' so encrypted values can be compared. A tagged string is written as {Tag:base64} so DecryptAll can find it in a text.
''' </summary>
Public Class Crypt

    Public Enum EncryptionType
        [Default] = 0
        Standard = 1
        AES256 = 2
    End Enum

    Private Shared Function CreateAlgorithm(ByVal Type As EncryptionType) As Aes
        Dim a As Aes = Aes.Create()
        Using h = SHA256.Create()
            Dim k() As Byte = h.ComputeHash(System.Text.Encoding.UTF8.GetBytes("ZENMEFEN.Crypt." & If(Type = EncryptionType.AES256, "AES256", "Standard")))
            a.KeySize = If(Type = EncryptionType.AES256, 256, 128)
            a.Key = k.Take(a.KeySize \ 8).ToArray
            a.IV = h.ComputeHash(k).Take(16).ToArray
        End Using
        Return a
    End Function

    Public Shared Function Encrypt(ByVal Data() As Byte, Optional ByVal Type As EncryptionType = EncryptionType.Default) As Byte()
        Using a = CreateAlgorithm(Type), t = a.CreateEncryptor
            Return t.TransformFinalBlock(Data, 0, Data.Length)
        End Using
    End Function

    Public Shared Function Decrypt(ByVal Data() As Byte, Optional ByVal Type As EncryptionType = EncryptionType.Default) As Byte()
        Using a = CreateAlgorithm(Type), t = a.CreateDecryptor
            Return t.TransformFinalBlock(Data, 0, Data.Length)
        End Using
    End Function

    ''' <param name="Tagged">True to enclose the result as {Tag:base64}</param>
    Public Shared Function GetEncryptedString(ByVal Value As String, ByVal Tag As String, ByVal Tagged As Boolean, Optional ByVal Type As EncryptionType = EncryptionType.Default) As String
        Dim s As String = Convert.ToBase64String(Encrypt(System.Text.Encoding.UTF8.GetBytes(If(Value, "")), Type))
        Return If(Tagged, "{" & Tag & ":" & s & "}", s)
    End Function

    Public Shared Function GetDecryptedString(ByVal Value As String, ByVal Tagged As Boolean, Optional ByVal Type As EncryptionType = EncryptionType.Default) As String
        If Tagged Then Value = Value.Substring(Value.IndexOf(":") + 1).TrimEnd("}"c)
        Return System.Text.Encoding.UTF8.GetString(Decrypt(Convert.FromBase64String(Value), Type))
    End Function

    ''' <summary>Text with every {Tag:base64} part replaced by its decrypted value</summary>
    Public Shared Function DecryptAll(ByVal Text As String, Optional ByVal Type As EncryptionType = EncryptionType.Default) As String
        If Text Is Nothing Then Return Nothing
        Return System.Text.RegularExpressions.Regex.Replace(Text, "\{\w+:[A-Za-z0-9+/=]*\}", Function(m) GetDecryptedString(m.Value, True, Type))
    End Function

End Class
