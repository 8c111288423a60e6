''' <summary>
''' Rappresenta un oggetto evento del registro eventi che deve essere inserito
''' in un EventsLog per far verificare un evento riportando i dettagli
''' </summary>
<Serializable>
Public Class EventsLogItem

#Region "Items definition"

    ''' <summary>
    ''' With &lt;Serializable&gt;, all fields are serialized, including ContainerEventsLog. When
    ''' it is set, its EventsLog must be serializable too.
    ''' </summary>
    Public DateTime As Date
    Public SourceIndex As Integer
    Public Type As EventsLog.EventType
    Public CustomType As Integer
    Public Text As String
    Public Details As String

#End Region

    Public Sub New(ByVal Text As String)
        Me.New(Text, EventsLog.EventType.Information, 0, Nothing)
    End Sub

    Public Sub New(ByVal Text As String, ByVal EventType As EventsLog.EventType)
        Me.New(Text, EventType, 0, Nothing)
    End Sub

    Public Sub New(ByVal Text As String, ByVal EventType As EventsLog.EventType,
                   ByVal SourceIndex As Integer)

        Me.New(Text, EventType, SourceIndex, Nothing)
    End Sub

    Public Sub New(ByVal Text As String, ByVal EventType As EventsLog.EventType,
                   ByVal SourceIndex As Integer, ByVal Details As String)

        ' Local time taken at construction.
        Me.DateTime = Now
        Me.SourceIndex = SourceIndex
        ' Values above 255 become Custom, with the offset from 256 kept in CustomType; 260
        ' gives Custom and 4. Values up to 255 are stored as given, and CustomType stays 0.
        If EventType > 255 Then
            Me.Type = EventsLog.EventType.Custom
            Me.CustomType = EventType - 256
        Else
            Me.Type = EventType
        End If
        Me.Text = Text
        Me.Details = Details
    End Sub

    ''' <summary>
    ''' Restituisce il nome tipo sorgente visualizzato
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SourceName As String
        Get
            ' No constructor sets ContainerEventsLog, so this throws until the item is
            ' attached to a log.
            If ContainerEventsLog Is Nothing Then Throw New ApplicationException(
                "Richiesto nome tipo sorgente ma l'evento non è legato ad un contenitore EventsLog")

            Return Me.ContainerEventsLog.GetSourceName(SourceIndex)
        End Get
    End Property

    ''' <summary>
    ''' Registro eventi di questo evento
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend ContainerEventsLog As EventsLog

End Class
