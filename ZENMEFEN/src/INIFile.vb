Imports System.IO

''' <summary>
''' INI file: "[Section]" headers and "Key=Value" lines; lines starting with ";" are comments. Sections and keys ignore case.
''' </summary>
Public Class INIFile
    Private ReadOnly Sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Public Property FileName As String

    ''' <param name="CreateIfMissing">If False, a missing file throws FileNotFoundException</param>
    Public Sub New(ByVal FileName As String, Optional ByVal CreateIfMissing As Boolean = False)
        Load(FileName, CreateIfMissing)
    End Sub

    Public Sub Load(ByVal FileName As String, ByVal CreateIfMissing As Boolean)
        Me.FileName = FileName
        Sections.Clear()
        If CreateIfMissing AndAlso Not File.Exists(FileName) Then Return
        Dim Section As Dictionary(Of String, String) = Nothing
        For Each Line In File.ReadAllLines(FileName)
            Line = Line.Trim
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                Section = GetSection(Line.Substring(1, Line.Length - 2).Trim)
            ElseIf Section IsNot Nothing AndAlso Not Line.StartsWith(";") AndAlso Line.Contains("=") Then
                Section(Line.Substring(0, Line.IndexOf("=")).Trim) = Line.Substring(Line.IndexOf("=") + 1).Trim
            End If
        Next
    End Sub

    Private Function GetSection(ByVal Section As String) As Dictionary(Of String, String)
        If Not Sections.ContainsKey(Section) Then Sections.Add(Section, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
        Return Sections(Section)
    End Function

    Public Function IsKeyPresent(ByVal Section As String, ByVal Key As String) As Boolean
        Return Sections.ContainsKey(Section) AndAlso Sections(Section).ContainsKey(Key)
    End Function

    Default Public ReadOnly Property Item(ByVal Section As String, ByVal Key As String) As String
        Get
            Return GetKey(Section, Key, Nothing)
        End Get
    End Property

    Public Function GetKey(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Object) As String
        If IsKeyPresent(Section, Key) Then Return Sections(Section)(Key)
        Return If(DefaultValue Is Nothing, Nothing, Convert.ToString(DefaultValue, Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Sub SetKey(ByVal Section As String, ByVal Key As String, ByVal Value As Object)
        GetSection(Section)(Key) = Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
    End Sub

    Public Sub RemoveKey(ByVal Section As String, ByVal Key As String)
        If Sections.ContainsKey(Section) Then Sections(Section).Remove(Key)
    End Sub

    Public Sub Save()
        Using sw As New StreamWriter(FileName, False)
            For Each s In Sections
                sw.WriteLine("[" & s.Key & "]")
                For Each k In s.Value
                    sw.WriteLine(k.Key & "=" & k.Value)
                Next
                sw.WriteLine()
            Next
        End Using
    End Sub
End Class
