''' <summary>
''' Pairs a parameter name with its value, and FromNullable stores the unwrapped value when the
''' Nullable has one and Nothing when it does not.
''' </summary>
Public Structure ParamValue
  Public Name As String
  Public Value As Object
  Public Sub New(ByVal Name As String, ByVal Value As Object)
    Me.Name = Name
    Me.Value = Value
  End Sub
  Public Function FromNullable(Of ValueType As Structure)(ByVal Name As String, ByVal Value As Nullable(Of ValueType)) As ParamValue
    If Value.HasValue Then
      Return New ParamValue(Name, Value.Value)
    Else
      Return New ParamValue(Name, Nothing)
    End If
  End Function
End Structure
