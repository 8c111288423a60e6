' Puts serial-port settings into a set of combo boxes and reads them back as a SerialSettingsInfo.
' Init fills the lists once, on load or on the first Definition assignment. Definition builds a
' settings object from the current selections and caches it until any combo selection changes.
' DefinitionString wraps Definition, converting to and from text through SerialSettingsInfo. The
' cache is shared by the getter, the setter and the change handler, so the order in which they run
' matters.
Imports System.Windows.Forms
Imports ZENMEFEN
Imports ZENMEFEN.Devices

Public Class SerialSettingsControl

    ''' <summary>
    ''' Holds the last settings object that Definition returned or received. Fields_Changed clears
    ''' it whenever a selection changes, so the next get rebuilds it from the combos.
    ''' </summary>
    Private pSettingsCache As SerialSettingsInfo = Nothing
    Private pTwoLines As Boolean = False
    Private ControlInitialized As Boolean = False

    ''' <summary>
    ''' Definition's setter selects items by IndexOf, so it calls this first. That way the lists are
    ''' filled even if the setter runs before OnLoad.
    ''' </summary>
    Private Sub Init()

        If Not ControlInitialized Then

            Try

                ' Ports are listed only once, at first Init, so a port that appears later is not
                ' offered.
                For Each Port As String In IO.Ports.SerialPort.GetPortNames

                    PortComboBox.Items.Add(Port)

                Next

                BaudrateComboBox.Items.AddRange(New Object() {110, 150, 300, 1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200, 230400, 460800, 921600})
                ' Enum names are stored as strings. The setter matches them through ToString, and
                ' the getter parses them back into enum values.
                ParityComboBox.Items.AddRange([Enum].GetNames(GetType(IO.Ports.Parity)))
                BitsComboBox.Items.AddRange(New Object() {CByte(5), CByte(6), CByte(7), CByte(8)})
                StopBitsComboBox.Items.AddRange([Enum].GetNames(GetType(IO.Ports.StopBits)))
                HandshakeComboBox.Items.AddRange([Enum].GetNames(GetType(IO.Ports.Handshake)))

            Finally

                ' The flag is set inside Finally, so it is set even if filling throws. A later
                ' call then does not add the items a second time.
                ControlInitialized = True

            End Try

        End If

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)
        Me.Init()
        ' Sizes the combos right away, after their items are in place.
        OnResize(e)

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)

        MyBase.OnResize(e)

        For Each ctrl As Control In MyBase.Controls

            ' The check compares exact types, so subclasses of ComboBox are not stretched.
            If ctrl.GetType = GetType(ComboBox) Then

                ' Stretches each combo to the control's right edge. For example, Left 80 and Width
                ' 300 give a combo width of 220.
                ctrl.Width = MyBase.Width - ctrl.Left

            End If

        Next


    End Sub

    Public Property Definition() As SerialSettingsInfo
        Get

            ' The result stays Nothing until a port is chosen. Other unselected fields fall back
            ' to 9600 baud, no parity, 8 bits, one stop bit and no handshake.
            If pSettingsCache Is Nothing AndAlso PortComboBox.SelectedIndex >= 0 Then

                pSettingsCache = New SerialSettingsInfo(CStr(PortComboBox.SelectedItem), _
                                                                If(BaudrateComboBox.SelectedIndex >= 0, CInt(BaudrateComboBox.SelectedItem), 9600), _
                                                                If(ParityComboBox.SelectedIndex >= 0, DirectCast([Enum].Parse(GetType(IO.Ports.Parity), CStr(ParityComboBox.SelectedItem), False), IO.Ports.Parity), IO.Ports.Parity.None), _
                                                                If(BitsComboBox.SelectedIndex >= 0, CByte(BitsComboBox.SelectedItem), CByte(8)), _
                                                                If(StopBitsComboBox.SelectedIndex >= 0, DirectCast([Enum].Parse(GetType(IO.Ports.StopBits), CStr(StopBitsComboBox.SelectedItem)), IO.Ports.StopBits), IO.Ports.StopBits.One), _
                                                                If(HandshakeComboBox.SelectedIndex >= 0, DirectCast([Enum].Parse(GetType(IO.Ports.Handshake), CStr(HandshakeComboBox.SelectedItem)), IO.Ports.Handshake), IO.Ports.Handshake.None))

            End If

            Return pSettingsCache

        End Get
        Set(ByVal value As SerialSettingsInfo)

            Init()

            If value IsNot Nothing Then

                ' IndexOf returns -1 for a value not in the list, which clears that combo. The
                ' getter then uses that field's default.
                PortComboBox.SelectedIndex = PortComboBox.Items.IndexOf(value.PortName)
                BaudrateComboBox.SelectedIndex = BaudrateComboBox.Items.IndexOf(value.BaudRate)
                ParityComboBox.SelectedIndex = ParityComboBox.Items.IndexOf(value.Parity.ToString)
                BitsComboBox.SelectedIndex = BitsComboBox.Items.IndexOf(value.Bits)
                StopBitsComboBox.SelectedIndex = StopBitsComboBox.Items.IndexOf(value.StopBits.ToString)
                HandshakeComboBox.SelectedIndex = HandshakeComboBox.Items.IndexOf(value.Handshake.ToString)

            Else

                PortComboBox.SelectedIndex = -1
                BaudrateComboBox.SelectedIndex = -1
                ParityComboBox.SelectedIndex = -1
                BitsComboBox.SelectedIndex = -1
                StopBitsComboBox.SelectedIndex = -1
                HandshakeComboBox.SelectedIndex = -1

            End If

            ' The cache is stored after the selections on purpose. Each SelectedIndex change
            ' raises Fields_Changed, which sets the cache to Nothing, so storing it first would
            ' lose the value.
            pSettingsCache = value

        End Set
    End Property

    Public Property DefinitionString() As String
        Get

            ' Definition is Nothing while no port is selected, so the string is Nothing too.
            If Definition IsNot Nothing Then

                Return Definition.DefinitionString(False)

            Else

                Return Nothing

            End If


        End Get
        Set(ByVal value As String)

            ' The text goes through SerialSettingsInfo.Load and then through the Definition
            ' setter, which updates the combos and the cache.
            Definition = SerialSettingsInfo.Load(value)

        End Set
    End Property

    Private Sub Fields_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortComboBox.SelectedIndexChanged, BitsComboBox.SelectedIndexChanged, BaudrateComboBox.SelectedIndexChanged, HandshakeComboBox.SelectedIndexChanged, ParityComboBox.SelectedIndexChanged, StopBitsComboBox.SelectedIndexChanged

        ' Any single selection change invalidates the whole cached object.
        pSettingsCache = Nothing

    End Sub

End Class
