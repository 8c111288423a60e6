' Lets the user enter network settings for the terminal named at construction: an IP address and a
' UDP port, and, when the terminal itself is to be updated, also DHCP or static mode, subnet mask,
' gateway and a TCP port. The constructor fills the controls from the previous values and sets the
' check box and radio buttons, whose CheckedChanged handlers call EnableDisableFields so that only
' the fields that apply are shown. OK runs ValidateChildren, which reaches the address checks in
' IPAddressTextbox_Validating, and the dialog closes only when they pass. The caller then reads
' the Selected properties, which parse the text boxes again on every read.
#Region "Imports"

Imports System.Net
Imports System.ComponentModel

#End Region

Public Class IPAddressChangeDialog

#Region "Constructor"

    ''' <summary>
    ''' Previous values only prefill the controls, and a Nothing address leaves its text box as
    ''' designed. The ports go straight into the NumericUpDown controls, so a port outside their
    ''' Minimum to Maximum range makes the Value setter throw ArgumentOutOfRangeException. With
    ''' ShowUpdateTermFlag False the dialog asks only for an address and one port.
    ''' </summary>
    Public Sub New(ByVal TermName As String,
                   Optional ByVal PreviousDHCPEnabled As TriState = TriState.UseDefault, Optional ByVal PreviousIPAddress As IPAddress = Nothing, Optional ByVal ShowUpdateTermFlag As Boolean = True, Optional ByVal PreviousSubnetMask As IPAddress = Nothing, Optional ByVal PreviousGateway As IPAddress = Nothing, Optional ByVal PreviousUDPPort As Integer = ZENMEFEN.ZLib.ZTermUDP.StandardPort, Optional ByVal PreviousTCPPort As Integer = ZENMEFEN.ZLib.ZTermTCP.StandardPort)

        ' Chiamata richiesta da progettazione.
        InitializeComponent()

        ' Aggiunge tutte le eventuali inizializzazioni dopo la chiamata InitializeComponent().
        Me.TitleLabel.Text = String.Format(Me.TitleLabel.Text, TermName)

        If PreviousIPAddress IsNot Nothing Then
            Me.IPAddressTextbox.Text = PreviousIPAddress.ToString
        End If

        Me.UDPPortNumericUpDown.Value = PreviousUDPPort
        Me.TCPPortNumericUpDown.Value = PreviousTCPPort

        Me.UpdatePanel.Visible = ShowUpdateTermFlag
        If ShowUpdateTermFlag Then
            If PreviousSubnetMask IsNot Nothing Then
                Me.SubnetMaskTextBox.Text = PreviousSubnetMask.ToString
            End If

            If PreviousGateway IsNot Nothing Then
                Me.GatewayTextBox.Text = PreviousGateway.ToString
            End If

            Me.UpdateTermCheckBox.Checked = True
        Else
            Me.DHCPRadioButton.Enabled = False
            Me.StaticIPRadioButton.Enabled = False
            Me.DHCPRadioButton.Visible = False
            Me.StaticIPRadioButton.Visible = False

            Me.UpdateTermCheckBox.Checked = False

            ' Called directly because setting Checked to False raises no CheckedChanged when the
            ' box is already unchecked, and the fields must still be laid out for the no-update
            ' case.
            Me.UpdateTermCheckBox_CheckedChanged(Me, New EventArgs)
        End If

        ' UseDefault and False both pick static IP. For example, UseDefault with the update panel
        ' shown checks StaticIPRadioButton, which shows the mask and gateway boxes. Without the
        ' update panel DHCP is always checked, so SelectedDHCP reports True in that mode.
        If PreviousDHCPEnabled = TriState.True OrElse Not ShowUpdateTermFlag Then
            Me.DHCPRadioButton.Checked = True
        Else
            Me.StaticIPRadioButton.Checked = True
        End If

    End Sub

#End Region

