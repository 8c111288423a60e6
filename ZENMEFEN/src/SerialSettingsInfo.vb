' Holds the six settings of a serial port and converts them between three forms: its own
' properties, a comma-separated definition string, and a System.IO.Ports.SerialPort object.
' LoadFrom parses a string such as "COM1,9600,N,8,1,NONE" field by field, using the ParityStr,
' StopBitsStr and HandshakeStr setters. DefinitionString writes the same field order back through
' their getters, so both directions share one set of codes. SetTo pushes the settings onto a port,
' and LoadFrom(SerialPort) reads them back. The shared Load returns Nothing for a blank string
' instead of an instance.
Imports System.IO.Ports

''' <summary>
''' Informace o nastavení portu
''' </summary>
Public Class SerialSettingsInfo
    ''' <summary>
    ''' Jméno portu
    ''' </summary>
    Public Property PortName() As String
        Set(ByVal value As String)
            _PortName = value
        End Set
        Get
            Return _PortName
        End Get
    End Property
    Private _PortName As String
    ''' <summary>
    ''' Baudrate
    ''' </summary>
    Public Property BaudRate() As Integer
        Set(ByVal value As Integer)
            _BaudRate = value
        End Set
        Get
            Return _BaudRate
        End Get
    End Property
    Private _BaudRate As Integer
    ''' <summary>
    ''' Nastaví paritu portu
    ''' </summary>
    Public Property Parity() As Parity
        Set(ByVal value As Parity)
            _Parity = value
        End Set
        Get
            Return _Parity
        End Get
    End Property
    Private _Parity As Parity
    ''' <summary>
    ''' Nastaví právě jeden datový bit
    ''' </summary>
    Public Property Bits() As Byte
        Set(ByVal value As Byte)
            _Bits = value
        End Set
        Get
            Return _Bits
        End Get
    End Property
    ''' <summary>
    ''' Holds the number of data bits. SetTo copies it to SerialPort.DataBits, and
    ''' LoadFrom(SerialPort) reads it back from there.
    ''' </summary>
    Private _Bits As Byte
    ''' <summary>
    ''' Nastaví počet stop bitů
    ''' </summary>
    Public Property StopBits() As StopBits
        Set(ByVal value As StopBits)
            _StopBits = value
        End Set
        Get
            Return _StopBits
        End Get
    End Property
    Private _StopBits As StopBits
    ''' <summary>
    ''' Nastaví handshake a flow control port
    ''' </summary>
    Public Property Handshake() As Handshake
        Set(ByVal value As Handshake)
            _Handshake = value
        End Set
        Get
            Return _Handshake
        End Get
    End Property
    Private _Handshake As Handshake

    ''' <summary>
    ''' Vytvoří defaultní konstruktor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Vytvoří nastavení portu
    ''' </summary>
    ''' <param name="PortName">Jméno portu</param>
    Public Sub New(ByVal PortName As String)
        ' A port name alone gets 9600 baud. Through the next constructor it also gets no parity, 8
        ' data bits, one stop bit and no handshake, the same defaults LoadFrom fills in for
        ' missing fields.
        Me.New(PortName, 9600)
    End Sub

    ''' <summary>
    ''' Vytvoří nastavení portu
    ''' </summary>
    ''' <param name="PortName">Jméno portu</param>
    ''' <param name="BaudRate">Nastavení baudrate</param>
    Public Sub New(ByVal PortName As String, ByVal BaudRate As Integer)
        Me.New(PortName, BaudRate, System.IO.Ports.Parity.None, 8, System.IO.Ports.StopBits.One, System.IO.Ports.Handshake.None)
    End Sub


    ''' <summary>
    ''' Vytvoří nastavení portu
    ''' </summary>
    ''' <param name="PortName">Jméno portu</param>
    ''' <param name="BaudRate">Nastavení baudrate</param>
    ''' <param name="Parity">Nastavení parity</param>
    ''' <param name="Bits">Nastavení datových bitů</param>
    ''' <param name="StopBits">Nastavení pauzovacích bitů</param>
    ''' <param name="Handshake">Nastavení handshake</param>
    Public Sub New(ByVal PortName As String, ByVal BaudRate As Integer, ByVal Parity As Parity, ByVal Bits As Byte, _
                   ByVal StopBits As StopBits, ByVal Handshake As Handshake)
        With Me
            .PortName = PortName
            .BaudRate = BaudRate
            .Parity = Parity
            .Bits = Bits
            .StopBits = StopBits
            .Handshake = Handshake
        End With
    End Sub

    ''' <summary>
    ''' Načte informace o serial portu
    ''' </summary>
    ''' <param name="DefinitionString">String definující port</param>
    Public Shared Function Load(ByVal DefinitionString As String) As SerialSettingsInfo
        Dim ssi As New SerialSettingsInfo
        ' Appending "" turns a Nothing argument into an empty string so Trim can run. Blank or
        ' whitespace-only input yields Nothing rather than an object, unlike LoadFrom, which
        ' resets to defaults in that case.
        If (DefinitionString & "").Trim = "" Then Return Nothing
        ssi.LoadFrom(DefinitionString)
        Return ssi
    End Function

    ''' <summary>
    ''' Vrací definice portu
    ''' </summary>
    Public Function DefinitionString(Optional ByVal PortNameOnly As Boolean = False) As String
        ' With the constructor defaults and port "COM1", the full form is "COM1,9600,N,8,1,NONE".
        ' The getters below throw ArgumentOutOfRangeException for a property value outside their
        ' cases, so this call can throw too.
        If PortNameOnly Then
            Return PortName
        Else
            Return String.Format("{0},{1},{2},{3},{4},{5}", _
                                 PortName, BaudRate, ParityStr, Bits, StopBitsStr, HandshakeStr)
        End If
    End Function

    ''' <summary>
    ''' Převede hodnotu parity na string
    ''' </summary>
    Public Property ParityStr() As String
        Get
            Select Case Parity
                Case IO.Ports.Parity.Even
                    Return "E"
                Case IO.Ports.Parity.Mark
                    Return "M"
                Case IO.Ports.Parity.None
                    Return "N"
                Case IO.Ports.Parity.Odd
                    Return "O"
                Case IO.Ports.Parity.Space
                    Return "S"
                Case Else
                    Throw New ArgumentOutOfRangeException("Parity")
            End Select
        End Get
        Set(ByVal value As String)
            ' Input is trimmed and upper-cased, so " e " sets Even. Anything other than the five
            ' letters throws and leaves Parity unchanged.
            Select Case value.Trim().ToUpper
                Case "E" : Parity = IO.Ports.Parity.Even
                Case "M" : Parity = IO.Ports.Parity.Mark
                Case "N" : Parity = IO.Ports.Parity.None
                Case "O" : Parity = IO.Ports.Parity.Odd
                Case "S" : Parity = IO.Ports.Parity.Space
                Case Else : Throw New ArgumentOutOfRangeException("value")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Převede hodnotu stopbitů na string
    ''' </summary>
    Public Property StopBitsStr() As String
        Get
            Select Case StopBits
                Case IO.Ports.StopBits.None
                    Return "0"
                Case IO.Ports.StopBits.One
                    Return "1"
                Case IO.Ports.StopBits.OnePointFive
                    Return "1.5"
                Case IO.Ports.StopBits.Two
                    Return "2"
                Case Else
                    Throw New ArgumentOutOfRangeException("StopBits")
            End Select
        End Get
        Set(ByVal value As String)
            ' The input is only trimmed, because the codes are digits. The text must match
            ' exactly, so "1.50" throws.
            Select Case value.Trim()
                Case "0" : StopBits = IO.Ports.StopBits.None
                Case "1" : StopBits = IO.Ports.StopBits.One
                Case "1.5" : StopBits = IO.Ports.StopBits.OnePointFive
                Case "2" : StopBits = IO.Ports.StopBits.Two
                Case Else : Throw New ArgumentOutOfRangeException("value")
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Převede handshake na string
    ''' </summary>
    Public Property HandshakeStr() As String
        Get
            Select Case Handshake
                Case IO.Ports.Handshake.None
                    Return "NONE"
                Case IO.Ports.Handshake.RequestToSend
                    Return "RTS"
                Case IO.Ports.Handshake.RequestToSendXOnXOff
                    Return "RTS-XONXOFF"
                Case IO.Ports.Handshake.XOnXOff
                    Return "XONXOFF"
                Case Else
                    Throw New ArgumentOutOfRangeException("Handshake")
            End Select
        End Get
        Set(ByVal value As String)
            ' Input is trimmed and upper-cased, so "rts-xonxoff" maps to RequestToSendXOnXOff.
            Select Case value.Trim().ToUpper()
                Case "NONE" : Handshake = IO.Ports.Handshake.None
                Case "RTS" : Handshake = IO.Ports.Handshake.RequestToSend
                Case "RTS-XONXOFF" : Handshake = IO.Ports.Handshake.RequestToSendXOnXOff
                Case "XONXOFF" : Handshake = IO.Ports.Handshake.XOnXOff
                Case Else : Throw New ArgumentOutOfRangeException("Handshake")

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Nastaví definici na proměnnou SerialPort.
    ''' Pokud je port otevřen, nejprve ho zavře.
    ''' </summary>
    Public Sub SetTo(ByVal SerialPort As IO.Ports.SerialPort)
        With SerialPort
            ' SerialPort does not allow PortName to change while the port is open, so the port is
            ' closed first. It stays closed afterwards, and the caller must reopen it for the new
            ' settings to take effect.
            If .IsOpen Then
                .Close()
            End If

            .PortName = PortName
            .BaudRate = BaudRate
            .Parity = Parity
            .DataBits = Bits
            .StopBits = StopBits
            .Handshake = Handshake
        End With

    End Sub

    ''' <summary>
    ''' Načte informace o serial portu
    ''' </summary>
    ''' <param name="DefinitionString">String definující port</param>
    Public Sub LoadFrom(ByVal DefinitionString As String)
        ' Blank input resets every field, with BaudRate set to 0 rather than the 9600 used when
        ' only a port name is given.
        If (DefinitionString & "").Trim = "" Then
            Me.PortName = Nothing
            Me.BaudRate = 0
            Me.Parity = IO.Ports.Parity.None
            Me.Bits = 8
            Me.StopBits = IO.Ports.StopBits.One
            Me.Handshake = IO.Ports.Handshake.None
            Exit Sub
        End If

        ' Fields are positional and trailing ones may be left out. Each missing field except the
        ' handshake gets its default.
        Dim Defs As String() = DefinitionString.Split(","c)

        If Defs.Length > 0 Then Me.PortName = Defs(0).Trim Else Throw New ArgumentException("At least portname is mandatory!")
        If Defs.Length > 1 Then
            ' On failure TryParse writes 0 back into BaudRate before the exception, and PortName
            ' has already been replaced, so a rejected string leaves the object partly updated.
            ' For "COM3,fast", PortName becomes "COM3" and BaudRate becomes 0.
            If Integer.TryParse(Defs(1).Trim, Me.BaudRate) = False Then
                Throw New ArgumentException("Baudrate not valid: " & Defs(1), "DefinitionString")
            End If
        Else
            Me.BaudRate = 9600
        End If
        ' Parity goes through ParityStr, so its letter rules and its exception apply here.
        If Defs.Length > 2 Then Me.ParityStr = Defs(2) Else Me.Parity = IO.Ports.Parity.None
        If Defs.Length > 3 Then
            ' Byte.TryParse accepts any count from 0 to 255. Values that SerialPort.DataBits does
            ' not accept only fail later, in SetTo.
            If Byte.TryParse(Defs(3).Trim, Me.Bits) = False Then
                Throw New ArgumentException("Bits not valid: " & Defs(3), "DefinitionString")
            End If
        Else
            Me.Bits = 8
        End If
        If Defs.Length > 4 Then Me.StopBitsStr = Defs(4) Else Me.StopBits = IO.Ports.StopBits.One
        ' Without a sixth field, Handshake keeps its previous value instead of being reset, so an
        ' instance from Load ends with the enum default, None. For example, "COM2,19200,e" gives
        ' COM2, 19200 baud, Even parity, 8 bits, one stop bit and that handshake.
        If Defs.Length > 5 Then Me.HandshakeStr = Defs(5)
    End Sub

    ''' <summary>
    ''' Načte informace z daného portu
    ''' </summary>
    Public Sub LoadFrom(ByVal SerialPort As System.IO.Ports.SerialPort)
        ' Reverses SetTo by copying the port's current settings, whether or not the port is open.
        With SerialPort
            Me.PortName = .PortName
            Me.BaudRate = .BaudRate
            Me.Parity = .Parity
            Me.Bits = .DataBits
            Me.StopBits = .StopBits
            Me.Handshake = .Handshake
        End With
    End Sub

    '-----KONEC CLASS-----
End Class
