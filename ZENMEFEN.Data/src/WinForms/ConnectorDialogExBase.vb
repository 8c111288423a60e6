' Modal form that hosts one connector control and drives testing and confirming. The connect
' button tests the connection and, on success, saves the control's parameters and closes with OK,
' which ConnectorDialogBase turns into connection strings. On failure it shows the error and stays
' open. The verify button only tests, and the cancel button closes with Cancel.
Imports System.Windows.Forms

Namespace WinForms
Friend Class ConnectorDialogExBase

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property ConnectorControl() As ConnectorControlBase
        Get
            ' A Static local in an instance member is kept per form instance, so the control is
            ' searched for once and then cached.
            Static FConnectorControl As ConnectorControlBase = Nothing

            If FConnectorControl IsNot Nothing Then
                Return FConnectorControl
            End If

            ' Only the form's top-level controls are searched, and IsSubclassOf excludes
            ' ConnectorControlBase itself, so only a derived control placed directly on the form
            ' is found.
            For Each co As Control In Controls
                If co.GetType.IsSubclassOf(GetType(ConnectorControlBase)) Then
                    FConnectorControl = DirectCast(co, ConnectorControlBase)
                    Return FConnectorControl
                End If
            Next
            ' Reached when no derived control sits directly on the form, so every use of the
            ' property fails.
            Throw New ApplicationException("Controllo derivato da ConnectorControlBase non presente!")
        End Get
    End Property


    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Dim Err As String = ""
        If Me.ConnectorControl.TestConnection(Err) Then
            ' Saving comes before setting DialogResult, so if Save throws the form stays open
            ' instead of closing with OK.
            Me.ConnectorControl.Save()
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show(Err, "Connessione non avvenuta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Test della connessione
    ''' </summary>
    Private Sub btnVerifyConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerifyConnection.Click
        Dim Err As String = ""

        If Me.ConnectorControl.TestConnection(Err) Then
            MessageBox.Show("Connessione avvenuta correttamente", "Connessione OK", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            MessageBox.Show(Err, "Connessione non avvenuta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
