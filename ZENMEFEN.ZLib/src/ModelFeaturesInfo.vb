''' <summary>
''' Features of a terminal (see ZTerm.GetFeatures).
''' </summary>
Public Class ModelFeaturesInfo
    Public ReadOnly Features As ModelFeatures

    Public Sub New(ByVal Features As ModelFeatures)
        Me.Features = Features
    End Sub

    Public Function Has(ByVal Feature As ModelFeatures) As Boolean
        Return (Features And Feature) <> 0
    End Function

    ''' <summary>
    ''' Relay output for an electric lock or a bell.
    ''' </summary>
    Public ReadOnly Property ContactRelay As Boolean
        Get
            Return Has(ModelFeatures.ContactRelay)
        End Get
    End Property
End Class
