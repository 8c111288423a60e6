' Stores database connection settings as string key/value dictionaries and persists a list of them
' in the current user's registry. Each DBConnectionInfo round-trips through a single string:
' ToString escapes and joins its pairs, and the string constructor splits and unescapes them.
' DBConnectionsList.Save writes each entry's string as a numbered registry value, and Load
' rebuilds the entries from those values in the same order. Values can be stored encrypted through
' Crypt, while the one-argument Item getter passes what it reads through Crypt.GetDecryptedString,
' so the typed getters and FindItem see the decrypted text.
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Text

Public Class DBConnectionInfo
    Inherits Dictionary(Of String, String)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Parses the format produced by ToString by splitting pairs on ';' and then on '='. Each piece
    ''' must contain exactly one '=', or ArgumentException is raised. Escapes are undone after
    ''' splitting, so a stored 'a=x[#59]y' yields key 'a' with value 'x;y'. Values are added as
    ''' stored, without being encrypted again, and a repeated key makes the Dictionary throw.
    ''' </summary>
    Public Sub New(ByVal StoredValue As String)
        Dim Par As String()
        Dim ParItem As String()
        Dim Count As Integer
        Dim Key As String
        Dim Value As String

        Par = StoredValue.Split(CChar(";"))
        For Count = 0 To Par.Length - 1
            Value = Par(Count)
            ParItem = Value.Split("="c)
            If ParItem.Length <> 2 Then Throw New ArgumentException("Valore malformattato: """ & Value & """")
            Key = ParItem(0)
            Value = ParItem(1)

            Key = Key.Replace("[#61]", "=")
            Value = Value.Replace("[#59]", ";").Replace("[#61]", "=")

            Add(Key, Value, False)
        Next
    End Sub

    ''' <summary>
    ''' With Encrypt True only the Crypt-encrypted form of Value is kept.
    ''' </summary>
    Public Overloads Sub Add(ByVal Key As String, ByVal Value As String, ByVal Encrypt As Boolean)
        If Encrypt Then
            MyBase.Add(Key, Crypt.GetEncryptedString(Value, "PWS", True))
        Else
            MyBase.Add(Key, Value)
        End If
    End Sub

    Public Overloads Function ContainsValue(ByVal Value As String, ByVal Encrypt As Boolean) As Boolean
        If Encrypt Then
            Return MyBase.ContainsValue(Crypt.GetEncryptedString(Value, "PWS", True))
        Else
            Return MyBase.ContainsValue(Value)
        End If
    End Function

    ''' <summary>
    ''' With Encrypt True the setter stores encrypted text. With Encrypt False both directions
    ''' access the stored text unchanged, which ToString relies on.
    ''' </summary>
    Public Overloads Property Item(ByVal Key As String, ByVal Encrypt As Boolean) As String
        Get
            If Encrypt Then
                Return Crypt.GetDecryptedString(Item(Key), True, Crypt.EncryptionType.Default)
            Else
                Return MyBase.Item(Key)
            End If
        End Get
        Set(ByVal value As String)
            If Encrypt Then
                MyBase.Item(Key) = Crypt.GetEncryptedString(value, "PWS", True)
            Else
                MyBase.Item(Key) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter decrypts the stored text, while the setter stores the value as given. GetValue,
    ''' GetIntValue, GetBoolValue and FindItem all read through this getter.
    ''' </summary>
    Public Overloads Property Item(ByVal Key As String) As String
        Get
            Return Crypt.GetDecryptedString(MyBase.Item(Key), True, Crypt.EncryptionType.Default)
        End Get
        Set(ByVal value As String)
            MyBase.Item(Key) = value
        End Set
    End Property

    Public Function GetValue(ByVal Key As String, ByVal DefaultValue As String) As String
        If ContainsKey(Key) Then
            Return Item(Key)
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' CInt throws when the stored text is not numeric; only a missing key falls back to
    ''' DefaultValue.
    ''' </summary>
    Public Function GetIntValue(ByVal Key As String, ByVal DefaultValue As Integer) As Integer
        If ContainsKey(Key) Then
            Return CInt(Item(Key))
        Else
            Return DefaultValue
        End If
    End Function

    Public Function GetBoolValue(ByVal Key As String, ByVal DefaultValue As Boolean) As Boolean
        If ContainsKey(Key) Then
            Return ConvertToBoolean(Item(Key), DefaultValue)
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Updates an existing key or adds a new one, so unlike Add it does not fail on a key that is
    ''' already present.
    ''' </summary>
    Public Overloads Sub SetValue(ByVal Key As String, ByVal Value As String, Optional ByVal Encrypt As Boolean = False)
        If ContainsKey(Key) Then
            Item(Key, Encrypt) = Value
        Else
            Add(Key, Value, Encrypt)
        End If
    End Sub

    Public Overloads Sub SetValue(ByVal Key As String, ByVal Value As Integer, Optional ByVal Encrypt As Boolean = False)
        If ContainsKey(Key) Then
            Item(Key, Encrypt) = CStr(Value)
        Else
            Add(Key, CStr(Value), Encrypt)
        End If
    End Sub

    Public Overloads Sub SetValue(ByVal Key As String, ByVal Value As Boolean, Optional ByVal Encrypt As Boolean = False)
        If ContainsKey(Key) Then
            Item(Key, Encrypt) = ConvertToString(Value)
        Else
            Add(Key, ConvertToString(Value), Encrypt)
        End If
    End Sub

    ''' <summary>
    ''' Writes the stored text without decrypting it, escaping '=' in keys and both ';' and '=' in
    ''' values, then joins the pairs with ';'. For example, key 'a' with value 'x;y' gives
    ''' 'a=x[#59]y'.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim RetVal As New StringBuilder
        Dim Value As String
        For Each Key As String In Keys
            If RetVal.Length > 0 Then RetVal.Append(";")
            Value = Item(Key, False)
            Key = Key.Replace("=", "[#61]")
            Value = Value.Replace(";", "[#59]").Replace("=", "[#61]")
            RetVal.AppendFormat("{0}={1}", Key, Value)
        Next
        Return RetVal.ToString
    End Function

End Class

''' <summary>
''' List of connection entries persisted as values 'Item-0', 'Item-1', and so on, under a key in
''' HKEY_CURRENT_USER.
''' </summary>
Public Class DBConnectionsList
    Inherits List(Of DBConnectionInfo)

    Protected ProviderName As String
    Protected RegPath As String
    Protected RegKey As RegistryKey

    Sub New(ByVal ProviderName As String)
        Me.ProviderName = ProviderName
    End Sub

    Sub New(ByVal ProviderName As String, ByVal RegistryPath As String)
        Me.ProviderName = ProviderName
        Me.RegistryPath = RegistryPath
    End Sub

    ''' <summary>
    ''' Returns the first entry whose decrypted value for Key equals Value, or Nothing when no entry
    ''' matches.
    ''' </summary>
    Public Function FindItem(ByVal Key As String, ByVal Value As String) As DBConnectionInfo
        For Each sw As DBConnectionInfo In Me
            If sw.ContainsKey(Key) AndAlso sw.Item(Key) IsNot Nothing AndAlso sw.Item(Key) = Value Then
                Return sw
            End If
        Next
        Return Nothing
    End Function

    <Description("Path del registro in cui salvare le informazioni di connessione")> _
    Public Property RegistryPath() As String
        Get
            Return RegPath
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                RegKey = Nothing
                RegPath = Nothing
                Exit Property
            End If
            ' Paths must use backslashes. The key is created when missing and opened for
            ' read/write, and setting Nothing clears both RegKey and RegPath.
            If value.IndexOf("/") >= 0 Then Throw New System.FormatException("Il percorso della chiave di registro di sistema è nel formato SOFTWARE\NOME_CHIAVE\NOME_SOTTOCHIAVE")
            RegKey = Registry.CurrentUser.CreateSubKey(value, RegistryKeyPermissionCheck.ReadWriteSubTree)
            RegPath = value
        End Set
    End Property

    ''' <summary>
    ''' Derives a path when none is set, when it is empty, or when it starts with
    ''' 'SOFTWARE\devenv\'. The derived path is SOFTWARE\&lt;entry assembly
    ''' name&gt;\&lt;ProviderName&gt;, using 'devenv' when there is no entry assembly. For example,
    ''' entry assembly 'App1' with provider 'SQLite' gives SOFTWARE\App1\SQLite.
    ''' </summary>
    Private Sub CheckRegKey()
        If RegKey Is Nothing OrElse RegPath Is Nothing OrElse RegPath.StartsWith("SOFTWARE\devenv\") OrElse RegPath = "" Then 'Chiave non inizializzata
            Dim CallerAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
            Dim CellerAssemblyName As String
            If CallerAssembly Is Nothing Then
                CellerAssemblyName = "devenv"
            Else
                CellerAssemblyName = CallerAssembly.GetName.Name
            End If
            RegPath = "SOFTWARE\" & CellerAssemblyName & "\" & ProviderName
            RegKey = Registry.CurrentUser.CreateSubKey(RegPath, RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every 'Item-' value before writing, so a list shorter than the previous save leaves
    ''' no stale higher index for Load to read back. Entries are numbered from zero in list order.
    ''' </summary>
    Public Sub Save()
        Dim VCount As Integer = 0
        CheckRegKey()

        For Each Val As String In RegKey.GetValueNames
            If Val.StartsWith("Item-") Then RegKey.DeleteValue(Val)
        Next

        For Each sw As DBConnectionInfo In Me
            RegKey.SetValue("Item-" & VCount, sw.ToString)
            VCount += 1
        Next

    End Sub

    ''' <summary>
    ''' Replaces the list with entries read from 'Item-0' upward, stopping at the first missing
    ''' index, so a gap hides any later values. A malformed stored string makes the DBConnectionInfo
    ''' constructor throw.
    ''' </summary>
    Public Sub Load()
        Dim VCount As Integer = 0
        Dim StoredValue As String
        Clear()
        CheckRegKey()

        Do
            StoredValue = CStr(RegKey.GetValue("Item-" & VCount))
            If StoredValue Is Nothing Then
                Exit Do
            End If
            Add(New DBConnectionInfo(StoredValue))
            VCount += 1
        Loop

    End Sub

End Class
