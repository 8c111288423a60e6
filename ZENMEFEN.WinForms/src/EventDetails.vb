Imports System.Windows.Forms

Public Class EventDetails

    ''' <summary>
    ''' Needs a non-null event. The details follow the event text on the next line, and the caret
    ''' starts at the top.
    ''' </summary>
    Public Sub New(ByVal [Event] As ZENMEFEN.EventsLogItem)
        MyBase.New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        EventIcon.Image = EventsLog.GetEventIcon([Event].Type, EventsLog.EventIconSize.Size48)
        EventSourceTextBox.Text = [Event].DateTime & " - " & [Event].SourceName
        EventText.Text = [Event].Text & vbCrLf & [Event].Details
        Me.Text = [Event].Text
        EventText.SelectionStart = 0
        EventText.SelectionLength = 0
    End Sub

End Class
