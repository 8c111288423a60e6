' Turns a Color into a brace-wrapped text of decimal components and turns that text back into a
' Color. Malformed text is reported through HumanSerializerException. Serialize and
' DeserializeColor share the order R,G,B, with alpha optionally last, so either output form reads
' back as the same color.
Imports System.Runtime.Serialization
Imports System.Drawing
<Serializable()> Public Class HumanSerializerException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
    ''' <summary>
    ''' Lets the exception be rebuilt from serialized data, as its Serializable attribute allows.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

Public Class HumanSerializer
    Public Shared Function Serialize(Color As Color, Optional SerializeAlpha As Boolean = True) As String
        If SerializeAlpha Then
            ' Doubled braces emit literal braces, so opaque red gives "{255,0,0,255}", or
            ' "{255,0,0}" when alpha is left out.
            Return String.Format("{{{0},{1},{2},{3}}}", Color.R, Color.G, Color.B, Color.A)
        Else
            Return String.Format("{{{0},{1},{2}}}", Color.R, Color.G, Color.B)
        End If
    End Function

    Public Shared Function DeserializeColor(Text As String) As Color
        Text = Text.Trim
        If Text.StartsWith("{") AndAlso Text.EndsWith("}") Then
            Text = Text.Substring(1, Text.Length - 2)
            Dim Components() As String = Text.Split(","c)
            If Components.Length = 3 Then
                Return Color.FromArgb(CByte(Components(0)), CByte(Components(1)), CByte(Components(2)))
            ElseIf Components.Length = 4 Then
                ' Alpha is stored last in the text but FromArgb takes it first, so the fourth
                ' component is passed first. A three-component text uses the overload that makes
                ' the color opaque.
                Return Color.FromArgb(CByte(Components(3)), CByte(Components(0)), CByte(Components(1)), CByte(Components(2)))
            Else
                Throw New HumanSerializerException("Il colore ha " & Components.Length & " componenti. Attesi 3 o 4")
            End If
        Else
            Throw New HumanSerializerException("Il colore non inizia ne finisce con parentesi graffe")
        End If
    End Function
End Class