#Region "Form functions"

    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub OKBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKBtn.Click
        ' ValidateChildren raises Validating on the child controls. When any handler cancels,
        ' DialogResult stays unset and the dialog stays open with the ErrorProvider marks shown.
        If Me.ValidateChildren Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Public ReadOnly Property SelectedUpdateTerm As Boolean
        Get
            Return Me.UpdateTermCheckBox.Checked
        End Get
    End Property

    Public ReadOnly Property SelectedDHCP As Boolean
        Get
            Return Me.DHCPRadioButton.Checked
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the trimmed text does not parse, for example an empty box left in DHCP
    ''' mode, which validation lets through.
    ''' </summary>
    Public ReadOnly Property SelectedIPAddress As IPAddress
        Get
            Dim Retval As IPAddress = Nothing

            If IPAddress.TryParse(Me.IPAddressTextbox.Text.Trim, Retval) Then
                Return Retval
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedUDPPort As Integer
        Get
            Return Me.UDPPortNumericUpDown.Value
        End Get
    End Property

    ''' <summary>
    ''' Without the terminal update only one port box is shown, labelled just as a port, so its UDP
    ''' value is returned for TCP too.
    ''' </summary>
    Public ReadOnly Property SelectedTCPPort As Integer
        Get
            If Me.UpdateTermCheckBox.Checked Then
                Return Me.TCPPortNumericUpDown.Value
            Else
                Return Me.UDPPortNumericUpDown.Value
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the terminal is not being updated or the text does not parse, so
    ''' callers must check for Nothing before using it.
    ''' </summary>
    Public ReadOnly Property SelectedSubnetMask As IPAddress
        Get
            Dim Retval As IPAddress = Nothing

            If Not Me.SelectedUpdateTerm Then
                Return Nothing
            ElseIf IPAddress.TryParse(Me.SubnetMaskTextBox.Text.Trim, Retval) Then
                Return Retval
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Follows the same rules as SelectedSubnetMask, applied to the gateway box.
    ''' </summary>
    Public ReadOnly Property SelectedGateway As IPAddress
        Get
            Dim Retval As IPAddress = Nothing

            If Not Me.SelectedUpdateTerm Then
                Return Nothing
            ElseIf IPAddress.TryParse(Me.GatewayTextBox.Text.Trim, Retval) Then
                Return Retval
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' All address checks live in this handler, tied to the address box's Validating event. Mask
    ''' and gateway are therefore checked only when this box is validated, as ValidateChildren does
    ''' on OK.
    ''' </summary>
    Private Sub IPAddressTextbox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles IPAddressTextbox.Validating
        Dim CheckAddress As IPAddress = Nothing

        ' In DHCP mode nothing is checked, so an empty address is accepted; the address box is
        ' checked whenever it is shown (as EnableDisableFields shows it).
        If Me.StaticIPRadioButton.Checked OrElse Not Me.UpdateTermCheckBox.Checked Then
            'Test IPAddress textbox
            If Me.IPAddressTextbox.Text.Trim.Length = 0 Then
                ' An empty address skips the mask and gateway checks entirely, and focus returns
                ' to the address box with its text selected.
                e.Cancel = True
                Me.ErrorProvider.SetError(Me.IPAddressTextbox, "Inserisci l'indirizzo IP")
                Me.IPAddressTextbox.SelectAll()
                Me.IPAddressTextbox.Focus()
            Else
                If Not IPAddress.TryParse(Me.IPAddressTextbox.Text, CheckAddress) Then
                    e.Cancel = True
                    Me.ErrorProvider.SetError(Me.IPAddressTextbox, "L'indirizzo IPv4 non è corretto")
                Else
                    Me.ErrorProvider.SetError(Me.IPAddressTextbox, Nothing)
                End If

                ' Subnet mask and gateway are checked only while shown, that is while the terminal is updated.
                If Me.UpdateTermCheckBox.Checked Then
                    'Test Subnet mask
                    If Not IPAddress.TryParse(Me.SubnetMaskTextBox.Text, CheckAddress) Then
                        e.Cancel = True
                        Me.ErrorProvider.SetError(Me.SubnetMaskTextBox, "La subnet mask non è corretta")
                    Else
                        Me.ErrorProvider.SetError(Me.SubnetMaskTextBox, Nothing)
                    End If

                    'Test Gateway
                    If Not IPAddress.TryParse(Me.GatewayTextBox.Text, CheckAddress) Then
                        e.Cancel = True
                        Me.ErrorProvider.SetError(Me.GatewayTextBox, "L'indirizzo IP del gateway non è corretto")
                    Else
                        Me.ErrorProvider.SetError(Me.GatewayTextBox, Nothing)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every activation, so the address box regains focus whenever the dialog comes back to
    ''' the front.
    ''' </summary>
    Private Sub IPAddressChangeDialog_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Me.IPAddressTextbox.Focus()
    End Sub

    Private Sub IPAddressChangeDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not Me.UpdatePanel.Visible Then
            ' Shrinks the form by half the panel's height, not all of it. For example, a 100-pixel
            ' panel makes the form 50 pixels shorter, and integer division drops any odd pixel.
            Me.Size = New Size(Me.Size.Width, Me.Size.Height - (Me.UpdatePanel.Height \ 2))
        End If
    End Sub

    Private Sub UpdateTermCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateTermCheckBox.CheckedChanged
        Me.EnableDisableFields()
    End Sub

    ''' <summary>
    ''' Public, so it can also be called from outside the dialog. The address box shows in static
    ''' mode or whenever the terminal is not updated, while mask and gateway need both static mode
    ''' and update. Read-only is cleared on every call.
    ''' </summary>
    Public Sub EnableDisableFields()
        Me.IPAddressTextbox.Visible = (Me.StaticIPRadioButton.Checked OrElse Not Me.UpdateTermCheckBox.Checked)
        Me.SubnetMaskLabel.Visible = (Me.StaticIPRadioButton.Checked AndAlso Me.UpdateTermCheckBox.Checked)
        Me.SubnetMaskTextBox.Visible = (Me.StaticIPRadioButton.Checked AndAlso Me.UpdateTermCheckBox.Checked)
        Me.GatewayLabel.Visible = (Me.StaticIPRadioButton.Checked AndAlso Me.UpdateTermCheckBox.Checked)
        Me.GatewayTextBox.Visible = (Me.StaticIPRadioButton.Checked AndAlso Me.UpdateTermCheckBox.Checked)

        Me.SubnetMaskTextBox.ReadOnly = False
        Me.GatewayTextBox.ReadOnly = False

        Me.TCPPortLabel.Visible = Me.UpdateTermCheckBox.Checked
        Me.TCPPortNumericUpDown.Visible = Me.UpdateTermCheckBox.Checked

        ' The single port box keeps its UDP meaning; only its label drops the protocol name when
        ' the TCP box is hidden.
        Me.UDPPortLabel.Text = If(Me.UpdateTermCheckBox.Checked, "Porta UDP:", "Porta:")

        ' In the no-update case these repeat the constructor's hiding of the radio buttons, and
        ' they re-enable the buttons when the box is checked.
        Me.DHCPRadioButton.Enabled = Me.UpdateTermCheckBox.Checked
        Me.StaticIPRadioButton.Enabled = Me.UpdateTermCheckBox.Checked
        Me.DHCPRadioButton.Visible = Me.UpdateTermCheckBox.Checked
        Me.StaticIPRadioButton.Visible = Me.UpdateTermCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so switching modes fires it twice, once for the
    ''' button that unchecks and once for the one that checks. EnableDisableFields reads only the
    ''' current state, so the last call leaves the correct layout.
    ''' </summary>
    Private Sub DHCPRadioButtons_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DHCPRadioButton.CheckedChanged, StaticIPRadioButton.CheckedChanged
        Me.EnableDisableFields()
    End Sub

#End Region

End Class
