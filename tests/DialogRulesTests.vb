Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit
Imports ZENMEFEN.WinForms
Imports ZENMEFEN.WinForms.ZLib
Imports ZENMEFEN.ZLib

Public Class DialogRulesTests

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return DirectCast(Parent.Controls.Find(Name, True).Single, T)
    End Function

    ''' <summary>Clicks OK on the dialog shown modeless: its DialogResult tells whether the checks let it close</summary>
    Private Shared Function ClickOK(ByVal Dlg As Form) As DialogResult
        Dlg.DialogResult = DialogResult.None
        Find(Of Button)(Dlg, "OKBtn").PerformClick()
        Return Dlg.DialogResult
    End Function

    <Fact>
    Public Sub IPAddressChangeDialog_ChecksTheAddressesItShows()
        ' As MainForm calls it after reading the terminal: static address, subnet mask, gateway
        Using Dlg As New IPAddressChangeDialog("T1", TriState.False, IPAddress.Parse("127.0.8.1"), True, IPAddress.Parse("255.255.255.0"), IPAddress.Parse("127.0.8.254"), 4370, 5005)
            Dlg.Show()
            Find(Of TextBox)(Dlg, "GatewayTextBox").Text = "127.0.8.x"
            Assert.Equal(DialogResult.None, ClickOK(Dlg))
            Find(Of TextBox)(Dlg, "GatewayTextBox").Text = "127.0.8.254"
            Find(Of TextBox)(Dlg, "SubnetMaskTextBox").Text = ""
            Assert.Equal(DialogResult.None, ClickOK(Dlg))
            Find(Of TextBox)(Dlg, "SubnetMaskTextBox").Text = "255.255.0.0"
            Find(Of TextBox)(Dlg, "IPAddressTextbox").Text = " "
            Assert.Equal(DialogResult.None, ClickOK(Dlg))
            Find(Of TextBox)(Dlg, "IPAddressTextbox").Text = "127.0.8.2"
            Assert.Equal(DialogResult.OK, ClickOK(Dlg))
            Assert.Equal({"127.0.8.2", "255.255.0.0", "127.0.8.254"}, {Dlg.SelectedIPAddress.ToString, Dlg.SelectedSubnetMask.ToString, Dlg.SelectedGateway.ToString})
            Assert.Equal(5005, Dlg.SelectedTCPPort)
            ' Terminal not updated: subnet mask and gateway are hidden and not checked
            Find(Of CheckBox)(Dlg, "UpdateTermCheckBox").Checked = False
            Find(Of TextBox)(Dlg, "SubnetMaskTextBox").Text = ""
            Find(Of TextBox)(Dlg, "GatewayTextBox").Text = ""
            Assert.Equal(DialogResult.OK, ClickOK(Dlg))
            Assert.Null(Dlg.SelectedGateway)
            Find(Of CheckBox)(Dlg, "UpdateTermCheckBox").Checked = True
            ' DHCP: no address to check
            Find(Of RadioButton)(Dlg, "DHCPRadioButton").Checked = True
            Find(Of TextBox)(Dlg, "IPAddressTextbox").Text = ""
            Assert.Equal(DialogResult.OK, ClickOK(Dlg))
            Assert.True(Dlg.SelectedDHCP)
        End Using
        ' Terminal not reachable: only the program's address and one port are asked, and the address is checked
        Using Dlg As New IPAddressChangeDialog("T1", TriState.False, IPAddress.Parse("127.0.8.1"), False,,, 5005, 4370)
            Dlg.Show()
            Find(Of TextBox)(Dlg, "IPAddressTextbox").Text = "127.0.8.x"
            Assert.Equal(DialogResult.None, ClickOK(Dlg))
            Find(Of TextBox)(Dlg, "IPAddressTextbox").Text = "127.0.8.3"
            Assert.Equal(DialogResult.OK, ClickOK(Dlg))
            Assert.False(Dlg.SelectedUpdateTerm)
            Assert.Null(Dlg.SelectedSubnetMask)
            Assert.Equal(5005, Dlg.SelectedTCPPort)
        End Using
    End Sub

    <Fact>
    Public Sub DevicesDialog_ReturnsTheCheckedAndTheTypedTerminals()
        Dim Known As New ZTermList From {New ZTermUDP("127.0.8.1"), New ZTermUDP("127.0.8.2:5005")}
        Using Dlg As New DevicesDialog(Known, "Invio utenti", "Scegli", True, True)
            Dlg.Show()
            Dim Typed As Action(Of String) = Sub(Address)
                                                 Find(Of TextBox)(Dlg, "AddressTextBox").Text = Address
                                                 ConfirmDialogs(Sub() Find(Of Button)(Dlg, "AddAddressBtn").PerformClick())
                                             End Sub
            ' Nothing checked: a warning, the dialog stays
            ConfirmDialogs(Sub() Assert.Equal(DialogResult.None, ClickOK(Dlg)))
            Assert.Empty(Dlg.SelectedDevices)
            Dlg.CheckAll()
            Typed("127.0.8.3:4370")
            Typed("127.0.8.1")      ' listed already
            Typed("127.0.8.4:port") ' not an address
            Assert.Equal(3, Find(Of ListView)(Dlg, "DevicesListView").Items.Count)
            Assert.Equal(DialogResult.OK, ClickOK(Dlg))
            Assert.Equal({"127.0.8.1", "127.0.8.2:5005", "127.0.8.3"}, Dlg.SelectedDevices.Select(Function(T) T.Address))
            Assert.Same(Known(1), Dlg.SelectedDevices(1))
        End Using
    End Sub

    <Fact>
    Public Sub DevicesDialog_AutoTakesTCPForNewTerminalsThatAnswerIt()
        Dim L1 As New TcpListener(IPAddress.Parse("127.0.8.5"), 0), L2 As New TcpListener(IPAddress.Parse("127.0.8.6"), 0)
        L1.Start() : L2.Start()
        Try
            Dim Known As New ZTermList From {New ZTermUDP(CType(L1.LocalEndpoint, IPEndPoint))}
            ' As the add-terminal button calls it: the program's terminals are not offered again
            Using Dlg As New DevicesDialog("Aggiungi", "Scegli", True, True, True, DevicesDialog.PreferredNetworkProtocolEnum.Auto, Known)
                Dlg.Show()
                For Each Address As String In {L1.LocalEndpoint.ToString, L2.LocalEndpoint.ToString, "127.0.8.7:9"}
                    Find(Of TextBox)(Dlg, "AddressTextBox").Text = Address
                    ConfirmDialogs(Sub() Find(Of Button)(Dlg, "AddAddressBtn").PerformClick())
                Next
                Assert.Equal(DialogResult.OK, ClickOK(Dlg))
                Assert.Equal({GetType(ZTermTCP), GetType(ZTermUDP)}, Dlg.SelectedDevices.Select(Function(T) T.GetType))
                Assert.Equal({L2.LocalEndpoint.ToString, "127.0.8.7:9"}, Dlg.SelectedDevices.Select(Function(T) T.Address))
            End Using
            ' Known terminals stay as they are (receiving work codes)
            Using Dlg As New DevicesDialog(Known, "Ricevi", "Scegli", False, True, DevicesDialog.PreferredNetworkProtocolEnum.Auto)
                Dlg.Show()
                Find(Of ListView)(Dlg, "DevicesListView").Items(0).Selected = True
                Assert.Equal(DialogResult.OK, ClickOK(Dlg))
                Assert.Same(Known(0), Dlg.SelectedDevice)
            End Using
        Finally
            L1.Stop() : L2.Stop()
        End Try
    End Sub

    ''' <summary>Types Keys into InputBox2's touch box through its key handler, as the text box would take them, then OK</summary>
    Private Shared Function TypeIntoInputBox(ByVal Keys As String, ByVal Opt As InputBox2Options) As String
        Dim OnKeyPress As Reflection.MethodInfo = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   Dim Dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal)
                                   If Dlg Is Nothing Then Return
                                   T.Stop()
                                   Dim Box As TextBox = Find(Of TextBox)(Dlg, "TextBox")
                                   For Each C As Char In Keys
                                       Dim e As New Windows.Forms.KeyPressEventArgs(C)
                                       OnKeyPress.Invoke(Box, {e})
                                       If e.Handled Then Continue For
                                       If C = Chr(8) Then Box.Text = Box.Text.Substring(0, Box.Text.Length - 1) Else Box.AppendText(C)
                                   Next
                                   Find(Of Button)(Dlg, "OKBtn").PerformClick()
                               End Sub
            T.Start()
            Return InputBox2.Show("Codice", "Teleassistenza", "", Opt)
        End Using
    End Function

    <Fact>
    Public Sub PinDialog_RefusesAPinBeyondTheIntegerRange()
        Using Dlg As New PinDialog("T1")
            Dlg.Show()
            Find(Of TextBox)(Dlg, "PinTextbox").Text = "99999999999"
            Assert.Equal(DialogResult.None, ClickOK(Dlg))
            Find(Of TextBox)(Dlg, "PinTextbox").Text = "1234"
            Assert.Equal(DialogResult.OK, ClickOK(Dlg))
            Assert.Equal(1234, Dlg.SelectedPin)
        End Using
    End Sub

    <Fact>
    Public Sub InputBox2_TakesOnlyTheCharactersItsOptionsAllow()
        Dim Sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Options.TouchFriendlyInterface = True
        Try
            Assert.Equal("13", TypeIntoInputBox("1a2" & Chr(8) & Sep & "-3", InputBox2Options.OnlyIntNumbers Or InputBox2Options.OnlyDecNumbers))
            Assert.Equal("1" & Sep & "5", TypeIntoInputBox("1x" & Sep & "5 ", InputBox2Options.OnlyDecNumbers))
            Assert.Equal("a1-", TypeIntoInputBox("a1-", InputBox2Options.Password))
        Finally
            Options.TouchFriendlyInterface = False
        End Try
    End Sub

    <Fact>
    Public Sub InputBox2_WithoutTheTouchInterfaceStillHidesAPasswordAndTakesOnlyNumbers()
        Dim Masked As Boolean = False
        Using T As New Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   Dim Dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal)
                                   If Dlg Is Nothing Then Return
                                   T.Stop()
                                   Masked = Dlg.Controls.OfType(Of TextBox).First.UseSystemPasswordChar
                                   Dlg.DialogResult = DialogResult.Cancel
                               End Sub
            T.Start()
            Assert.Null(InputBox2.Show("Codice", "Teleassistenza", "", InputBox2Options.Password))
        End Using
        Assert.True(Masked)
        Assert.Equal("13", TypeIntoInputBox("1a3", InputBox2Options.OnlyIntNumbers))
    End Sub

    <Fact>
    Public Sub MessageBox2_TouchAbortButtonAnswersAbort()
        Options.TouchFriendlyInterface = True
        Try
            Using T As New Timer With {.Interval = 200}
                AddHandler T.Tick, Sub()
                                       Dim Dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal)
                                       If Dlg Is Nothing Then Return
                                       T.Stop()
                                       Dlg.Controls.OfType(Of Button).First(Function(B) B.Text = "Annulla").PerformClick()
                                   End Sub
                T.Start()
                Assert.Equal(DialogResult.Abort, MessageBox2.Show("Copia non riuscita", "Copia", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Warning))
            End Using
        Finally
            Options.TouchFriendlyInterface = False
        End Try
    End Sub

    <Fact>
    Public Sub ParamFieldUserParamControl_GivesTheTypedTextOfAPlainParameter()
        Using C As New ParamFieldUserParamControl(New ZENMEFEN.ParamField.ParamDefinition("Code", New ZENMEFEN.ParamField.OptionsInfo))
            C.EditControl.Text = "1002"
            Assert.Equal("1002", C.GetValue())
        End Using
    End Sub

    <Fact>
    Public Sub TimeLineBarStyle_ReadsBackTheTextItWrites()
        Dim Style As New TimeLine.BarStyle(200, Color.Red, Color.Blue, TimeLine.Bar.FillStyleEnum.Solid, Color.Black, Color.White, 2)
        Dim Conv As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(TimeLine.BarStyle))
        Assert.Equal(Style.ToString, Conv.ConvertFromString(Conv.ConvertToString(Style)).ToString)
    End Sub

End Class
