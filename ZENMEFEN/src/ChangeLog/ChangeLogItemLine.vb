Option Explicit On
Option Strict On

Namespace ChangeLog

    ''' <summary>
    ''' One change line of a ChangeLogItem: its type, its text (continuation lines included) and an optional comment.
    ''' </summary>
    Public Class ChangeLogItemLine
        Public LineIndex As Integer
        Public Type As ChangeLogItemType
        Public Text As String
        Public Comment As String
        ''' <summary>False for a line marked "XXX" (not to be printed)</summary>
        Public Visible As Boolean

        Public Sub New(ByVal LineIndex As Integer, ByVal Type As ChangeLogItemType, ByVal Text As String, ByVal Comment As String, ByVal SpaceBeforeStar As Boolean)
            Me.LineIndex = LineIndex
            Me.Type = Type
            Me.Text = Text
            Me.Comment = Comment
            Me.Visible = SpaceBeforeStar
        End Sub

        Public Sub AddLine(ByVal Line As String)
            Text &= vbCrLf & Line
        End Sub

        Public Function FormattedText(ByVal IncludeChangeTypePrefix As Boolean, ByVal NotSpecifiedPrefix As String) As String
            If Not IncludeChangeTypePrefix Then Return Text
            Return ChangeLogItem.GetChangeLogItemTypePrefix(Type, NotSpecifiedPrefix) & " " & Text
        End Function

        ''' <summary>Inverse of the child-line parsing of ChangeLogInfo.LoadStream</summary>
        Public Function SerializedText() As String
            Dim b As New System.Text.StringBuilder(" " & If(Visible, "", "XXX ") & If(Type = ChangeLogItemType.NotSpecified, "-", "[" & Type.ToString & "]") & " ")
            b.Append(Text.Replace(vbCrLf, vbCrLf & " "))
            If Comment IsNot Nothing Then
                For Each c In Comment.Split(New String() {vbCrLf}, StringSplitOptions.None)
                    b.Append(vbCrLf & " # " & c)
                Next
            End If
            Return b.ToString
        End Function
    End Class

End Namespace
