''' <summary>
''' Holds four descriptive strings for a data provider, set either directly or from a DataRow whose
''' Name, Description, InvariantName and AssemblyQualifiedName columns are each passed to IsNull
''' with an empty string.
''' </summary>
Public Class ProviderInfo
  Public Name As String
  Public Description As String
  Public InvariantName As String
  Public AssemblyQualifiedName As String
  Sub New(ByVal Name As String, ByVal Description As String, ByVal InvariantName As String, ByVal AssemblyQualifiedName As String)
    Me.Name = Name
    Me.Description = Description
    Me.InvariantName = InvariantName
    Me.AssemblyQualifiedName = AssemblyQualifiedName
  End Sub
  Sub New(ByVal DR As DataRow)
    Me.New( _
      IsNull(DR.Item("Name"), ""), IsNull(DR.Item("Description"), ""), IsNull(DR.Item("InvariantName"), ""), IsNull(DR.Item("AssemblyQualifiedName"), "")
    )
  End Sub
End Class
