' Splits command-line arguments into prefix, key and value, and keeps a set of allowed key names.
' CmdArgInfo removes a "--", "-" or "/" prefix, splits the rest at the first separator, and passes
' the value through SHA.StringDeApix. CmdArgKeys stores key names in upper case and rejects
' duplicates. CmdArgsException adds the failing argument's text to its message.
Option Explicit On
Option Strict On

Imports System.Text

''' <summary>
''' Elenco delle chiavi disponibili
''' </summary>
''' <remarks></remarks>
Public Class CmdArgKeys
    Inherits System.Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Keys are upper-cased before the duplicate check, so "out" and "OUT" together throw
    ''' ArgumentException.
    ''' </summary>
    Sub New(ByVal ParamArray Keys() As String)
        For Each Key In Keys
            Key = Key.ToUpper
            If Me.Contains(Key) Then Throw New ArgumentException("Ogni chiave non può essere aggiunta più di una volta nell'insieme di chiavi")
            Me.Add(Key)
        Next
    End Sub

    ''' <summary>
    ''' Joins the stored upper-case keys with ", ", for example "IN, OUT". An empty set gives "".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim b As New StringBuilder
        For Each i In CType(Me, System.Collections.ObjectModel.Collection(Of String))
            If b.Length > 0 Then b.Append(", ")
            b.Append(i)
        Next
        Return b.ToString
    End Function

End Class

Public Class CmdArgsException
    Inherits System.Exception

    ''' <summary>
    ''' The argument that caused the error, or Nothing when it is not tied to one argument.
    ''' </summary>
    Public ReadOnly ErrorArg As CmdArgInfo

    Public Sub New(Optional ByVal ErrorArg As CmdArgInfo = Nothing)
        Me.ErrorArg = ErrorArg
    End Sub
    Public Sub New(ByVal Message As String, Optional ByVal ErrorArg As CmdArgInfo = Nothing)
        MyBase.New(Message)
        Me.ErrorArg = ErrorArg
    End Sub
    Public Sub New(ByVal Message As String, ByVal InnerException As Exception, Optional ByVal ErrorArg As CmdArgInfo = Nothing)
        MyBase.New(Message, InnerException)
        Me.ErrorArg = ErrorArg
    End Sub

    ''' <summary>
    ''' Example: message "Invalid value" with argument "/out:x" gives "Invalid value - Arg: /out:x".
    ''' </summary>
    Public Overrides ReadOnly Property Message As String
        Get
            If ErrorArg IsNot Nothing Then
                Return MyBase.Message + " - Arg: " + ErrorArg.ToString
            Else
                Return MyBase.Message
            End If
        End Get
    End Property

End Class

Public Class CmdArgInfo

    ''' <summary>
    ''' Prefisso usato come chiave. Può essere standard, non definito o di DOS o di UNIX
    ''' </summary>
    ''' <remarks></remarks>
    Public Prefix As String

    ''' <summary>
    ''' Nome della chiave
    ''' </summary>
    ''' <remarks></remarks>
    Public Key As String

    ''' <summary>
    ''' Valore passato alla chiave
    ''' </summary>
    ''' <remarks></remarks>
    Public Value As String


    ''' <summary>
    ''' "--" is tested before "-" so that a double-dash prefix is not read as a single dash followed
    ''' by "-key". With no known prefix, Prefix is "".
    ''' </summary>
    Sub New(ByVal Arg As String, Optional ByVal KeyValueSeparator As Char = ":"c)
        If Arg.StartsWith("--") Then
            Prefix = "--"
        ElseIf Arg.StartsWith("-") Then
            Prefix = "-"
        ElseIf Arg.StartsWith("/") Then
            Prefix = "/"
        Else
            Prefix = ""
        End If
        Arg = Arg.Substring(Prefix.Length)
        ' Only the first separator splits, so "/path:C:\x" gives key "path" and a value that still
        ' holds the second colon.
        Dim i As Integer = Arg.IndexOf(KeyValueSeparator)
        If i > -1 Then
            Me.Key = Arg.Substring(0, i).TrimEnd
            ' Spaces next to the separator are trimmed on both sides. Example: "/out : file" gives
            ' key "out", and the value is SHA.StringDeApix applied to "file".
            Me.Value = SHA.StringDeApix(Arg.Substring(i + 1).TrimStart)
        Else
            Me.Key = Arg
            Me.Value = ""
        End If
    End Sub

    ''' <summary>
    ''' Always rebuilds with ":", even if another separator was used when parsing. An empty value
    ''' leaves out the separator.
    ''' </summary>
    Public Overrides Function ToString() As String
        If (If(Value, "")).Length > 0 Then
            Return Prefix + Key + ":" + Value
        Else
            Return Prefix + Key
        End If
    End Function

End Class
