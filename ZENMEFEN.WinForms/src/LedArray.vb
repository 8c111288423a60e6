' A user control that stacks labels vertically, each showing a coloured led bitmap from the
' resources followed by a text, and raises LedClick with the index of the clicked label. Leds
' holds the labels in order, and each label's Tag holds its status. LedSpaces is a run of spaces
' put before every text so the text starts past the bitmap; CalcSpaces recomputes it on load and
' whenever the font or led size changes. The font, led size and led count setters all end by
' calling LedArray_Resize, which places the first led at the top, the last at the bottom and the
' rest evenly between.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

<DefaultEvent("LedClick")> _
<DefaultProperty("LedStatus")> _
Public Class LedArray

    '== EVENTI ==
    Public Class LedClickEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Zero-based position in Leds of the clicked label.
        ''' </summary>
        Public Index As Integer

        Friend Sub New(ByVal Index As Integer)
            Me.Index = Index
        End Sub
    End Class
    Public Delegate Sub LedClickEventHandler(source As Object, e As LedClickEventArgs)


    '== PROPRIETA' GENERICHE (AMBIENTE VB6) ==
    Public Enum LedStatusEnum
        Off
        Green
        Red
    End Enum

    Public Enum LedSizeEnum
        Size16
        Size32
        Size48
    End Enum


    Private Leds As New List(Of Label)
    ''' <summary>
    ''' Led size in pixels; LedSize maps only 16, 32 and 48, and the value becomes part of the
    ''' bitmap resource name.
    ''' </summary>
    Protected pLedSize As Integer = 48
    ''' <summary>
    ''' Spaces placed before every led text; CalcSpaces sets its length.
    ''' </summary>
    Protected LedSpaces As String = New String(" "c, 10)


    '== COSTRUZIONE ==
    Public Sub New()
        'Questa chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub


    '== EVENTI ==
    Public Event LedClick As LedClickEventHandler
    Private Sub LedArray_Load(sender As Object, e As EventArgs) Handles MyClass.Load
        CalcSpaces()
    End Sub

    Private Sub CalcSpaces()
        'Cerca di impostare l'inizio del testo dei led
        'uniforme ad un po' oltre la dimensione dei led
        Dim i As Integer = 0
        Dim [String] As String = "|"
        Dim g As Graphics = Graphics.FromHwnd(Handle)

        Try
            LedSpaces = " "   'Spazio minimo
            ' Adds "|" characters until the measured string is wider than 1.2 times the led size,
            ' then uses that many spaces; with pLedSize 48 it stops at the first string wider than
            ' 57.6 pixels.
            Do While g.MeasureString([String], MyBase.Font, Width).Width < pLedSize * 1.2
                [String] &= "|"         'Continua ad aumentare
                i += 1
                ' After more than 100 additions it falls back to 20 spaces, and the check on i in
                ' Finally keeps that value from being overwritten.
                If i > 100 Then LedSpaces = New String(" "c, 20) : Exit Do 'Se impossibile allora imposto un valore di default
            Loop
        Finally
            g.Dispose()
            If i <= 100 Then LedSpaces = New String(" "c, [String].Length)
        End Try

        'Ricalcola la lunghezza dei testi dei led
        For Each lbl As Label In Leds
            ' TrimStart removes the old prefix before the new one is added, so each text carries a
            ' single prefix, but any leading spaces of the caller's text are lost too.
            lbl.Text = LedSpaces & lbl.Text.TrimStart()
        Next
    End Sub


    '== PROPRIETA' ==
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(value As Font)
            MyBase.Font = value
            For Each lbl As Label In Leds
                lbl.Font = value
            Next
            CalcSpaces()
            LedArray_Resize(Me, New EventArgs())
        End Set
    End Property

    Private Overloads Function GetBitmap(ByVal Color As LedStatusEnum) As Bitmap
        Return GetBitmap(Color, pLedSize)
    End Function

    Private Overloads Function GetBitmap(ByVal Color As LedStatusEnum, ByVal Size As Integer) As Bitmap
        ' The name is built from the status and the size, e.g. Green and 32 give "GreenLed32".
        Dim ResourceName As String = Color.ToString() & "Led" & Size.ToString

        Return DirectCast(My.Resources.ResourceManager.GetObject(ResourceName), Bitmap)
    End Function

    Protected Function CreateLed(ByVal Index As Integer) As Label
        Dim NewLed As New Label()

        NewLed.ImageAlign = ContentAlignment.MiddleLeft
        NewLed.Image = GetBitmap(LedStatusEnum.Off)
        ' The Tag holds the status that LedStatus reads and compares.
        NewLed.Tag = LedStatusEnum.Off
        NewLed.TextAlign = ContentAlignment.MiddleLeft
        ' Default texts are numbered from 1, so index 0 shows "Led 1".
        NewLed.Text = LedSpaces & "Led " & (Index + 1)

        NewLed.Font = MyBase.Font
        NewLed.Size = New Size(Width, pLedSize)

        Controls.Add(NewLed)

        AddHandler NewLed.Click, AddressOf Led_Click
        Leds.Add(NewLed)

        Return NewLed
    End Function

    Protected Sub Led_Click(ByVal source As Object, ByVal e As EventArgs)
        ' The index is the label's current position in Leds, so it stays correct after leds are
        ' removed from the end.
        Dim Index As Integer = Leds.IndexOf(DirectCast(source, Label))
        RaiseEvent LedClick(Me, New LedClickEventArgs(Index))
    End Sub


    '== PROPRIETA' ==
    <Browsable(True)> _
    <Description("Dimensione dei led")> _
    <Category("Appearance")> _
    Public Property LedSize() As LedSizeEnum
        Get
            Select Case pLedSize
                Case 16 : Return LedSizeEnum.Size16
                Case 32 : Return LedSizeEnum.Size32
                Case 48 : Return LedSizeEnum.Size48
                Case Else : Throw New ApplicationException("pLedSize ha un valore non previsto")
            End Select
        End Get
        Set(value As LedSizeEnum)
            Dim i As Integer = 0

            Select Case value
                Case LedSizeEnum.Size16 : pLedSize = 16
                Case LedSizeEnum.Size32 : pLedSize = 32
                Case LedSizeEnum.Size48 : pLedSize = 48
                Case Else : Throw New ArgumentOutOfRangeException("Dimensione non valida")
            End Select

            For Each Led As Label In Leds
                ' Each led reloads its bitmap at the new size and keeps the status stored in its
                ' Tag.
                Led.Image = GetBitmap(LedStatus(i))
                i += 1
            Next

            CalcSpaces()
            LedArray_Resize(Me, New EventArgs())
        End Set
    End Property


    <Browsable(True)> _
    <Description("Numero di led presenti")> _
    <Category("Appearance")> _
    Public Property LedCount() As Integer
        Get
            Return Leds.Count
        End Get
        Set(NewCount As Integer)
            If Leds.Count > NewCount Then
                ' Removes from the end: unhook the click handler, take the label off the control,
                ' dispose it, then drop it from the list.
                Do While Leds.Count > NewCount
                    RemoveHandler Leds(Leds.Count - 1).Click, AddressOf Led_Click
                    Controls.Remove(Leds(Leds.Count - 1))
                    Leds(Leds.Count - 1).Dispose()
                    Leds.RemoveAt(Leds.Count - 1)
                Loop
            ElseIf Leds.Count < NewCount Then
                Do While Leds.Count < NewCount
                    CreateLed(Leds.Count)
                Loop
            End If
            LedArray_Resize(Me, New EventArgs())
        End Set
    End Property

    Default Public Property LedText(ByVal Index As Integer) As String
        Get
            Return Leds(Index).Text.TrimStart()
        End Get
        Set(NewText As String)
            Leds(Index).Text = LedSpaces & NewText
        End Set
    End Property

    Public Property LedStatus(ByVal Index As Integer) As LedStatusEnum
        Get
            Return CType(Leds(Index).Tag, LedStatusEnum)
        End Get
        Set(NewColor As LedStatusEnum)
            ' Skips reloading the bitmap when the status is unchanged; a value outside the enum
            ' matches no case, so the image stays but the Tag is still updated.
            If NewColor <> Leds(Index).Tag Then
                Select Case NewColor
                    Case LedStatusEnum.Off : Leds(Index).Image = GetBitmap(LedStatusEnum.Off)
                    Case LedStatusEnum.Green : Leds(Index).Image = GetBitmap(LedStatusEnum.Green)
                    Case LedStatusEnum.Red : Leds(Index).Image = GetBitmap(LedStatusEnum.Red)
                End Select
                Leds(Index).Tag = NewColor
            End If
        End Set
    End Property


    '== DIMENSIONAMENTO ==
    Private Sub LedArray_Resize(sender As Object, e As EventArgs) Handles MyClass.Resize
        'Redimensionamento DELLE ETICHETTE relative ai LED
        For i As Integer = 0 To Leds.Count - 1
            Leds(i).Size = New Size(Width, pLedSize)
        Next

        ' The first led goes at the top and the last at the bottom.
        If Leds.Count >= 1 Then Leds(0).Location = New Point(0, 0)
        If Leds.Count >= 2 Then Leds(Leds.Count - 1).Location = New Point(0, Height - Leds(1).Height)
        If Leds.Count >= 3 Then
            Dim Space As Integer = Height - Leds(0).Height
            For i As Integer = 1 To Leds.Count - 2
                ' Centres are spread evenly: with Height 200, pLedSize 48 and 3 leds, Space is
                ' 152, so the middle led goes at y 76 (centre 100) and the last at y 152.
                Leds(i).Location = New Point(0, CInt(Leds(0).Height / 2 + (Space / (Leds.Count - 1)) * i - pLedSize / 2))
            Next
        End If
    End Sub
End Class
